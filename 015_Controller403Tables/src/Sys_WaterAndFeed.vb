' Edits the water-and-feed system parameters: a feed cycle and the days of that cycle on which
' feed is given, plus two water periods for days without feed. CopyData moves the struct to and
' from the communication buffer and derives the cycle mode, the day count and the per-day flag
' list. ConvertDataFromStructureToDataTable fills the one-row main grid and builds the lower
' grids. ValueValidation and ValidateDownGrid carry user edits back into that shared state.
' UpdateStruct writes everything back into the struct before transmission.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Partial Public Class Sys_WaterAndFeed
    Inherits cPlatinumTable
#Region "Declarations"
    '-- Water on no feed days
    Protected m_structWaterAndFeed As Object
    Protected m_strListCycleOptions As New List(Of String)
    ''' <summary>
    ''' Two feed-day bitmasks, indexed by FeedCycleModes: slot 0 (WEEK_CYCLE) holds FeedWeek and
    ''' slot 1 (DAY_CYCLE) holds FeedDays. Bit n set means feed on day n+1 of the cycle. Both are
    ''' kept, so switching mode does not lose the other mask.
    ''' </summary>
    Protected m_intSelectedFeedDays() As Byte = New Byte(1) {}
    ''' <summary>
    ''' DAILY hides the lower grids. WEEK_CYCLE and DAY_CYCLE select which mask in
    ''' m_intSelectedFeedDays is read and written.
    ''' </summary>
    Protected m_enumCycleMode As FeedCycleModes
    ''' <summary>
    ''' Holds the number of days in the cycle, always FeedCycle + 1. It is the loop bound for the
    ''' day bits and the day columns.
    ''' </summary>
    Protected m_enumCycleDays As CycleDays
    ''' <summary>
    ''' One 0/1 entry per cycle day, taken from the active mask. It is the source for the feed row
    ''' of the lower grid.
    ''' </summary>
    Protected m_intSelectedDays As New List(Of Integer)
    Protected m_objDownGridProperties As New GridProperties
    ''' <summary>
    ''' The extra lower grid for the water periods. PrepareWaterOnNoFeedDaysGridForDisplay or
    ''' ValidateDownGrid refill it.
    ''' </summary>
    Protected m_objMoreGridData As New List(Of GridProperties)
#End Region
#Region "properties"
    ''' <summary>
    ''' Index into m_strListCycleOptions: 0 is daily, 1 to 5 are the 2- to 6-day cycles, and 6 is
    ''' the week.
    ''' </summary>
    Public Property FeedCycle() As Byte
        Get
            Return m_structWaterAndFeed.FeedCycle
        End Get
        Set(ByVal value As Byte)
            m_structWaterAndFeed.FeedCycle = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the localized option text at that position; the position equals the FeedCycle value
    ''' it stands for.
    ''' </summary>
    Public ReadOnly Property FeedCycleOptions(ByVal index As Integer) As String
        Get
            Return m_strListCycleOptions(index)
        End Get
    End Property

    Public ReadOnly Property NofFeedCycleOptions() As Integer
        Get
            Return m_strListCycleOptions.Count
        End Get
    End Property


    ''' <summary>
    ''' In a cycle mode the getter refreshes the cached properties from the current day table and
    ''' water grid list on each read. In DAILY mode it returns the empty GridProperties set by
    ''' UpdateDownGrid.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            If m_enumCycleMode <> FeedCycleModes.DAILY Then
                m_objDownGridProperties.TotalColumns = m_objDtForDownGrid.Columns.Count
                m_objDownGridProperties.TotalRows = m_objDtForDownGrid.Rows.Count
                m_objDownGridProperties.Data = m_objDtForDownGrid
                m_objDownGridProperties.IsReadOnly = False
                m_objDownGridProperties.MoreGridData = m_objMoreGridData
            End If

            Return m_objDownGridProperties
        End Get
    End Property
#End Region


#Region "Inital"
    ''' <summary>
    ''' Sets the controller command ID and table name, enables the lower grid, and creates the
    ''' struct and the day-grid DataTable that the other methods assume exist.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 135
        _ShowColumnsHeader = False
        m_structWaterAndFeed = New Sys_WaterAndFeed_Struct
        m_strTableName = "Sys_Param_WaterAndFeed_Header"
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
    End Sub

    ''' <summary>
    ''' Routes lower-grid CellValidating events to ValidateDownGrid. No action is asked of the upper
    ''' level.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim EventDefinition As New TableGridEventsHandlerDefinition 'Cell Value Changed Event
        EventDefinition.GridEvent = DataGridViewEvents.CellValidating
        EventDefinition.EventHandler = AddressOf Me.ValidateDownGrid
        EventDefinition.PerformActionInUpperLevel = False
        EventDefinition.ActionToPerform = ActionToPerformInUpperLevel.DoNothing
        TableGridEventListObject.Add(EventDefinition)
    End Sub
    ''' <summary>
    ''' Records the edited cell, then pulls back whichever parts came with the event: day-grid data
    ''' is folded into the feed-day bitmask, and water-grid data replaces the list before
    ''' UpdateFeedTime runs.
    ''' </summary>
    Private Sub ValidateDownGrid(DownGridData As GridProperties)
        m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow

        ' The grid's DataTable replaces the local one before UpdateCycleDays reads row 1 from it.
        If Not DownGridData.Data Is Nothing Then
            m_objDtForDownGrid = DownGridData.Data
            UpdateCycleDays()
        End If

        ' Cleared and refilled rather than reassigned, because
        ' m_objDownGridProperties.MoreGridData refers to this same list object.
        If Not DownGridData.MoreGridData Is Nothing Then
            m_objMoreGridData.Clear()
            m_objMoreGridData.AddRange(DownGridData.MoreGridData)
            UpdateFeedTime()
        End If
    End Sub
    ''' <summary>
    ''' Every grid data error is swallowed and its operation cancelled. A ConstraintException
    ''' additionally marks the row and cell with error text and is written to the error log.
    ''' </summary>
    Private Sub HandleGridError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs)
        Dim dgv As DataGridView = CType(sender, DataGridView)
        Dim rowIndex As String
        Dim colIndex As String
        If TypeOf (e.Exception) Is ConstraintException Then
            dgv.Rows(e.RowIndex).ErrorText = "an error"
            dgv.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "an error"
            Utilities.WriteErrorToFile("Scale-GlobalSetting", "HandleGridError", m_intControllerID, Me.TableCmd, "TypeOf (e.Exception) Is ConstraintException {A}", 0, True, "MainScreenGridError", False)
            e.ThrowException = False
        End If
        If Not CObj(e.RowIndex) Is Nothing Then
            rowIndex = e.RowIndex.ToString
        End If
        If Not CObj(e.ColumnIndex) Is Nothing Then
            colIndex = e.ColumnIndex.ToString
        End If
        ' Set for all errors, not only constraint errors, so no data error reaches the grid's
        ' default handling.
        e.ThrowException = False
        e.Cancel = True
    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        ' The base setup runs first. The seven options below are then appended in FeedCycle order,
        ' so their positions must not change.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        '---
        'when is Cycle for every : i want to diplayed Options in string
        'now its very hard to format  and draw a nice Menu
        '---
        m_strListCycleOptions.AddRange({Language.Item("WeekDays_Daily"), Language.Item("Skip_A_Day_Options_2_Day"), Language.Item("Skip_A_Day_Options_3_Day"), Language.Item("Skip_A_Day_Options_4_Day"), Language.Item("Skip_A_Day_Options_5_Day"), Language.Item("Skip_A_Day_Options_6_Day"), Language.Item("Skip_A_Day_Options_Week")})

    End Sub
