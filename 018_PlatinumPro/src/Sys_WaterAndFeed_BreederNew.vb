' Edits a breeder water-and-feed parameter table, moving values between the byte buffer conv_buf
' and m_structWaterAndFeed. From the struct it builds an upper grid of labelled rows and a lower
' grid of feed-day check boxes plus water times. CopyDataForReceive unpacks the struct, derives
' the cycle length and mode from FeedCycle, and expands the matching day bitmask into
' m_intSelectedDays. ConvertDataFromStructureToDataTable then builds both grids from that state,
' and edits to the lower grid arrive through ValidateDownGrid, which folds the ticks back into
' m_intSelectedFeedDays. UpdateStruct reads the upper grid by row key and the water-times grid by
' position before CopyDataForTransmit packs the struct in the same field order the receive reads.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class Sys_WaterAndFeed_BreederNew

    Inherits cPlatinumProTable
    ''' <summary>
    ''' Live copy of the table's values; every public property reads and writes it directly, and
    ''' both the grids and the byte buffer are filled from it.
    ''' </summary>
    Public m_structWaterAndFeed As Sys_WaterAndFeed_Struct
    ''' <summary>
    ''' Localized cycle names in FeedCycle order, so index 0 is daily and index 6 the week cycle;
    ''' filled by InitializeTable and indexed with FeedCycle when the grid is built.
    ''' </summary>
    Protected m_strListCycleOptions As New List(Of String)
    ''' <summary>
    ''' Day bitmasks indexed by FeedCycleModes value: slot 0 holds FeedWeek and slot 1 FeedDays.
    ''' DAILY (2) has no slot, so code that indexes with m_enumCycleMode must run only in the two
    ''' cycle modes.
    ''' </summary>
    Protected m_intSelectedFeedDays(1) As Byte
    ''' <summary>
    ''' Set only by SetSelectedCycleMode from FeedCycle; decides whether the day grid is built and
    ''' which bitmask slot is used.
    ''' </summary>
    Protected m_enumCycleMode As FeedCycleModes

    ''' <summary>
    ''' Cycle length in days derived from FeedCycle; its numeric value serves as the loop bound for
    ''' day bits and day-grid columns.
    ''' </summary>
    Protected m_enumCycleDays As CycleDays

    ''' <summary>
    ''' One 0/1 entry per day of the current cycle, bit 0 of the mask first; rebuilt by
    ''' SetSelectedCycleMode and shown as the check-box row of the day grid.
    ''' </summary>
    Protected m_intSelectedDays As New List(Of Integer)

    ''' <summary>
    ''' The values double as indexes into m_intSelectedFeedDays: WEEK_CYCLE is 0 and DAY_CYCLE is 1.
    ''' </summary>
    Protected Enum FeedCycleModes
        WEEK_CYCLE = 0
        DAY_CYCLE
        DAILY
    End Enum

    ''' <summary>
    ''' Each member's value is its day count, with Daily at 0; _2_Days starts at 2 and the rest
    ''' follow, so Week is 7. A FeedCycle n above 0 maps to n + 1, e.g. FeedCycle 6 gives Week.
    ''' </summary>
    Protected Enum CycleDays
        Daily = 0
        [_2_Days] = 2
        [_3_Days]
        [_4_Days]
        [_5_Days]
        [_6_Days]
        Week
    End Enum

    ''' <summary>
    ''' Field order matches the order CopyDataForReceive and CopyDataForTransmit walk the buffer;
    ''' WaterFrom and WaterTo hold two start/stop pairs edited in the water-times grid.
    ''' </summary>
    Public Class Sys_WaterAndFeed_Struct
        Public TargetOffset As Single
        Public TargetFrom As Int16
        Public TargetTo As Int16
        Public LineDown1 As Int16
        Public LineDown2 As Int16
        Public LineUp1 As Int16
        Public LineUp2 As Int16
        Public WaterCycleOn As Int16
        Public WaterCycleOff As Int16
        Public FeederCycleOn As Int16
        Public FeederCycleOff As Int16
        Public AugerCycleOn As Int16
        Public AugerCycleOff As Int16
        Public FeedCycle As Byte
        Public FeedDays As Byte
        Public FeedWeek As Byte
        Public WaterFrom(1) As Single
        Public WaterTo(1) As Single
    End Class
    ''' <summary>
    ''' Registers ValidateDownGrid for the grid's validation event and keeps the handling at this
    ''' table, with no action passed to the upper level.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim oTableGridEventSingleDefinition As New TableGridEventsHandlerDefinition
        oTableGridEventSingleDefinition.GridEvent = DataGridViewEvents.CausesValidation
        oTableGridEventSingleDefinition.EventHandler = AddressOf ValidateDownGrid
        oTableGridEventSingleDefinition.PerformActionInUpperLevel = False
        oTableGridEventSingleDefinition.ActionToPerform = ActionToPerformInUpperLevel.none
        TableGridEventListObject.Add(oTableGridEventSingleDefinition)
    End Sub
    ''' <summary>
    ''' Takes the lower grid's state after an edit. A days table triggers UpdateCycleDays to fold
    ''' the ticks into the bitmask; extra grids replace the contents of m_objMoreGridData in place,
    ''' keeping the same list object that DownGridProperties hands out, before UpdateFeedTime is
    ''' called.
    ''' </summary>
    Private Sub ValidateDownGrid(DownGridData As GridProperties)
        m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow

        If DownGridData.Data IsNot Nothing Then
            m_objDtForDownGrid = DownGridData.Data
            UpdateCycleDays()
        End If
        If DownGridData.MoreGridData IsNot Nothing Then
            m_objMoreGridData.Clear()
            m_objMoreGridData.AddRange(DownGridData.MoreGridData)
            UpdateFeedTime()
        End If
    End Sub
    ''' <summary>
    ''' This and the pass-through properties below read and write m_structWaterAndFeed with no range
    ''' checks.
    ''' </summary>
    Public Property TargetOffset As Single
        Get
            Return m_structWaterAndFeed.TargetOffset
        End Get
        Set(value As Single)
            m_structWaterAndFeed.TargetOffset = value
        End Set
    End Property
    ''' <summary>
    ''' DataGridView DataError handler: a ConstraintException marks the row and cell with error text
    ''' and is logged; every error of any type is then swallowed and the edit cancelled, so the bad
    ''' value is not committed.
    ''' </summary>
    Private Sub HandleGridError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
        Dim dgv As System.Windows.Forms.DataGridView = sender
        If TypeOf e.Exception Is ConstraintException Then
            dgv.Rows(e.RowIndex).ErrorText = "an error"
            dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "an error"
            Utilities.WriteErrorToFile("Scale-GlobalSetting", "HandleGridError", CByte(m_intControllerID), TableCmd, "TypeOf (e.Exception) Is ConstraintException {A}", 0, True, "MainScreenGridError", False)
            e.ThrowException = False
        End If

        ' view indexes
        Dim rowIndexString As String
        If CObj(e.RowIndex) IsNot Nothing Then
            rowIndexString = e.RowIndex.ToString()
        End If

        Dim colIndexString As String
        If CObj(e.ColumnIndex) IsNot Nothing Then
            colIndexString = e.ColumnIndex.ToString()
        End If

        e.ThrowException = False
        e.Cancel = True
    End Sub

    Public Property TargetFrom As Int16
        Get
            Return m_structWaterAndFeed.TargetFrom
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.TargetFrom = value
        End Set
    End Property

    Public Property TargetTo As Int16
        Get
            Return m_structWaterAndFeed.TargetTo
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.TargetTo = value
        End Set
    End Property

    Public Property LineDown1 As Int16
        Get
            Return m_structWaterAndFeed.LineDown1
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.LineDown1 = value
        End Set
    End Property

    Public Property LineDown2 As Int16
        Get
            Return m_structWaterAndFeed.LineDown2
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.LineDown2 = value
        End Set
    End Property

    Public Property LineUp1 As Int16
        Get
            Return m_structWaterAndFeed.LineUp1
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.LineUp1 = value
        End Set
    End Property

    Public Property LineUp2 As Int16
        Get
            Return m_structWaterAndFeed.LineUp2
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.LineUp2 = value
        End Set
    End Property

    Public Property WaterCycleOn As Int16
        Get
            Return m_structWaterAndFeed.WaterCycleOn
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.WaterCycleOn = value
        End Set
    End Property

    Public Property WaterCycleOff As Int16
        Get
            Return m_structWaterAndFeed.WaterCycleOff
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.WaterCycleOff = value
        End Set
    End Property

    Public Property FeederCycleOn As Int16
        Get
            Return m_structWaterAndFeed.FeederCycleOn
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.FeederCycleOn = value
        End Set
    End Property

    Public Property FeederCycleOff As Int16
        Get
            Return m_structWaterAndFeed.FeederCycleOff
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.FeederCycleOff = value
        End Set
    End Property

    Public Property AugerCycleOn As Int16
        Get
            Return m_structWaterAndFeed.AugerCycleOn
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.AugerCycleOn = value
        End Set
    End Property

    Public Property AugerCycleOff As Int16
        Get
            Return m_structWaterAndFeed.AugerCycleOff
        End Get
        Set(value As Int16)
            m_structWaterAndFeed.AugerCycleOff = value
        End Set
    End Property

    ''' <summary>
    ''' Not range-checked here, but UpdateDataGrid indexes m_strListCycleOptions with it, so only 0
    ''' to 6 can be displayed.
    ''' </summary>
    Public Property FeedCycle As Byte
        Get
            Return m_structWaterAndFeed.FeedCycle
        End Get
        Set(value As Byte)
            m_structWaterAndFeed.FeedCycle = value
        End Set
    End Property

    ''' <summary>
    ''' Default indexer over the localized cycle names; the index must lie from 0 to
    ''' NofFeedCycleOptions - 1 or the list raises an exception.
    ''' </summary>
    Default Public ReadOnly Property FeedCycleOptions(ByVal index As Integer) As String
        Get
            Return m_strListCycleOptions(index)
        End Get
    End Property

    Public ReadOnly Property NofFeedCycleOptions As Integer
        Get
            Return m_strListCycleOptions.Count
        End Get
    End Property

    ''' <summary>
    ''' In a cycle mode, refreshes counts, data and extra grids from the current days table before
    ''' returning. In daily mode it returns the object as UpdateDownGrid last left it, which there
    ''' is a fresh empty GridProperties.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
        Get
            If m_enumCycleDays <> CycleDays.Daily Then
                m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
                m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
                m_objDownGridProperties.Data = m_objDtForDownGrid
                m_objDownGridProperties.IsReadOnly = False
                m_objDownGridProperties.MoreGridData = m_objMoreGridData
            End If
            Return m_objDownGridProperties
        End Get
    End Property

    ''' <summary>
    ''' Replaced by a new instance in daily mode, so holders of an older reference do not see later
    ''' changes.
    ''' </summary>
    Protected m_objDownGridProperties As New GridProperties
    ''' <summary>
    ''' After PrepareWaterOnNoFeedDaysGridForDisplay this holds the water-times grid as its single
    ''' entry; the same list instance is assigned to MoreGridData.
    ''' </summary>
    Protected m_objMoreGridData As New List(Of GridProperties)
    ''' <summary>
    ''' Sets the table identity (command 302 and the header table name), turns on the lower grid,
    ''' and gives it an empty DataTable so Reset and column counts work before any data arrives.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 302
        _ShowColumnsHeader = False
        m_structWaterAndFeed = New Sys_WaterAndFeed_Struct
        m_strTableName = "Sys_Param_WaterAndFeed_Header"
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' Appends the seven localized cycle names after base initialization. Their order must stay 0
    ''' to 6 to match FeedCycle, and each call appends another seven.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strListCycleOptions.AddRange({Language("WeekDays_Daily"), Language("Skip_A_Day_Options_2_Day"),
                          Language("Skip_A_Day_Options_3_Day"),
                          Language("Skip_A_Day_Options_4_Day"),
                          Language("Skip_A_Day_Options_5_Day"),
                          Language("Skip_A_Day_Options_6_Day"),
                          Language("Skip_A_Day_Options_Week")})
    End Sub

    ''' <summary>
    ''' Unpacks the received buffer into the struct field by field, both WaterFrom entries before
    ''' both WaterTo entries, then recomputes the derived cycle state. The sequence must match
    ''' CopyDataForTransmit.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()
        Dim num_of_bytes As Integer = 1
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TargetOffset, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TargetFrom, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TargetTo, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineDown1, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineDown2, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineUp1, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineUp2, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterCycleOn, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterCycleOff, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeederCycleOn, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeederCycleOff, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.AugerCycleOn, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.AugerCycleOff, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        For index = 0 To m_structWaterAndFeed.WaterFrom.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom(index), DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Next
        For index = 0 To m_structWaterAndFeed.WaterTo.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo(index), DataDirection.FromConverterToElement, num_of_bytes, IsBigEndian)
        Next

        ' Example: FeedCycle 2 gives 2 + 1 = 3, CycleDays._3_Days, while FeedCycle 0 stays Daily
        ' rather than becoming 1.
        m_enumCycleDays = If(m_structWaterAndFeed.FeedCycle = 0, CycleDays.Daily, CType(m_structWaterAndFeed.FeedCycle + 1, CycleDays))

        m_boolFeedCycleInCycle = False
        If m_structWaterAndFeed.FeedCycle > 0 Then
            m_boolFeedCycleInCycle = True
        End If
        ' FeedWeek goes to slot 0 and FeedDays to slot 1, so SetSelectedCycleMode can index the
        ' array by mode.
        m_intSelectedFeedDays(0) = m_structWaterAndFeed.FeedWeek
        m_intSelectedFeedDays(1) = m_structWaterAndFeed.FeedDays

        ' Must follow the assignments above, since it reads both m_enumCycleDays and
        ' m_intSelectedFeedDays.
        SetSelectedCycleMode()

    End Sub

    ''' <summary>
    ''' Packs the struct into the buffer in the same order CopyDataForReceive reads it. It then
    ''' recomputes cycle days and the in-cycle flag from the FeedCycle just packed and shares the
    ''' flag with m_objProgramSetup. The cycle mode and day list are left as they were.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()

        Dim num_of_bytes As Integer = 1
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TargetOffset, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TargetFrom, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.TargetTo, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineDown1, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineDown2, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineUp1, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.LineUp2, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterCycleOn, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterCycleOff, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeederCycleOn, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeederCycleOff, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.AugerCycleOn, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.AugerCycleOff, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)

        For index = 0 To m_structWaterAndFeed.WaterFrom.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom(index), DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Next
        For index = 0 To m_structWaterAndFeed.WaterTo.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo(index), DataDirection.FromElementToConverter, num_of_bytes, IsBigEndian)
        Next

        m_enumCycleDays = If(m_structWaterAndFeed.FeedCycle = 0, CycleDays.Daily, CType(m_structWaterAndFeed.FeedCycle + 1, CycleDays))

        m_boolFeedCycleInCycle = False
        If m_structWaterAndFeed.FeedCycle > 0 Then
            m_boolFeedCycleInCycle = True
        End If
        m_objProgramSetup.FeedCycleInCycle = m_boolFeedCycleInCycle

    End Sub

    ''' <summary>
    ''' Chooses the mode from FeedCycle and, outside daily mode, expands that mode's bitmask into
    ''' m_intSelectedDays, one entry per cycle day.
    ''' </summary>
    Protected Sub SetSelectedCycleMode()

        Dim intDayBit As Integer

        m_intSelectedDays.Clear()
        Select Case m_structWaterAndFeed.FeedCycle
            Case 0
                m_enumCycleMode = FeedCycleModes.DAILY
            Case 6
                m_enumCycleMode = FeedCycleModes.WEEK_CYCLE
            Case Else
                m_enumCycleMode = FeedCycleModes.DAY_CYCLE
        End Select

        If m_enumCycleMode <> FeedCycleModes.DAILY Then


            For index As Integer = 1 To m_enumCycleDays
                ' Takes bit index - 1 of the mask, with And 7 keeping the shift count in 0 to 7.
                ' Example: FeedCycle 2 gives three days, and FeedDays 5 (binary 101) yields 1, 0,
                ' 1.
                intDayBit = (m_intSelectedFeedDays(m_enumCycleMode) >> ((index - 1) And 7)) And 1
                m_intSelectedDays.Add(intDayBit)
            Next index

        End If


    End Sub
    ''' <summary>
    ''' Styles the upper grid: read-only left-aligned labels, centred values, combo cells for
    ''' registered combo rows, header rows, and one-decimal format on Decimal_rows. Always returns
    ''' True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' set combos
        Dim index As Integer
        Dim combo_elements As combo_def


        For index = 0 To combo_rows.Count - 1
            combo_elements = combo_rows(index)
            ' Rows whose combo is already in the grid are skipped both here and when the lists are
            ' filled below.
            If Not combo_elements.ComboAlreadyAddedToGrid Then
                dg_display.CellPresentation(combo_elements.grid_row, 1) = New DataGridViewComboBoxCell
            End If
        Next

        Dim element As Integer
        For index = 0 To combo_rows.Count - 1
            combo_elements = combo_rows(index)
            Try
                If Not combo_elements.ComboAlreadyAddedToGrid Then
                    ' The bound is inclusive, so nof_combo_rows acts as a last index into
                    ' m_strListCycleOptions. An index past the list raises an exception that the
                    ' empty Catch swallows for that combo row.
                    For element = 0 To combo_elements.nof_combo_rows
                        If combo_elements.name = "CycleOptions" Then
                            dg_display.ComboCellList(combo_elements.grid_row, 1) = m_strListCycleOptions(element)
                        End If
                    Next element
                End If
            Catch ex As Exception

            End Try
        Next

        For index = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(index), 0)
        Next
        For index = 0 To Decimal_rows.Count - 1
            ' One decimal place, so a value of 2 shows as 2.0.
            dg_display.CellFormat(Decimal_rows(index), 1) = "{0:0.0}"

        Next

        Return True

    End Function
    ''' <summary>
    ''' Builds the two-by-four water-times grid: row 0 holds read-only Start/Stop labels for two
    ''' periods, and row 1 holds editable times from WaterFrom(0), WaterTo(0), WaterFrom(1) and
    ''' WaterTo(1) in that column order, which UpdateStruct reads back by position.
    ''' </summary>
    Private Sub PrepareWaterOnNoFeedDaysGridForDisplay()


        Dim objDownGridData As New GridProperties
        Dim DtDownGrid As New DataTable
        Dim objRow As DataRow

        objDownGridData.GridCellsDefinition = New List(Of GridCellDefinition)

        For intColumnIndex As Integer = 0 To 3
            ' An empty name makes DataTable assign default names such as Column1, so the four
            ' columns do not clash.
            DtDownGrid.Columns.Add("")
            SetDownGridCellsDefinition(objDownGridData.GridCellsDefinition, 0, intColumnIndex, GridCellType.NumericTextBox, True)

            SetDownGridCellsDefinition(objDownGridData.GridCellsDefinition, 1, intColumnIndex, GridCellType.NumericTextBox, False)

        Next

        objRow = DtDownGrid.NewRow
        objRow(0) = Language("PP_Start")
        objRow(1) = Language("PP_Stop_Cont0")
        objRow(2) = Language("PP_Start")
        objRow(3) = Language("PP_Stop_Cont0")
        DtDownGrid.Rows.Add(objRow)

        objRow = DtDownGrid.NewRow
        objRow(0) = String.Format("{0:00:00}", FromNumToTime(m_structWaterAndFeed.WaterFrom(0)))
        objRow(1) = String.Format("{0:00:00}", FromNumToTime(m_structWaterAndFeed.WaterTo(0)))
        objRow(2) = String.Format("{0:00:00}", FromNumToTime(m_structWaterAndFeed.WaterFrom(1)))
        objRow(3) = String.Format("{0:00:00}", FromNumToTime(m_structWaterAndFeed.WaterTo(1)))
        DtDownGrid.Rows.Add(objRow)

        DtDownGrid.TableName = Language("WaterOnNoFeedDaysHeader")

        objDownGridData.Data = DtDownGrid

        UpdateHelpArray(DtDownGrid)

        objDownGridData.IsReadOnly = False
        ' The list is cleared and refilled in place; UpdateStruct reads only entry 0.
        m_objMoreGridData.Clear()
        m_objMoreGridData.Add(objDownGridData)

    End Sub
    ''' <summary>
    ''' The upper grid has five columns, of which only the first two, label and value, are
    ''' displayed; UpdateDataGrid keeps a row key and a row number in columns 2 and 3.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intNumberOFColumnsToDisplay = 2

    End Sub
    Protected UpdateGrid3 As Boolean = False
    ''' <summary>
    ''' Rebuilds the upper grid from the struct. Counters and the header and decimal lists are reset
    ''' so row indexes restart at 0, the row count is stored in m_intTableTotalRows, and the lower
    ''' grid is rebuilt without being pushed to the display (UpdateGrid False).
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim row_num As Integer
        Dim combo_row_index As Integer
        Dim header_row_index As Integer
        Dim Decimal_row_index As Integer

        row_num = 0
        combo_row_index = 0
        header_row_index = 0
        Decimal_row_index = 0
        header_rows_list.Clear()
        Decimal_rows.Clear()

        UpdateDataGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        m_intTableTotalRows = row_num

        UpdateHelpArray(dg_table)


        UpdateDownGrid(False)


    End Sub
    Protected header_rows() As Byte
    Protected header_rows_list As New List(Of Integer)
    Protected combo_rows As New List(Of Object)
    Protected Decimal_rows As New List(Of Object)

    ''' <summary>
    ''' Appends the upper-grid rows section by section, each opening with an upper-cased header row
    ''' recorded in header_rows_list. Each data row puts the localized label in column 0, the value
    ''' in column 1, the key in column 2 that UpdateStruct looks up with GetValueFromGridByName, and
    ''' the row number in column 3, where the increase call moves row_num on. Keys here must match
    ''' UpdateStruct exactly.
    ''' </summary>
    Protected Sub UpdateDataGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0, -1) = Language("WaterAndFeedBreeder.HeaderTaget").ToString.ToUpper
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.TargetFrom")
            ' Times go through FromNumToTime for display and come back through FromTimeToNum in
            ' UpdateStruct.
            .Item(row_num, 1, -1) = FromNumToTime(m_structWaterAndFeed.TargetFrom)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.TargetFrom"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.TargetTo")
            .Item(row_num, 1, -1) = FromNumToTime(m_structWaterAndFeed.TargetTo)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.TargetTo"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.TargetOffset")
            ' Shown through DiffToView and read back through DiffToTransmit; the row is also
            ' listed in Decimal_rows for one-decimal formatting.
            .Item(row_num, 1, -1) = DiffToView(m_structWaterAndFeed.TargetOffset)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.TargetOffset"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .Item(row_num, 3, -1) = increase(row_num)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0, -1) = Language("WaterAndFeedBreeder.HeaderFeedLine").ToString.ToUpper
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.LineDown1")
            .Item(row_num, 1, -1) = FromNumToTime(m_structWaterAndFeed.LineDown1)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.LineDown1"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.LineUp1")
            .Item(row_num, 1, -1) = FromNumToTime(m_structWaterAndFeed.LineUp1)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.LineUp1"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.LineDown2")
            .Item(row_num, 1, -1) = FromNumToTime(m_structWaterAndFeed.LineDown2)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.LineDown2"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.LineUp2")
            .Item(row_num, 1, -1) = FromNumToTime(m_structWaterAndFeed.LineUp2)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.LineUp2"
            .Item(row_num, 3, -1) = increase(row_num)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0, -1) = Language("WaterAndFeedBreeder.HeaderWaterCycle").ToString.ToUpper
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.WaterCycleOn.Sec")
            ' Cycle on and off values are shown raw, without time conversion.
            .Item(row_num, 1, -1) = m_structWaterAndFeed.WaterCycleOn
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.WaterCycleOn"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.WaterCycleOff.Sec")
            .Item(row_num, 1, -1) = m_structWaterAndFeed.WaterCycleOff
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.WaterCycleOff"
            .Item(row_num, 3, -1) = increase(row_num)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0, -1) = Language("WaterAndFeedBreeder.HeaderFeederCycle").ToString.ToUpper
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.FeederCycleOn.Sec")
            .Item(row_num, 1, -1) = m_structWaterAndFeed.FeederCycleOn
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.FeederCycleOn"
            .Item(row_num, 3, -1) = increase(row_num)
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.FeederCycleOff.Sec")
            .Item(row_num, 1, -1) = m_structWaterAndFeed.FeederCycleOff
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.FeederCycleOff"
            .Item(row_num, 3, -1) = increase(row_num)

            ' The auger rows exist only without AdvanceFeed. UpdateStruct checks the same flag,
            ' and both must agree or its key lookup misses.
            If Not m_objProgramSetup.AdvanceFeed Then
                dg_table.AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                .Item(increase(row_num), 0, -1) = Language("WaterAndFeedBreeder.HeaderAugerCycle").ToString.ToUpper
                dg_table.AddRow()
                .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.AugerCycleOn.Sec")
                .Item(row_num, 1, -1) = m_structWaterAndFeed.AugerCycleOn
                .Item(row_num, 2, -1) = "WaterAndFeedBreeder.AugerCycleOn"
                .Item(row_num, 3, -1) = increase(row_num)
                dg_table.AddRow()
                .Item(row_num, 0, -1) = Language("WaterAndFeedBreeder.AugerCycleOff.Sec")
                .Item(row_num, 1, -1) = m_structWaterAndFeed.AugerCycleOff
                .Item(row_num, 2, -1) = "WaterAndFeedBreeder.AugerCycleOff"
                .Item(row_num, 3, -1) = increase(row_num)
            End If

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0, -1) = Language("WaterAndFeedBreeder.HeaderFeedCycle").ToString.ToUpper
            dg_table.AddRow()
            .Item(row_num, 0, -1) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            ' Shows the option text at index FeedCycle; a FeedCycle above 6 would index past the
            ' seven names.
            .Item(row_num, 1, -1) = m_strListCycleOptions(m_structWaterAndFeed.FeedCycle)
            .Item(row_num, 2, -1) = "WaterAndFeedBreeder.FeedCycle"
            ' Column 3 is written without advancing here, because the next line's increase call
            ' registers the combo at this row and then advances.
            .Item(row_num, 3, -1) = row_num
            ' Registered under the name CycleOptions, which PrepareGridForDisplay matches when it
            ' fills the combo list.
            define_grid_cell_combo(increase(row_num), 6, "CycleOptions", combo_rows, Nothing, Nothing)

        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the lower grid from m_intSelectedDays. Daily mode has no days grid, so a fresh
    ''' empty GridProperties is published at once, whatever UpdateGrid says. In a cycle mode the
    ''' table gets a label column plus one column per day, a day-name row and a check-box row, and
    ''' the water-times grid as extra data. The display callback runs only when UpdateGrid is True,
    ''' and failures are logged.
    ''' </summary>
    Protected Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
        Dim objRow As DataRow

        ' Reset drops columns as well as rows, so the column count can follow a change in cycle
        ' length.
        m_objDtForDownGrid.Reset()
        If m_enumCycleMode = FeedCycleModes.DAILY Then
            m_objDownGridProperties = New GridProperties
            m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)
        Else

            m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

            ' The bound is inclusive, so a week (7) gives 8 columns, with column 0 holding the row
            ' labels.
            For intColumnIndex As Integer = 0 To m_enumCycleDays
                m_objDtForDownGrid.Columns.Add("")
            Next

            objRow = m_objDtForDownGrid.NewRow
            objRow(0) = Language("PP_Day")
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, 0, GridCellType.NumericTextBox, True)

            m_objDtForDownGrid.Rows.Add(objRow)

            objRow = m_objDtForDownGrid.NewRow
            objRow(0) = Language("PP_Feed")
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 1, 0, GridCellType.NumericTextBox, True)
            m_objDtForDownGrid.Rows.Add(objRow)

            For intColumnIndex As Integer = 1 To m_intSelectedDays.Count
                If m_enumCycleMode = FeedCycleModes.WEEK_CYCLE Then
                    ' Week mode shows localized weekday names PP_Time_Date_Day0 to
                    ' PP_Time_Date_Day6; day cycles show the numbers 1 to n.
                    m_objDtForDownGrid.Rows(0)(intColumnIndex) = Language("PP_Time_Date_Day" & (intColumnIndex - 1))
                Else
                    m_objDtForDownGrid.Rows(0)(intColumnIndex) = intColumnIndex
                End If
                SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, intColumnIndex, GridCellType.NumericTextBox, True)

                ' m_intSelectedDays holds m_enumCycleDays entries, so each day column gets its 0/1
                ' value; only these check boxes are editable.
                m_objDtForDownGrid.Rows(1)(intColumnIndex) = m_intSelectedDays(intColumnIndex - 1)
                SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 1, intColumnIndex, GridCellType.CheckBox, False)

            Next

            m_objDtForDownGrid.TableName = Language("DaysCycleHeader")

            ' Refills m_objMoreGridData before it is attached below.
            PrepareWaterOnNoFeedDaysGridForDisplay()

            Try
                m_objDownGridProperties.Data = m_objDtForDownGrid
                m_objDownGridProperties.MoreGridData = m_objMoreGridData

                If UpdateGrid Then m_objUpdateLowerGridMethod.Invoke(m_objDownGridProperties)

            Catch ex As Exception
                Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", CByte(m_intControllerID), 0, ex.ToString, 0, False, "", False)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Appends one cell definition; the defaults give a read-only numeric text box.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of GridCellDefinition), CellRow As Integer, cellColumn As Integer, Optional CellType As GridCellType = GridCellType.NumericTextBox, Optional IsReadOnly As Boolean = True)
        Dim dg_cell As New GridCellDefinition

        dg_cell.CellColumn = cellColumn
        dg_cell.CellRow = CellRow
        dg_cell.CellType = CellType
        dg_cell.IsReadOnly = IsReadOnly

        Cells.Add(dg_cell)

    End Sub


    ''' <summary>
    ''' Copies edits from the upper grid back into the struct by row key, then the day bitmasks and,
    ''' in a cycle mode, the water times. Any parse or lookup failure in the keyed part sets
    ''' AbortTransmit and is logged, but the steps after the Try still run.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Try
            With dg_table
                m_structWaterAndFeed.TargetFrom = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetFrom", 0, 0, Nothing))
                m_structWaterAndFeed.TargetTo = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetTo", 0, 0, Nothing))
                m_structWaterAndFeed.TargetOffset = DiffToTransmit(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetOffset", 0, 0, Nothing))
                m_structWaterAndFeed.LineDown1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown1", 0, 0, Nothing))
                m_structWaterAndFeed.LineUp1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp1", 0, 0, Nothing))
                m_structWaterAndFeed.LineDown2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown2", 0, 0, Nothing))
                m_structWaterAndFeed.LineUp2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp2", 0, 0, Nothing))
                ' CUInt rejects negatives with OverflowException, and under VB's default overflow
                ' checking a result above 32767 overflows the Int16 field on assignment; either
                ' case lands in the Catch and aborts the transmit.
                m_structWaterAndFeed.WaterCycleOn = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOn", 0, 0, Nothing))
                m_structWaterAndFeed.WaterCycleOff = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOff", 0, 0, Nothing))
                m_structWaterAndFeed.FeederCycleOn = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOn", 0, 0, Nothing))
                m_structWaterAndFeed.FeederCycleOff = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOff", 0, 0, Nothing))
                If Not m_objProgramSetup.AdvanceFeed Then
                    m_structWaterAndFeed.AugerCycleOn = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOn", 0, 0, Nothing))
                    m_structWaterAndFeed.AugerCycleOff = CUInt(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOff", 0, 0, Nothing))
                End If

                ' Read from the display grid rather than dg_table, at column 1 of the row found by
                ' the FeedCycle key.
                m_structWaterAndFeed.FeedCycle = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "WaterAndFeedBreeder.FeedCycle", 0, Nothing), 1))
            End With
        Catch ex As Exception
            AbortTransmit = True
            Utilities.WriteErrorToFile("", "", CByte(m_intControllerID), m_intTableCommandID, ex.ToString, 0, False, "", False)
        End Try
        ' The bitmasks come from m_intSelectedFeedDays, which UpdateCycleDays keeps current, not
        ' from the upper grid.
        m_structWaterAndFeed.FeedDays = m_intSelectedFeedDays(1)
        m_structWaterAndFeed.FeedWeek = m_intSelectedFeedDays(0)

        If m_enumCycleMode <> FeedCycleModes.DAILY Then

            ' Columns 0 to 3 of row 1 of the water-times grid map to the two start/stop pairs,
            ' matching PrepareWaterOnNoFeedDaysGridForDisplay's layout. These lines sit outside
            ' the Try, so a failure here propagates to the caller.
            m_structWaterAndFeed.WaterFrom(0) = FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(0))
            m_structWaterAndFeed.WaterTo(0) = FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(1))
            m_structWaterAndFeed.WaterFrom(1) = FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(2))
            m_structWaterAndFeed.WaterTo(1) = FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(3))

        End If

    End Sub

    ''' <summary>
    ''' Folds the check boxes in row 1 of the days table into the bitmask for the current mode, one
    ''' bit per cycle day; bits beyond the cycle length keep their old value. Example: mask 5 (101)
    ''' on a three-day cycle with days 1 and 2 ticked and day 3 clear becomes 3 (011).
    ''' </summary>
    Private Sub UpdateCycleDays()
        Dim intDayBit As Integer

        Dim intDayList As Byte
        intDayList = m_intSelectedFeedDays(m_enumCycleMode)

        For intCount As Integer = 1 To m_enumCycleDays
            ' Row 1 holds the day check boxes: "1"/"0", or "True"/"False" as Mono's grid commits a
            ' tick. Any nonzero value, such as -1 from CInt(True), counts as selected, so it is
            ' reduced to 1 before shifting.
            intDayBit = CInt(CBool(m_objDtForDownGrid.Rows(1)(intCount)))
            If intDayBit <> 0 Then
                intDayBit = 1
            End If
            ' Subtraction binds tighter than the shift, so this clears bit intCount - 1 before the
            ' next line sets it from the check box.
            intDayList = intDayList And Not (1 << intCount - 1)
            intDayList = intDayList Or intDayBit << intCount - 1
        Next

        m_intSelectedFeedDays(m_enumCycleMode) = intDayList

        UpdateGrid3 = True

    End Sub

End Class
