' Edits a single band value shown in a one-row grid, with a read-only label column and a value
' column. ConvertDataFromStructureToDataTable writes the label and value, then snapshots the grid
' into help_array. ValueValidation checks each edit against 1 to 10, restoring the snapshot when
' the edit fails and storing it when it passes. UpdateStruct reads the shown value back into
' m_floatBand, and CopyData moves that field through conv_buf.
Imports DalnoMex
Imports System.Runtime.InteropServices

Public Class Sys_STDFoggers
    Inherits cPlatinumProTable

    Public m_floatBand As Single

    Public Sub New()
        m_intTableCommandID = 158
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' The layout has no Table_Version dispatch, so every version converts the same single value.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim bit_num As Integer = 1
        Utilities.ElementConverterA(conv_buf, m_floatBand, data_direction, bit_num)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Format "0" shows no decimals and rounds, so a band of 2.6 displays as 3.
        dg_display.ColumnFormat(1) = "{0:0}"
        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
            m_intTableTotalColumns = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        dg_table.item(0, 0) = Language("Sys_STDFoggers_struct.m_floatBand")
        dg_table.item(0, 1) = m_floatBand
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' The value is read from the display grid, not from dg_table, and CSng throws if the cell
        ' is not numeric.
        m_floatBand = CSng(dg_display.Item(0, 1))

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0
        Dim ob_val = dg_table.item(row_num, col_num)

        ' Input that fails either check is silently replaced by the last accepted value, with no
        ' message.
        If Not Utilities.CheckMinus(ob_val) Or Not IsNumeric(ob_val) Then
            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Only row 0 exists; any other row would keep min and max at 0.
        Select Case row_num
            Case 0
                min = 1
                max = 10
        End Select

        If Not Utilities.CheckMinMaxValue(ob_val, min, max) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min, max)
            dg_table.item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' An accepted value becomes the restore point for the next rejected edit.
        help_array(row_num, col_num) = ob_val

    End Sub

End Class