#End Region

#Region "Copy, Convert and Update Struct"
    ''' <summary>
    ''' Copy Table Data to Communication Buffer
    ''' </summary>
    ''' <param name="data_direction">FromTable / ToTable</param>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The buffer position starts at 1 and is advanced by each ElementConverter call. The field
        ' order here is the wire layout and must match on both sides.
        Dim conv_buf_pos As Integer = 1
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, data_direction, conv_buf_pos, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, data_direction, conv_buf_pos, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, data_direction, conv_buf_pos, IsBigEndian)
        Dim i As Byte
        Dim intArrayIndex As Byte
        ' A byte-wide slot between FeedWeek and the water times. The local starts at 0, so 0 is
        ' what gets written; a value read in is not kept.
        Utilities.ElementConverter(conv_buf, intArrayIndex, data_direction, conv_buf_pos, IsBigEndian)
        For i = 0 To m_structWaterAndFeed.WaterFrom.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom(i), data_direction, conv_buf_pos, IsBigEndian)
        Next
        For i = 0 To m_structWaterAndFeed.WaterTo.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo(i), data_direction, conv_buf_pos, IsBigEndian)
        Next
        ' Derives the day count, e.g. FeedCycle 2 gives 3 days and FeedCycle 6 gives 7 (Week).
        Me.m_enumCycleDays = m_structWaterAndFeed.FeedCycle + 1
        Me.m_intSelectedFeedDays(0) = m_structWaterAndFeed.FeedWeek
        Me.m_intSelectedFeedDays(1) = m_structWaterAndFeed.FeedDays
        ' Must run after the two masks above are loaded, because it unpacks the active one into
        ' m_intSelectedDays.
        SetSelectedCycleMode()
    End Sub
    ''' <summary>
    ''' Chooses the mode from FeedCycle, then appends one flag per cycle day from the matching mask.
    ''' Example: FeedCycle 2 and FeedDays 5 (binary 101) append 1, 0, 1.
    ''' </summary>
    Protected Sub SetSelectedCycleMode()
        Dim intSelectedDay As Integer
        ' 0 means daily, 6 the week, and 1 to 5 the 2- to 6-day cycles.
        Select Case m_structWaterAndFeed.FeedCycle
            Case 0
                m_enumCycleMode = FeedCycleModes.DAILY
            Case 6
                m_enumCycleMode = FeedCycleModes.WEEK_CYCLE
            Case Else
                m_enumCycleMode = FeedCycleModes.DAY_CYCLE
        End Select
        ' DAILY has no mask slot, since the array holds only indexes 0 and 1, so the day flags are
        ' not built.
        If m_enumCycleMode = FeedCycleModes.DAILY Then
            Exit Sub
        End If
        For Inx As Integer = 1 To m_enumCycleDays
            ' Shifts the active mask right by the day index and keeps the lowest bit.
            intSelectedDay = (m_intSelectedFeedDays(m_enumCycleMode) >> (Inx - 1)) And 1
            m_intSelectedDays.Add(intSelectedDay)
        Next
    End Sub


    ''' <summary>
    ''' Prepare grid for display when feed update via terminal
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Turns the cycle value cell (0,1) of the main grid into a drop-down filled with the cycle
        ' options.
        With dg_display
            Dim DropDownColumn As New System.Windows.Forms.DataGridViewComboBoxCell
            .CellPresentation(0, 1) = DropDownColumn
            ' Each option is passed to ComboCellList for that cell in list order, so an entry's
            ' position matches its FeedCycle value.
            For Inx As Integer = 0 To m_strListCycleOptions.Count - 1
                .ComboCellList(0, 1) = m_strListCycleOptions(Inx)
            Next
        End With
        Return (True)
    End Function

