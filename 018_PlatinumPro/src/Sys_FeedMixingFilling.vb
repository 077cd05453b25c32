' Edits mixing and feed-filling settings: single values plus per-hopper-auger arrays sized from
' the device group count. InitializeTable must run first, because it fixes the auger count, builds
' the structure with arrays of that size and records its byte size.
' ConvertDataFromStructureToDataTable lays the structure out as an 18-row grid with three header
' rows and snapshots it into help_array. ValueValidation checks each edit by row and restores bad
' input from that snapshot, UpdateStruct writes the grid back, and CopyData serialises the whole
' structure to or from conv_buf.
Imports DalnoMex

Public Class Sys_FeedMixingFilling
    Inherits cPlatinumProTable

    Public m_structMixingFilling As MixingFilling
    ''' <summary>
    ''' Highest auger index, one less than the group's device count; the CopyData loops run 0 To
    ''' this value so each auger is covered, e.g. a count of 2 gives 1 and indices 0 and 1.
    ''' </summary>
    Public m_intTotalHopperAuger As Byte

    Public Sub New()
        m_intTableCommandID = 298
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTotalHopperAuger = m_objDevicesGroupsManager.MaxDevicesInGroup("InterHopperAuger", TypeOfIO.output) - 1

        m_structMixingFilling = New MixingFilling(m_intTotalHopperAuger)
        ' The size is taken after the arrays are created, so it includes every per-auger element.
        m_intTotalTableDataSize = Utilities.sizeof(m_structMixingFilling)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' One index variable, starting at 1, is handed to every call. The field order below, not
        ' the grid order, defines the buffer layout, with each per-auger array sent as one
        ' contiguous run.
        Dim index As Integer = 1
        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.MaxPortionWeight, data_direction, index)
        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.StopBand, data_direction, index)

        For i As Int16 = 0 To m_intTotalHopperAuger
            Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.InterHopperAugerFeedRate(i), data_direction, index)
        Next

        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.FeedTare, data_direction, index)

        For i As Int16 = 0 To m_intTotalHopperAuger
            Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.TimeFirstLineHopper(i), data_direction, index)
        Next

        For i As Int16 = 0 To m_intTotalHopperAuger
            Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.TimeLastLineHopper(i), data_direction, index)
        Next

        For i As Int16 = 0 To m_intTotalHopperAuger
            Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.FeedGap(i), data_direction, index)
        Next

        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.NotEmptyTime, data_direction, index)
        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.ValveCloseTime, data_direction, index)
        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.MaxAugerTime, data_direction, index)
        Call Utilities.ElementConverterA(conv_buf, m_structMixingFilling.Optimizer, data_direction, index)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Rows 0, 8 and 13 are section headers with empty values. Row 5 is a combo whose three
        ' entries are added in order, so entry n carries the label keyed by Optimizer value n.
        dg_display.SetRowAsHeader(0, 0)
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.CellFormat(2, 1) = "{0:0}"
        dg_display.CellFormat(3, 1) = "{0:0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"

        dg_display.CellPresentation(5, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(5, 1) = Language("PP_Set_MixingOptimizer0")
        dg_display.ComboCellList(5, 1) = Language("PP_Set_MixingOptimizer1")
        dg_display.ComboCellList(5, 1) = Language("PP_Set_MixingOptimizer2")

        dg_display.CellFormat(6, 1) = "{0:0}"
        dg_display.CellFormat(7, 1) = "{0:0}"

        dg_display.SetRowAsHeader(8, 0)
        dg_display.CellFormat(9, 1) = "{0:0}"
        dg_display.CellFormat(10, 1) = "{0:0}"
        dg_display.CellFormat(11, 1) = "{0:0}"
        dg_display.CellFormat(12, 1) = "{0:0}"

        dg_display.SetRowAsHeader(13, 0)
        dg_display.CellFormat(14, 1) = "{0:0}"
        dg_display.CellFormat(15, 1) = "{0:0}"
        dg_display.CellFormat(16, 1) = "{0:0}"
        dg_display.CellFormat(17, 1) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 18
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        ' Row labels come from language keys numbered by row, PP_Set_Mixing0 to PP_Set_Mixing17.
        For i As Int32 = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PP_Set_Mixing" & i)
        Next

        dg_table(0, 1) = ""
        ' Weights pass through WeightToView for display and through WeightToTransmit on the way
        ' back in UpdateStruct; counts and times are shown as stored.
        dg_table(1, 1) = WeightToView(m_structMixingFilling.MaxPortionWeight, False)
        dg_table(2, 1) = m_structMixingFilling.MaxAugerTime
        dg_table(3, 1) = m_structMixingFilling.NotEmptyTime
        dg_table(4, 1) = WeightToView(m_structMixingFilling.StopBand, False)
        dg_table(5, 1) = Language("PP_Set_MixingOptimizer" & m_structMixingFilling.Optimizer)
        dg_table(6, 1) = m_structMixingFilling.ValveCloseTime
        dg_table(7, 1) = m_structMixingFilling.FeedTare
        dg_table(8, 1) = ""
        ' Only the first two augers appear in the grid: rows 9 to 12 show index 0 and rows 14 to
        ' 17 show index 1, while CopyData still transfers every index up to m_intTotalHopperAuger.
        dg_table(9, 1) = WeightToView(m_structMixingFilling.InterHopperAugerFeedRate(0), False)
        dg_table(10, 1) = m_structMixingFilling.TimeFirstLineHopper(0)
        dg_table(11, 1) = m_structMixingFilling.TimeLastLineHopper(0)
        dg_table(12, 1) = m_structMixingFilling.FeedGap(0)
        dg_table(13, 1) = ""
        dg_table(14, 1) = WeightToView(m_structMixingFilling.InterHopperAugerFeedRate(1), False)
        dg_table(15, 1) = m_structMixingFilling.TimeFirstLineHopper(1)
        dg_table(16, 1) = m_structMixingFilling.TimeLastLineHopper(1)
        dg_table(17, 1) = m_structMixingFilling.FeedGap(1)

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        m_structMixingFilling.MaxPortionWeight = WeightToTransmit(dg_table.Data(1, 1))
        m_structMixingFilling.MaxAugerTime = dg_table.Data(2, 1)
        m_structMixingFilling.NotEmptyTime = dg_table.Data(3, 1)
        m_structMixingFilling.StopBand = WeightToTransmit(dg_table.Data(4, 1))
        ' Optimizer is taken from the display grid's row-5 combo cell rather than from dg_table.
        m_structMixingFilling.Optimizer = dg_display.Item(5, 1)
        m_structMixingFilling.ValveCloseTime = dg_table.Data(6, 1)
        m_structMixingFilling.FeedTare = dg_table.Data(7, 1)
        m_structMixingFilling.InterHopperAugerFeedRate(0) = WeightToTransmit(dg_table.Data(9, 1))
        m_structMixingFilling.TimeFirstLineHopper(0) = dg_table.Data(10, 1)
        m_structMixingFilling.TimeLastLineHopper(0) = dg_table.Data(11, 1)
        m_structMixingFilling.FeedGap(0) = dg_table.Data(12, 1)
        m_structMixingFilling.InterHopperAugerFeedRate(1) = WeightToTransmit(dg_table.Data(14, 1))
        m_structMixingFilling.TimeFirstLineHopper(1) = dg_table.Data(15, 1)
        m_structMixingFilling.TimeLastLineHopper(1) = dg_table.Data(16, 1)
        m_structMixingFilling.FeedGap(1) = dg_table.Data(17, 1)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim MinValue As Object = 0
        Dim MaxValue As Object = 0
        Dim value As Object = dg_table(row_num, col_num)

        If (row_num = 5) Then Exit Sub          'No validation for mode selection

        If (value.ToString = "") Then             'String.Empty happens with cut and delete
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Negative or non-numeric text is also restored silently from help_array, before any range
        ' is chosen.
        If (Not Utilities.CheckMinus(value) Or Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Limits for weight rows are run through WeightToView so the range is in display units,
        ' e.g. row 4 accepts WeightToView(0.1) to WeightToView(8). Header rows 0, 8 and 13 match
        ' no case and keep the 0 to 0 range.
        Select Case row_num
            Case 1
                MinValue = WeightToView(0, False)
                MaxValue = WeightToView(9999, False)
            Case 2
                MinValue = 0
                MaxValue = 255
            Case 3
                MinValue = 0
                MaxValue = 1439
            Case 4
                MinValue = WeightToView(0.1, False)
                MaxValue = WeightToView(8, False)
            Case 6
                MinValue = 0
                MaxValue = 99
            Case 7
                MinValue = 0
                MaxValue = 65535
            Case 9, 14
                MinValue = WeightToView(0, False)
                MaxValue = WeightToView(999, False)
            Case 10, 11, 12, 15, 16, 17
                MinValue = 0
                MaxValue = 999
        End Select

        ' An out-of-range value shows the min/max message and is restored. An accepted value
        ' becomes the new help_array entry, which later rejections restore.
        If (Not Utilities.CheckMinMaxValue(value, MinValue, MaxValue)) Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxValue)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = value

    End Sub

End Class
