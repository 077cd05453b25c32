' Edits nest settings: a mode picked from a two-entry combo, plus open and close durations.
' ConvertDataFromStructureToDataTable builds a five-row grid with header rows 0 and 2 and
' snapshots it into help_array. ValueValidation limits the duration rows to 0 to 999 and restores
' bad input from that snapshot. UpdateStruct writes the mode and durations back, and CopyData
' moves the three fields to or from conv_buf.
Imports DalnoMex

Public Class Sys_Nest
    Inherits cPlatinumProTable

    Private Structure StructSysNest
        Dim OpenDurationTime As Short	        ' Opening time nest
        Dim CloseDurationTime As Short	        ' Closing time nest
        Dim NestMode As Byte
    End Structure
    Private SysNest As StructSysNest

    Public Sub New()
        m_intTableCommandID = 81
        enable_send_to = True
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Call Utilities.ElementConverterA(conv_buf, SysNest.OpenDurationTime, data_direction, 1)
        Call Utilities.ElementConverterA(conv_buf, SysNest.CloseDurationTime, data_direction, 1)
        Call Utilities.ElementConverterA(conv_buf, SysNest.NestMode, data_direction, 1)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CellFormat(3, 1) = "{0:0}"
        dg_display.CellFormat(4, 1) = "{0:0}"
        dg_display.SetRowAsHeader(0, 0)
        dg_display.SetRowAsHeader(2, 0)
        ' The two combo entries are added in order, so entry n carries the label keyed by NestMode
        ' value n, the same key ConvertDataFromStructureToDataTable builds for row 1.
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(1, 1) = Language("Nest_Mode0")
        dg_display.ComboCellList(1, 1) = Language("Nest_Mode1")
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 5

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Call dg_table.AddData(Language("SysNest0"), 0, 0)
        Call dg_table.AddData(Language("SysNest1"), 1, 0)
        Call dg_table.AddData(Language("SysNest2"), 2, 0)
        Call dg_table.AddData(Language("SysNest3"), 3, 0)
        Call dg_table.AddData(Language("SysNest4"), 4, 0)

        dg_table(0, 1) = ""
        ' The mode is shown as its language label, not its number, so the combo cell displays the
        ' matching entry.
        dg_table(1, 1) = Language("Nest_Mode" & SysNest.NestMode)
        dg_table(2, 1) = ""
        dg_table(3, 1) = SysNest.OpenDurationTime
        dg_table(4, 1) = SysNest.CloseDurationTime

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' The mode is read from the display grid's combo cell, while the durations come from
        ' dg_table.
        SysNest.NestMode = dg_display.Item(1, 1)
        SysNest.OpenDurationTime = dg_table.Data(3, 1)
        SysNest.CloseDurationTime = dg_table.Data(4, 1)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim MinValue, MaxValue As Object
        MinValue = 0
        MaxValue = 0
        Dim value As Object = dg_table(row_num, col_num)

        If (row_num = 1) Then Exit Sub          'No validation for mode selection

        ' Negative or non-numeric entries are silently restored to the last accepted help_array
        ' value.
        If (Not Utilities.CheckMinus(value) Or Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Every remaining row, including headers 0 and 2, shares the 0 to 999 range; e.g. entering
        ' 1000 in row 3 shows the message and restores the previous value.
        MinValue = 0
        MaxValue = 999

        If (Not Utilities.CheckMinMaxValue(value, MinValue, MaxValue)) Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxValue)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = value

    End Sub

End Class