#Region "Down Grid"
    ''' <summary>
    ''' Prepare Water On No feed Days grid for display.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrepareWaterOnNoFeedDaysGridForDisplay()
        ' Builds a 2×4 grid: row 0 holds read-only Start/Stop labels for two periods, and row 1
        ' holds their editable times.
        Dim GridProperties As New GridProperties
        Dim TmpDt As New DataTable
        Dim tmp_row As DataRow

        GridProperties.GridCellsDefinition = New List(Of GridCellDefinition)
        ' Adds a column per time and defines the read-only label cell and the editable time cell
        ' in that column.
        For Inx As Integer = 0 To 3 'COL_NUM
            TmpDt.Columns.Add("")
            SetDownGridCellsDefinition(GridProperties.GridCellsDefinition, 0, Inx, , True)
            SetDownGridCellsDefinition(GridProperties.GridCellsDefinition, 1, Inx, , False)
        Next
        'Period 1
        tmp_row = TmpDt.NewRow
        tmp_row(0) = Language.Item("PP_Start")
        tmp_row(1) = Language.Item("PP_Stop_Cont0")
        tmp_row(2) = Language.Item("PP_Start")
        tmp_row(3) = Language.Item("PP_Stop_Cont0")
        TmpDt.Rows.Add(tmp_row)
        tmp_row = TmpDt.NewRow
        ' Column order is From(0), To(0), From(1), To(1). UpdateStruct reads row 1 back in this
        ' same order.
        tmp_row(0) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterFrom(0)))
        tmp_row(1) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterTo(0)))
        tmp_row(2) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterFrom(1)))
        tmp_row(3) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterTo(1)))
        TmpDt.Rows.Add(tmp_row)

        TmpDt.TableName = Language.Item("WaterOnNoFeedDaysHeader")
        GridProperties.Data = TmpDt
        ' The new table is handed to the base-class UpdateHelpArray before it is published.
        MyBase.UpdateHelpArray(TmpDt)
        GridProperties.IsReadOnly = False
        ' This replaces the list's contents. UpdateStruct only reads entry 0.
        m_objMoreGridData.Clear()
        m_objMoreGridData.Add(GridProperties)
    End Sub

    ''' <summary>
    ''' The main grid has one row: a label column and the cycle selector column.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 1
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
        ' FeedCycle is used directly as the list index, so it must lie between 0 and 6.
        dg_table(0, 1) = m_strListCycleOptions(m_structWaterAndFeed.FeedCycle)
        ' Builds the lower grids without pushing them; the caller shows them later through
        ' DownGridProperties.
        UpdateDownGrid(False)
    End Sub
    ''' <summary>
    ''' Rebuilds the day grid from m_intSelectedDays and the water grid from the struct, then passes
    ''' them to m_objUpdateLowerGridMethod when UpdateGrid is True. In DAILY mode the empty
    ''' properties are passed whatever UpdateGrid is.
    ''' </summary>
    Protected Sub UpdateDownGrid(Optional UpdateGrid As Boolean = True)
        ' Reset drops both columns and rows, so columns are recreated each time the day count
        ' changes.
        m_objDtForDownGrid.Reset()
        If m_enumCycleMode = FeedCycleModes.DAILY Then
            m_objDownGridProperties = New GridProperties
            m_objUpdateLowerGridMethod(m_objDownGridProperties)
        Else
            m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)
            ' Creates m_enumCycleDays + 1 columns: a label column plus one per day, e.g. 4 columns
            ' for a 3-day cycle.
            For Inx As Integer = 0 To m_enumCycleDays
                m_objDtForDownGrid.Columns.Add("")
            Next
            Dim row_num As DataRow = m_objDtForDownGrid.NewRow
            'day number
            row_num(0) = Language.Item("PP_Day")
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, 0, , True)
            m_objDtForDownGrid.Rows.Add(row_num)
            row_num = m_objDtForDownGrid.NewRow
            row_num(0) = Language.Item("PP_Feed")
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 1, 0, , True)
            m_objDtForDownGrid.Rows.Add(row_num)
            ' Column Inx shows day Inx: row 0 is its header and row 1 its editable 0/1 feed flag,
            ' taken from m_intSelectedDays(Inx - 1).
            For Inx As Integer = 1 To m_intSelectedDays.Count

                'Build Day Header
                If m_enumCycleMode = FeedCycleModes.WEEK_CYCLE Then
                    ' In week mode the header is a localized weekday name keyed 0 to 6; otherwise
                    ' it is the day number.
                    m_objDtForDownGrid.Rows(0)(Inx) = Language("PP_Time_Date_Day" & Inx - 1)
                Else
                    m_objDtForDownGrid.Rows(0)(Inx) = Inx
                End If
                SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, Inx, , True)
                m_objDtForDownGrid.Rows(1)(Inx) = m_intSelectedDays(Inx - 1)
                SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 1, Inx, GridCellType.DataGridCombo, False)

            Next
            m_objDtForDownGrid.TableName = Language("DaysCycleHeader")
            'add extra grid
            Me.PrepareWaterOnNoFeedDaysGridForDisplay()

            Try
                ' Publishes the rebuilt tables. Errors are logged rather than raised.
                m_objDownGridProperties.Data = m_objDtForDownGrid
                m_objDownGridProperties.MoreGridData = m_objMoreGridData
                If UpdateGrid Then
                    m_objUpdateLowerGridMethod(m_objDownGridProperties)
                End If

            Catch ex As Exception
                Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, 0, ex.ToString, 0, False, "", False)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Appends one cell definition. By default the cell is a normal read-only cell.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of GridCellDefinition), ByVal CellRow As Integer, ByVal cellColumn As Integer, Optional ByVal CellType As GridCellType = GridCellType.NormalCell, Optional ByVal IsReadOnly As Boolean = True)
        Dim cell As New GridCellDefinition
        cell.CellColumn = cellColumn
        cell.CellRow = CellRow
        cell.CellType = CellType
        cell.IsReadOnly = IsReadOnly
        Cells.Add(cell)

    End Sub
#End Region


    ''' <summary>
    ''' Update Table Structure Based on Values Entered to Datagrid
    ''' </summary>
    ''' <param name="dg_table">Represents Data Values in Datagrid</param>
    ''' <param name="dg_display">Represents Format of Datagrid</param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The cycle is read from display cell (0,1). Both masks are written back, so the inactive
        ' one is kept as well.
        m_structWaterAndFeed.FeedCycle = CByte(dg_display.Item(0, 1))
        m_structWaterAndFeed.FeedDays = m_intSelectedFeedDays(1)
        m_structWaterAndFeed.FeedWeek = m_intSelectedFeedDays(0)

        ' In DAILY mode the water grid is not built, so the stored water periods are left
        ' unchanged.
        If m_enumCycleMode <> FeedCycleModes.DAILY Then
            ' Entry 0 of MoreGridData is the water grid; row 1 columns 0 to 3 hold From(0), To(0),
            ' From(1), To(1).
            m_structWaterAndFeed.WaterFrom(0) = Utilities.FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(0))
            m_structWaterAndFeed.WaterTo(0) = Utilities.FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(1))
            m_structWaterAndFeed.WaterFrom(1) = Utilities.FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(2))
            m_structWaterAndFeed.WaterTo(1) = Utilities.FromTimeToNum(m_objDownGridProperties.MoreGridData(0).Data.Rows(1).Item(3))
        End If


    End Sub
