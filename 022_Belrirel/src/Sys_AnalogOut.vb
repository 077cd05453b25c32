' Edits a version-6 table of eight analog-output values, moving them between a byte buffer, the
' set_analog structure and a two-column grid. ConvertDataFromStructureToDataTable fills the grid
' and snapshots it with UpdateHelpArray. ValueValidation checks each edit against that snapshot,
' and UpdateStruct writes the values back. SetRowsAndColsNum must run first, because every row
' loop uses the row count it sets. For any version other than 6, each override does nothing.
Imports System.Windows.Forms

Public Class Sys_AnalogOut
    Inherits SolnoLio.cTable
    Private set_analog As Sys_AnalogOut_Struct

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = &H89
        ' Prepares the structure before any copy or grid step reads v_heat_min; the grid loops
        ' index it up to row 7.
        Me.set_analog.Initialize()
        _ShowColumnsHeader = False
        Me.m_strTableName = "PPE_Set_Analog_Output"

    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Me.Table_Version = 6 Then
            CopyDataVer6(data_direction)
        End If
    End Sub



    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        Dim artype As Integer = 1
        With Me.set_analog
            Dim i As Integer
            ' The array length, not the row count, bounds this loop, and elements are converted in
            ' array order in the given direction.
            For i = 0 To .v_heat_min.Length - 1
                DalnoMex.Utilities.ElementConverter(conv_buf, .v_heat_min(i), data_direction,
                                                         artype, IsBigEndian)
            Next i
        End With
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim ret_val As Boolean
        If Me.Table_Version = 6 Then
            ret_val = Me.DisplayDataGridVer6(dg_display)
        Else

        End If
        ' Stays False for any version other than 6, since ret_val is never assigned then.
        Return ret_val
    End Function

    Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Const Centered = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = Centered
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalRows - 1
            ' Shows each value as a whole number, for example 42.0 as 42.
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next i
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Me.Table_Version = 6 Then
            ' Eight rows, one per v_heat_min element; column 0 holds the labels and column 1 the
            ' values.
            Me.m_intTableTotalRows = 8
            Me.m_intTableTotalColumns = 2
        Else

        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Me.Table_Version = 6 Then
            Me.UpdateDataGridVer6(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalRows - 1
            ' Label keys are numbered by row, from PPE_Set_Analog_Out0 to PPE_Set_Analog_Out7.
            dg_table(i, 0) = Language("PPE_Set_Analog_Out" & i)

            dg_table(i, 1) = Me.set_analog.v_heat_min(i)
        Next i
        ' Snapshots the filled cells into help_array, which validation uses to restore a rejected
        ' edit.
        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 6 Then
            Me.UpdateStructVer6(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        For i = 0 To Me.m_intTableTotalRows - 1
            ' CByte throws outside 0 to 255, while validation keeps accepted values between 0 and
            ' 100.
            Me.set_analog.v_heat_min(i) = CByte(dg_table(i, 1))
        Next i
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Me.Table_Version = 6 Then
            Me.ValueValidationVer6(row_num, col_num, dg_table)

        End If

    End Sub


    Private Sub ValueValidationVer6(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim v_value As Object = dg_table(row_num, col_num)
        ' Empty input, and below that input that fails CheckMinus or is not numeric, is replaced
        ' by the last accepted value.
        If v_value.ToString = "" Then
            dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
        ElseIf (Not DalnoMex.Utilities.CheckMinus(v_value) Or Not IsNumeric(v_value)) Then
            dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
        Else
            max = 100
            min = 0
            ' For example, 150 fails, shows the message with limits 0 and 100 and is reverted; 42
            ' passes and becomes the new snapshot.
            If Not DalnoMex.Utilities.CheckMinMaxValue(v_value, min, max) Then
                DalnoMex.Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min, max)
                dg_table(row_num, col_num) = DirectCast(help_array, Object(,))(row_num, col_num)
            Else
                DirectCast(help_array, Object(,))(row_num, col_num) = v_value
            End If
        End If
    End Sub
End Class
