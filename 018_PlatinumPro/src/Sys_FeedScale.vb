' Edits the feed scale settings as an eleven-row, two-column grid and moves them between that grid
' and a binary record. CopyData walks the record in structure order, while the grid lists the same
' fields in a different order. ConvertDataFromStructureToDataTable and UpdateStruct each carry
' that row-to-field mapping and must agree with the row formats set in PrepareGridForDisplay.
' Weights and the time field pass through paired view and transmit conversions, and
' ValueValidation range-checks only rows 2 and 9 before accepting an edit into help_array.
Imports DalnoMex

Public Class Sys_FeedScale
    Inherits cPlatinumProTable
#Region "Structures"

    ''' <summary>
    ''' Field order and sizes here define the record layout that CopyData reads and writes; Single,
    ''' Short and Byte fields are mixed, so the order matters byte for byte.
    ''' </summary>
    Private Structure StructFeedScale
        Dim MaxPortion As Single
        Dim NotEmptyTime As Short
        Dim Feed_Tare As Short
        Dim Time As Short
        Dim ValveCloseTime As Byte
        Dim MaxAugerTime As Byte
        Dim Optimize As Byte
        Dim StopDiff1 As Single
        Dim StopDiff2 As Single
        Dim StopDiff3 As Single
        Dim StopDiff4 As Single

    End Structure

#End Region

#Region "Variables"

    Dim SysFeedScale As StructFeedScale
#End Region

#Region "NewMethods"

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 286
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The shared index advances through the fields in declaration order in both directions;
        ' the grid's different row order plays no part here.
        Dim index As Integer = 1
        ElementConverterA(conv_buf, SysFeedScale.MaxPortion, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.NotEmptyTime, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.Feed_Tare, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.Time, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.ValveCloseTime, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.MaxAugerTime, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.Optimize, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.StopDiff1, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.StopDiff2, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.StopDiff3, data_direction, index)
        ElementConverterA(conv_buf, SysFeedScale.StopDiff4, data_direction, index)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Row 0 is the time value produced by FromNumToTime, and rows 4 to 7 are the stop
        ' differences with one decimal; row 8 gets no format because it becomes a combo cell
        ' below.
        dg_display.CellFormat(0, 1) = "{0:00:00}"
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.CellFormat(2, 1) = "{0:0}"
        dg_display.CellFormat(3, 1) = "{0:0}"

        dg_display.CellFormat(4, 1) = "{0:0.0}"
        dg_display.CellFormat(5, 1) = "{0:0.0}"
        dg_display.CellFormat(6, 1) = "{0:0.0}"
        dg_display.CellFormat(7, 1) = "{0:0.0}"

        dg_display.CellFormat(9, 1) = "{0:0}"
        dg_display.CellFormat(10, 1) = "{0:0}"

        ' The Optimize row lists the PP_Optimize0, PP_Optimize1 and PP_Optimize2 labels, the same
        ' keys ConvertDataFromStructureToDataTable uses to show the stored value.
        dg_display.CellPresentation(8, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(8, 1) = Language.Item("PP_Optimize0")
        dg_display.ComboCellList(8, 1) = Language.Item("PP_Optimize1")
        dg_display.ComboCellList(8, 1) = Language.Item("PP_Optimize2")
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_FeedScaleSetting")
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 11
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Labels follow display order, not structure order: row 0 Time, 1 MaxPortion, 2
        ' MaxAugerTime, 3 NotEmptyTime, 4 to 7 StopDiff1 to StopDiff4, 8 Optimize, 9
        ' ValveCloseTime, 10 Feed_Tare.
        dg_table.AddData(Language.Item("SysFeedScale.Time"), 0, 0)
        dg_table.AddData(Language.Item("SysFeedScale.MaxPortion"), 1, 0)
        dg_table.AddData(Language.Item("SysFeedScale.MaxAugerTime"), 2, 0)
        dg_table.AddData(Language.Item("SysFeedScale.NotEmptyTime"), 3, 0)
        dg_table.AddData(Language.Item("SysFeedScale.StopDiff1"), 4, 0)
        dg_table.AddData(Language.Item("SysFeedScale.StopDiff2"), 5, 0)
        dg_table.AddData(Language.Item("SysFeedScale.StopDiff3"), 6, 0)
        dg_table.AddData(Language.Item("SysFeedScale.StopDiff4"), 7, 0)
        dg_table.AddData(Language.Item("SysFeedScale.Optimize"), 8, 0)
        dg_table.AddData(Language.Item("SysFeedScale.ValveCloseTime"), 9, 0)
        dg_table.AddData(Language.Item("SysFeedScale.Feed_Tare"), 10, 0)

        dg_table.Item(0, 1) = FromNumToTime(SysFeedScale.Time)
        dg_table.Item(1, 1) = WeightToView(SysFeedScale.MaxPortion, False)
        dg_table.Item(2, 1) = SysFeedScale.MaxAugerTime
        dg_table.Item(3, 1) = SysFeedScale.NotEmptyTime
        dg_table.Item(4, 1) = WeightToView(SysFeedScale.StopDiff1, False)
        dg_table.Item(5, 1) = WeightToView(SysFeedScale.StopDiff2, False)
        dg_table.Item(6, 1) = WeightToView(SysFeedScale.StopDiff3, False)
        dg_table.Item(7, 1) = WeightToView(SysFeedScale.StopDiff4, False)
        ' The Optimize number picks its label by key, so a stored value of 2 shows the
        ' PP_Optimize2 text, matching one of the combo entries.
        dg_table.Item(8, 1) = Language.Item("PP_Optimize" & SysFeedScale.Optimize)
        dg_table.Item(9, 1) = SysFeedScale.ValveCloseTime
        dg_table.Item(10, 1) = SysFeedScale.Feed_Tare
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Each row is written back to the field it was filled from, using the inverse conversion where
    ''' one was applied: FromTimeToNum for row 0 and WeightToTransmit for rows 1 and 4 to 7.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        SysFeedScale.Time = FromTimeToNum(dg_table.Item(0, 1))
        SysFeedScale.MaxPortion = WeightToTransmit(dg_table.Item(1, 1))
        SysFeedScale.MaxAugerTime = dg_table.Item(2, 1)
        SysFeedScale.NotEmptyTime = dg_table.Item(3, 1)
        SysFeedScale.StopDiff1 = WeightToTransmit(dg_table.Item(4, 1))
        SysFeedScale.StopDiff2 = WeightToTransmit(dg_table.Item(5, 1))
        SysFeedScale.StopDiff3 = WeightToTransmit(dg_table.Item(6, 1))
        SysFeedScale.StopDiff4 = WeightToTransmit(dg_table.Item(7, 1))
        ' Optimize is read from the display grid rather than from dg_table, unlike every other
        ' row.
        SysFeedScale.Optimize = dg_display.Item(8, 1)
        SysFeedScale.ValveCloseTime = dg_table.Item(9, 1)
        SysFeedScale.Feed_Tare = dg_table.Item(10, 1)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        ' Max auger time (row 2) and valve close time (row 9) are Byte fields.
        If (row_num = 2 Or row_num = 9) And Not Utilities.CheckMinMaxValue(dg_table(row_num, col_num), 0, 255) Then
            ' An out-of-range entry, such as 300 in row 9, shows the 0 to 255 limits and reverts
            ' the cell to its last accepted value.
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), 0, 255)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Every other row, and any in-range value in rows 2 and 9, is accepted unchecked and
        ' becomes the value restored on a later rejection.
        help_array(row_num, col_num) = dg_table(row_num, col_num)
    End Sub

#End Region

End Class