#End Region

#Region "ValidateGrid"
    ''' <summary>
    ''' Validate Cell Data Entered to Datagrid After Modifications
    ''' </summary>
    ''' <param name="row_num">Represents Cell Row Index in Datagrid</param>
    ''' <param name="col_num">Represents Cell Column Index in Datagrid</param>
    ''' <param name="dg_table">Represents Data Values in Datagrid</param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        ' Only row 0, the cycle selector, is handled here.
        If row_num = 0 Then 'CycleChanged
            Dim tmpVal As Object
            tmpVal = dg_table(row_num, col_num)
            Utilities.SearchedValue = tmpVal
            ' The entered text is located in the options list; FindIndex returns -1 when there is
            ' no match.
            tmpVal = Me.m_strListCycleOptions.FindIndex(AddressOf Utilities.FindItemInArray)
            ' Both 0 (daily) and -1 (no match) fall to DAILY. Index 6 is the week; 1 to 5 are day
            ' cycles.
            If tmpVal > 0 Then
                Me.m_enumCycleMode = FeedCycleModes.DAY_CYCLE
                If tmpVal = 6 Then
                    Me.m_enumCycleMode = FeedCycleModes.WEEK_CYCLE
                End If
                ' The flags are rebuilt only when the day count changes. Example: choosing index 2
                ' gives 3 days, read from bits 0 to 2 of the active mask.
                If Not CInt(tmpVal + 1) = m_enumCycleDays Then
                    Me.m_enumCycleDays = tmpVal + 1
                    m_structWaterAndFeed.FeedCycle = tmpVal
                    'build days
                    Me.m_intSelectedDays.Clear()
                    For Inx As Integer = 1 To m_enumCycleDays
                        Dim intSelectedDay As Integer = (m_intSelectedFeedDays(m_enumCycleMode) >> (Inx - 1)) And 1
                        m_intSelectedDays.Add(intSelectedDay)
                    Next
                End If
            Else
                Me.m_enumCycleMode = FeedCycleModes.DAILY
            End If
            ' Rebuilds and pushes the lower grids to match the new mode.
            Me.UpdateDownGrid()
        End If
    End Sub
    ''' <summary>
    ''' Hands the current day count to the caller, e.g. 7 for a week cycle.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        param = CInt(m_enumCycleDays)
    End Sub

    ''' <summary>
    ''' Folds row 1 of the day grid back into the active mask, one bit per day. Bits beyond the
    ''' cycle length are left as they were. Example: mask 101 with flags 0, 1, 1 for three days
    ''' becomes 110 (6).
    ''' </summary>
    Private Sub UpdateCycleDays()
        Dim day_bit As Integer
        Dim MaskData As Byte = m_intSelectedFeedDays(m_enumCycleMode)
        For Inx As Integer = 1 To m_enumCycleDays
            day_bit = CInt(m_objDtForDownGrid.Rows(1)(Inx))
            ' Any nonzero cell value counts as a feed day.
            If day_bit <> 0 Then day_bit = 1
            ' The day's bit is cleared and then set from the flag, so both turning a day on and
            ' turning it off take effect.
            MaskData = MaskData And Not (1 << (Inx - 1))
            MaskData = MaskData Or (day_bit << (Inx - 1))
        Next
        m_intSelectedFeedDays(m_enumCycleMode) = MaskData

    End Sub
#End Region


#Region "inner classes"
    ''' <summary>
    ''' Holds the values exchanged with the controller; CopyData converts them in its own field
    ''' order.
    ''' </summary>
    Protected Class Sys_WaterAndFeed_Struct
        Public FeedCycle As Byte
        Public FeedDays As Byte
        Public FeedWeek As Byte
        Public WaterFrom(1) As Single
        Public WaterTo(1) As Single
    End Class
#End Region
#Region "Enums"
    ''' <summary>
    ''' The values 0 and 1 of WEEK_CYCLE and DAY_CYCLE double as indexes into m_intSelectedFeedDays,
    ''' so their order must stay fixed.
    ''' </summary>
    Protected Enum FeedCycleModes
        WEEK_CYCLE
        DAY_CYCLE
        DAILY
    End Enum
    ''' <summary>
    ''' From _2_Days upward each value equals its number of days, with Week being 7, which lets it
    ''' serve as a loop bound.
    ''' </summary>
    Protected Enum CycleDays
        Daily
        _2_Days = 2
        _3_Days
        _4_Days
        _5_Days
        _6_Days
        Week
    End Enum

#End Region
End Class
