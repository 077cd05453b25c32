' Edits a feed-plan parameter record as a two-column grid of labels and values, and converts it to
' and from the byte buffer conv_buf. InitializeTable picks the record shape from
' m_intMemoryVersion. Versions 3 and up use FeedPlanUpdate, which adds StartTime and holds
' ValveCloseTime, MaxAugerTime and Optimize as Short; earlier versions use FeedPlan, where those
' fields are Byte. CopyData, ConvertDataFromStructureToDataTable and UpdateStruct branch on the
' same version test, and their Ver3 paths DirectCast the record, so InitializeTable must run
' before any of them. Rows are formatted, labelled, filled and read back in one shared order, so
' row positions must stay aligned across these methods.
Imports DalnoMex
Imports SolnoLio

Partial Public Class Sys_FeedPlan
    Inherits cPlatinumTable
    ''' <summary>
    ''' Typed as FeedPlan, so plain member access reaches the base Byte fields; the Short fields of
    ''' a FeedPlanUpdate are reached only through DirectCast.
    ''' </summary>
    Dim m_structFeedPlan As FeedPlan

    ''' <summary>
    ''' Record layout for memory versions below 3. StopDiff holds one weight per auger and is read
    ''' and written at indices 0 to 2.
    ''' </summary>
    Private Class FeedPlan
        Public StopDiff() As Single
        Public MaxPortion As Single
        Public NotEmptyTime As Short
        Public Feed_Tare As UShort
        Public ValveCloseTime As Byte
        Public MaxAugerTime As Byte
        Public Optimize As Byte

        Sub New(ByVal NumberOfAugers As Short)
            ' ReDim takes an upper bound, not a count, so New FeedPlan(3) gives StopDiff indices 0
            ' to 3.
            ReDim StopDiff(NumberOfAugers)
        End Sub

    End Class

    ''' <summary>
    ''' Record layout for memory version 3 and up. Its ValveCloseTime, MaxAugerTime and Optimize
    ''' hide the Byte fields of the same names in FeedPlan rather than replace them. Both sets exist
    ''' on an instance, and the static type of the reference decides which one is used.
    ''' </summary>
    Private Class FeedPlanUpdate : Inherits FeedPlan
        Public ValveCloseTime As Short
        Public MaxAugerTime As Short
        Public Optimize As Short
        ''' <summary>
        ''' Exists only in this layout. It is shown with Utilities.FromNumToTime and parsed back
        ''' with Utilities.FromTimeToNum.
        ''' </summary>
        Public StartTime As Short

        Sub New(ByVal NumberOfAugers As Short)
            ' Passes one less than the count because ReDim takes an upper bound: New
            ' FeedPlanUpdate(3) gives StopDiff indices 0 to 2.
            MyBase.New(NumberOfAugers - 1)
        End Sub

    End Class


    Private _stopDiff


    Sub New()
        ' Sets the table's command identifier and hides the column header row.
        m_intTableCommandID = 171
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        ' The base initialization runs first, and the version is read only after it.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Every Ver1/Ver3 dispatcher repeats this same test against 3. If it changed here alone,
        ' the Ver3 DirectCast calls would throw InvalidCastException on a plain FeedPlan.
        If m_intMemoryVersion >= 3 Then
            m_structFeedPlan = New FeedPlanUpdate(3)
        Else
            m_structFeedPlan = New FeedPlan(3)
        End If
    End Sub

    ''' <summary>
    ''' Moves the record between the object and conv_buf in the given direction, choosing the field
    ''' layout by memory version.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If m_intMemoryVersion >= 3 Then
            CopyDataVer3(data_direction)
        Else
            CopyDataVer1(data_direction)
        End If

    End Sub

    Sub CopyDataVer1(ByVal data_direction As DataDirection)

        ' Fields start at offset 1, and every call below shares one offset variable. The call
        ' order therefore fixes the field order in conv_buf, and reordering, adding or removing a
        ' call shifts every later field.
        Dim offset As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.StopDiff(0), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.StopDiff(1), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.StopDiff(2), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.MaxPortion, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.NotEmptyTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.Feed_Tare, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.ValveCloseTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.MaxAugerTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.Optimize, data_direction, offset)

    End Sub

    Sub CopyDataVer3(ByVal data_direction As DataDirection)

        ' The order matches CopyDataVer1 through Feed_Tare. StartTime is then inserted before the
        ' three trailing fields, which are the Short versions reached through DirectCast.
        Dim offset As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.StopDiff(0), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.StopDiff(1), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.StopDiff(2), data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.MaxPortion, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.NotEmptyTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, m_structFeedPlan.Feed_Tare, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).StartTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).ValveCloseTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).MaxAugerTime, data_direction, offset)
        Utilities.ElementConverterA(conv_buf, DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).Optimize, data_direction, offset)

    End Sub

    ''' <summary>
    ''' Sets per-row value formats in column 1, locks the label column and writes the row labels.
    ''' Utilities.increase(i) yields the current row and moves i on, so each call claims the next
    ''' row.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        Dim i As Integer = 0

        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        If m_intMemoryVersion >= 3 Then
            ' In version 3 the extra first row is the start time, shown as a two-part time.
            dg_display.CellFormat(Utilities.increase(i), 1) = "{0:00:00}"
        End If
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0}"
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0}"
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0}"
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0.0}"
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0.0}"
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0.0}"
        ' Optimize sits on row 6 in the nine-row layout and row 7 when the start-time row is
        ' present, and it shows as a combo box. All three PP_FeedPlan entries go to the same row,
        ' and i advances only on the third. Option n therefore matches Optimize value n, as the
        ' Convert methods look it up.
        dg_display.CellPresentation(i, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
        dg_display.ComboCellList(i, 1) = Language("PP_FeedPlan0")
        dg_display.ComboCellList(i, 1) = Language("PP_FeedPlan1")
        dg_display.ComboCellList(Utilities.increase(i), 1) = Language("PP_FeedPlan2")

        ' The last two rows, ValveCloseTime and Feed_Tare, show whole numbers.
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0}"
        dg_display.CellFormat(Utilities.increase(i), 1) = "{0:0}"

        ' Labels restart from row 0 in the same order that the Convert and Update methods use.
        i = 0
        If m_intMemoryVersion >= 3 Then
            dg_display.Item(Utilities.increase(i), 0) = Language("TimeStrWithFormat")
        End If
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlan.MaxPortion")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlan.MaxAugerTime")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlan.NotEmptyTime")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlanStopDiff.StopDiff1")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlanStopDiff.StopDiff2")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlanStopDiff.StopDiff3")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlan.Optimize")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlan.ValveCloseTime")
        dg_display.Item(Utilities.increase(i), 0) = Language("m_structFeedPlan.Feed_Tare")

        Return True


    End Function


    Public Overrides Sub SetRowsAndColsNum()
        ' Nine value rows, plus one for StartTime from version 3, so 10 rows then. The two columns
        ' are label and value.
        m_intTableTotalRows = 9
        m_intTableTotalColumns = 2

        If m_intMemoryVersion >= 3 Then
            m_intTableTotalRows += 1
        End If


    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If m_intMemoryVersion >= 3 Then
            ConvertDataFromStructureToDataTableVer3(dg_table)
        Else
            ConvertDataFromStructureToDataTableVer1(dg_table)
        End If


    End Sub

    ''' <summary>
    ''' Writes display values into column 1 in row order. Weights go through WeightToView, and
    ''' Optimize becomes the PP_FeedPlan text for its value: for example, Optimize = 2 shows
    ''' Language("PP_FeedPlan2").
    ''' </summary>
    Sub ConvertDataFromStructureToDataTableVer1(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer = 0

        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.MaxPortion, False)
        dg_table(Utilities.increase(i), 1, -1) = m_structFeedPlan.MaxAugerTime
        dg_table(Utilities.increase(i), 1, -1) = m_structFeedPlan.NotEmptyTime
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.StopDiff(0), False)
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.StopDiff(1), False)
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.StopDiff(2), False)
        dg_table(Utilities.increase(i), 1, -1) = Language("PP_FeedPlan" & CStr(m_structFeedPlan.Optimize))
        dg_table(Utilities.increase(i), 1, -1) = m_structFeedPlan.ValveCloseTime
        dg_table(Utilities.increase(i), 1, -1) = m_structFeedPlan.Feed_Tare

        ' Runs after every row is filled, so help_array holds the shown values that
        ' ValueValidationVer1 restores when an edit is rejected.
        UpdateHelpArray(dg_table)


    End Sub

    Sub ConvertDataFromStructureToDataTableVer3(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer = 0

        ' Row 0 here is StartTime, which pushes every other row down by one compared with Ver1.
        dg_table(Utilities.increase(i), 1, -1) = Utilities.FromNumToTime(DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).StartTime)
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.MaxPortion, False)
        dg_table(Utilities.increase(i), 1, -1) = DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).MaxAugerTime
        dg_table(Utilities.increase(i), 1, -1) = m_structFeedPlan.NotEmptyTime
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.StopDiff(0), False)
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.StopDiff(1), False)
        dg_table(Utilities.increase(i), 1, -1) = WeightToView(m_structFeedPlan.StopDiff(2), False)
        ' Reads the Short Optimize through DirectCast, because the base Byte field is a separate
        ' field.
        dg_table(Utilities.increase(i), 1, -1) = Language("PP_FeedPlan" & CInt(DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).Optimize))
        dg_table(Utilities.increase(i), 1, -1) = DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).ValveCloseTime
        dg_table(Utilities.increase(i), 1, -1) = m_structFeedPlan.Feed_Tare

        UpdateHelpArray(dg_table)


    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If m_intMemoryVersion >= 3 Then
            UpdateStructVer3(dg_table, dg_display, AbortTransmit)
        Else
            UpdateStructVer1(dg_table, dg_display, AbortTransmit)
        End If


    End Sub


    ''' <summary>
    ''' Reads the grid back into the record in the row order that
    ''' ConvertDataFromStructureToDataTableVer1 writes. MaxPortion and Optimize come from dg_display
    ''' and the rest from dg_table, with weights passed through WeightToTransmit. AbortTransmit is
    ''' left unchanged.
    ''' </summary>
    Sub UpdateStructVer1(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer = 0

        m_structFeedPlan.MaxPortion = WeightToTransmit(dg_display.Item(Utilities.increase(i), 1))
        ' MaxAugerTime is a Byte in this layout, and the 0 to 255 range that ValueValidationVer1
        ' checks on row 1 matches it.
        m_structFeedPlan.MaxAugerTime = dg_table(Utilities.increase(i), 1, -1)
        m_structFeedPlan.NotEmptyTime = dg_table(Utilities.increase(i), 1, -1)
        m_structFeedPlan.StopDiff(0) = WeightToTransmit(dg_table(Utilities.increase(i), 1, -1))
        m_structFeedPlan.StopDiff(1) = WeightToTransmit(dg_table(Utilities.increase(i), 1, -1))
        m_structFeedPlan.StopDiff(2) = WeightToTransmit(dg_table(Utilities.increase(i), 1, -1))
        m_structFeedPlan.Optimize = dg_display.Item(Utilities.increase(i), 1)
        m_structFeedPlan.ValveCloseTime = dg_table(Utilities.increase(i), 1, -1)
        m_structFeedPlan.Feed_Tare = dg_table(Utilities.increase(i), 1, -1)

    End Sub

    ''' <summary>
    ''' Works like UpdateStructVer1, except that row 0 is the start time parsed with FromTimeToNum.
    ''' The three shadowed fields are written through DirectCast, so the Short fields that
    ''' CopyDataVer3 sends receive the values.
    ''' </summary>
    Sub UpdateStructVer3(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer = 0

        DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).StartTime = Utilities.FromTimeToNum(dg_display.Item(Utilities.increase(i), 1))
        m_structFeedPlan.MaxPortion = WeightToTransmit(dg_display.Item(Utilities.increase(i), 1))
        DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).MaxAugerTime = dg_table(Utilities.increase(i), 1, -1)
        m_structFeedPlan.NotEmptyTime = dg_table(Utilities.increase(i), 1, -1)
        m_structFeedPlan.StopDiff(0) = WeightToTransmit(dg_table(Utilities.increase(i), 1, -1))
        m_structFeedPlan.StopDiff(1) = WeightToTransmit(dg_table(Utilities.increase(i), 1, -1))
        m_structFeedPlan.StopDiff(2) = WeightToTransmit(dg_table(Utilities.increase(i), 1, -1))
        DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).Optimize = dg_display.Item(Utilities.increase(i), 1)
        DirectCast(m_structFeedPlan, Sys_FeedPlan.FeedPlanUpdate).ValveCloseTime = dg_table(Utilities.increase(i), 1, -1)
        m_structFeedPlan.Feed_Tare = dg_table(Utilities.increase(i), 1, -1)

    End Sub

    ''' <summary>
    ''' Dispatches on m_enumTableVersion, which is a different selector from the m_intMemoryVersion
    ''' used by the other methods.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If m_enumTableVersion = TableVersion.Ver1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        ElseIf m_enumTableVersion = TableVersion.Ver2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        End If


    End Sub

    ''' <summary>
    ''' Checks one edited cell against per-row limits, numbered for the nine-row layout without a
    ''' start-time row. A rejected value is replaced by the last accepted one from help_array, and
    ''' an accepted one becomes the new restore point.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim value As Object = dg_table(row_num, col_num, -1)

        ' Optimize is a combo choice, so it gets no numeric check and help_array is not updated
        ' for it.
        If row_num = 6 Then 'Optimize
            Exit Sub
        End If

        ' Restores the cell when either CheckMinus or IsNumeric does not return True.
        If Not (Utilities.CheckMinus(value) = True) Or Not (IsNumeric(value) = True) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Weight limits go through WeightToView so they are in the same form as the shown value.
        ' Unlisted rows, including a row 9, exit without a range check or a help_array update.
        Select Case row_num
            Case 0
                min_val = WeightToView(0, False)
                max_val = WeightToView(9999, False)

            Case 1
                min_val = 0
                max_val = 255
            Case 2
                min_val = 0
                max_val = 999
            Case 3, 4, 5
                min_val = WeightToView(0, False)
                max_val = WeightToView(8, False)
            Case 7
                min_val = 0
                max_val = 99
            Case 8
                ' Row 8 is Feed_Tare, a UShort, whose full range is 0 to 65535.
                min_val = 0
                max_val = 65535
            Case Else
                Exit Sub
        End Select
        ' Example: 300 typed in row 1 is outside 0 to 255, so PP_Message5 is shown with those
        ' bounds and the previous value returns. Typing 120 keeps the value and stores it in
        ' help_array.
        If (Utilities.CheckMinMaxValue(value, min_val, max_val) = False) Then
            Utilities.ShowMinMaxMsg(CType(Language("PP_Message5"), String), min_val, max_val)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
