' Edits a single floating-point band value for the standard foggers, exchanged with the controller
' under command ID 158. CopyData moves that one Single to or from conv_buf. The grid has one row
' of label and value, shown to one decimal place. ValueValidation accepts only numeric values
' within 1 to 10 and otherwise restores the last accepted value from help_array.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Public Class Sys_STDFoggers
    Inherits cPlatinumTable
    ''' <summary>
    ''' This one field is the whole payload for this table.
    ''' </summary>
    Public m_floatBand As Single
    ''' <summary>
    ''' constructor of table class
    ''' </summary>
    Sub New()
        MyBase.New()
        m_intTableCommandID = 158
        _ShowColumnsHeader = False ' no columns header for this table
    End Sub
    ''' <summary>
    ''' override basic method
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ' The value starts at index 1 of conv_buf, the same start position the other tables use.
        Utilities.ElementConverterA(conv_buf, m_floatBand, data_direction, index)
    End Sub
    ''' <summary>
    ''' override prepare grid for display base method
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        ' The value column shows one decimal place, so 3 appears as "3.0" and 2.5 as "2.5".
        dg_display.ColumnFormat(1) = "{0:0.0}"
        Return True
    End Function
    ''' <summary>
    ''' override, sets the number of rows and columns in the table
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 2
    End Sub
    ''' <summary>
    ''' override basic method
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language.Item("Sys_STDFoggers_struct.m_floatBand")
        dg_table(0, 1) = m_floatBand
        ' The loaded value is recorded through UpdateHelpArray, so it serves as the fallback for
        ' the first bad edit.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    ''' <summary>
    ''' override basic method
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The band is read from the display grid, not from dg_table, and becomes a Single on
        ' assignment.
        m_floatBand = dg_display(0, 1)
    End Sub
    ''' <summary>
    ''' override basic method
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim grid_value As Object
        grid_value = dg_table(row_num, col_num)
        ' Text that fails CheckMinus or IsNumeric is replaced at once by the help_array copy, and
        ' no message is shown.
        If Not (Utilities.CheckMinus(grid_value)) Or Not IsNumeric(grid_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Only row 0 exists, so its 1..10 range is the only one set; a value of 12 shows the range
        ' message and is reverted.
        Select Case row_num
            Case 0
                min_value = 1
                max_value = 10
        End Select
        If Not (Utilities.CheckMinMaxValue(grid_value, min_value, max_value)) Then
            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = grid_value
            Exit Sub
        End If
    End Sub

End Class
