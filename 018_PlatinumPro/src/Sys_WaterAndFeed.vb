' Maps the controller's water-and-feed settings between a binary buffer and two editable grids: a
' main grid for the feed cycle and quantity, and a lower grid of per-day feed flags plus a second
' grid of two water time windows. CopyDataForReceive unpacks the buffer into the struct and the
' per-mode day bitmasks, then SetSelectedCycleMode works out the mode and the list of day flags.
' ConvertDataFromStructureToDataTable and UpdateDownGrid turn these into grid tables. Edits come
' back through ValueValidation (cycle choice), ValidateDownGrid/UpdateCycleDays (day flags) and
' UpdateStruct, which fills the struct that CopyDataForTransmit writes out.
Imports System.Windows.Forms
Imports DalnoMex

Partial Public Class Sys_WaterAndFeed
    Inherits cPlatinumProTable
#Region "Declarations"
    ''' <summary>
    ''' The values double as indexes into m_intSelectedFeedDays: WEEK_CYCLE (0) selects the week
    ''' mask and DAY_CYCLE (1) the day mask. DAILY has no mask and shows no day grid.
    ''' </summary>
    Protected Enum FeedCycleModes
        WEEK_CYCLE = 0
        DAY_CYCLE = 1

        DAILY = 2
    End Enum

    ''' <summary>
    ''' m_enumCycleDays is set to FeedCycle + 1, so it holds 1..7 for FeedCycle 0..6. A value of 1
    ''' has no named member, and Daily (0) is only used as the threshold in the "in cycle"
    ''' comparison.
    ''' </summary>
    Protected Enum CycleDays
        Daily = 0
        _2_Days = 2
        _3_Days = 3
        _4_Days = 4
        _5_Days = 5
        _6_Days = 6
        Week = 7
    End Enum

    ''' <summary>
    ''' The field order here matches the order in which CopyDataForReceive and CopyDataForTransmit
    ''' walk the buffer: four bytes, then WaterFrom(0..1), then WaterTo(0..1).
    ''' </summary>
    Protected Class Sys_WaterAndFeed_Struct
        Public FeedCycle As Byte
        Public FeedDays As Byte
        Public FeedWeek As Byte
        Public Quantity As Byte

        ''' <summary>
        ''' Each array holds two entries, one per water window, so window 0 is
        ''' WaterFrom(0)–WaterTo(0) and window 1 is WaterFrom(1)–WaterTo(1).
        ''' </summary>
        Public WaterFrom() As Single = New Single(1) {} 'min
        Public WaterTo() As Single = New Single(1) {} 'min
    End Class

    ''' <summary>
    ''' Typed as Object, so every field access on it below is late-bound. The constructor assigns a
    ''' Sys_WaterAndFeed_Struct to it.
    ''' </summary>
    Protected m_structWaterAndFeed As Object

    ''' <summary>
    ''' The list index equals the FeedCycle value: 0 is daily, 1..5 are the 2- to 6-day cycles and 6
    ''' is the week cycle. InitializeTable fills it.
    ''' </summary>
    Protected m_strListCycleOptions As New List(Of String)

    ''' <summary>
    ''' Two feed-day bitmasks indexed by FeedCycleModes. Element 0 holds FeedWeek and element 1
    ''' holds FeedDays, and bit n is the flag for day n+1 of the cycle.
    ''' </summary>
    Protected m_intSelectedFeedDays(1) As Byte

    Protected m_enumCycleMode As FeedCycleModes
    Protected m_enumCycleDays As CycleDays

    ''' <summary>
    ''' One 0/1 entry per cycle day, unpacked from the active mode's bitmask. UpdateDownGrid writes
    ''' one column per entry, so the count must not exceed m_enumCycleDays.
    ''' </summary>
    Protected m_intSelectedDays As New List(Of Integer)
    Protected m_objDownGridProperties As New GridProperties
    ''' <summary>
    ''' Extra grids shown with the day grid. After PrepareWaterOnNoFeedDaysGridForDisplay it holds
    ''' exactly one entry, the water-window grid.
    ''' </summary>
    Protected m_objMoreGridData As New List(Of GridProperties)
#End Region

#Region "Properties"
    Public Property FeedCycle As Byte
        Get
            Return m_structWaterAndFeed.FeedCycle
        End Get
        Set(value As Byte)
            m_structWaterAndFeed.FeedCycle = value
        End Set
    End Property
    Public Property Quantity As Byte
        Get
            Return m_structWaterAndFeed.Quantity
        End Get
        Set(value As Byte)
            m_structWaterAndFeed.Quantity = value
        End Set
    End Property
    ''' <summary>
    ''' Default indexer over the localized cycle option texts, so table(i) returns the text for
    ''' FeedCycle value i.
    ''' </summary>
    Default ReadOnly Property FeedCycleOptions(ByVal index As Integer) As String
        Get
            Return m_strListCycleOptions(index)
        End Get
    End Property
    ReadOnly Property NofFeedCycleOptions As Integer
        Get
            Return m_strListCycleOptions.Count
        End Get
    End Property

    ''' <summary>
    ''' Outside daily mode, each read refreshes the properties from the current day table and extra
    ''' grids. In daily mode it returns the empty GridProperties that UpdateDownGrid last created.
    ''' </summary>
    Public Overrides ReadOnly Property DownGridProperties As GridProperties
        Get
            If Not m_enumCycleMode = FeedCycleModes.DAILY Then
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
    ''' <summary>
    ''' Sets the command ID and table name used by the base class, and enables the lower grid with
    ''' an empty table that UpdateDownGrid rebuilds later.
    ''' </summary>
    Sub New()
        m_intTableCommandID = &H87
        _ShowColumnsHeader = False
        m_structWaterAndFeed = New Sys_WaterAndFeed_Struct
        m_strTableName = "Sys_Param_WaterAndFeed_Header"

        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable

        enable_send_to = True
    End Sub
    ''' <summary>
    ''' Subscribes ValidateDownGrid to the grid's DataError event. The handler works entirely in
    ''' this class and asks for no action at the upper level.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim EventToAdd As New TableGridEventsHandlerDefinition
        EventToAdd.GridEvent = DataGridViewEvents.DataError
        EventToAdd.EventHandler = AddressOf ValidateDownGrid
        EventToAdd.PerformActionInUpperLevel = False
        EventToAdd.ActionToPerform = ActionToPerformInUpperLevel.None
        TableGridEventListObject.Add(EventToAdd)

    End Sub

    ''' <summary>
    ''' Receives the edited lower grid. It records which cell was edited, rebuilds the active
    ''' bitmask from the day table through UpdateCycleDays, and replaces the extra-grid list before
    ''' calling UpdateFeedTime.
    ''' </summary>
    Private Sub ValidateDownGrid(DownGridData As GridProperties)
        m_objDownGridProperties.EditedCellColumn = DownGridData.EditedCellColumn
        m_objDownGridProperties.EditedCellRow = DownGridData.EditedCellRow

        If Not DownGridData.Data Is Nothing Then
            m_objDtForDownGrid = DownGridData.Data
            UpdateCycleDays()
        End If

        If Not DownGridData.MoreGridData Is Nothing Then
            m_objMoreGridData.Clear()
            m_objMoreGridData.AddRange(DownGridData.MoreGridData)
            UpdateFeedTime()
        End If


    End Sub

    ''' <summary>
    ''' A ConstraintException gets error text on its row and cell and is logged. For any error,
    ''' ThrowException = False and Cancel = True keep the grid from raising it and keep the bad edit
    ''' from being committed.
    ''' </summary>
    Private Sub HandleGridError(sender As Object, e As DataGridViewDataErrorEventArgs)
        Dim DgView = CType(sender, DataGridView)
        If TypeOf (e.Exception) Is ConstraintException Then
            DgView.Rows(e.RowIndex).ErrorText = "an error"
            DgView.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = _
            "an error"

            Utilities.WriteErrorToFile("Scale-GlobalSetting", "HandleGridError", m_intControllerID, TableCmd, "TypeOf (e.Exception) Is ConstraintException {A}", 0, True, "MainScreenGridError", False)
            e.ThrowException = False
        End If

        Dim rowErr As String
        rowErr = e.RowIndex.ToString()
        Dim ddd As String
        ddd = e.ColumnIndex.ToString()
        e.ThrowException = False
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' The options are appended in FeedCycle order, because ConvertDataFromStructureToDataTable and
    ''' ValueValidation map between list index and FeedCycle.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_strListCycleOptions.AddRange(New String() {Language("WeekDays_Daily"), _
                                                     Language("Skip_A_Day_Options_2_Day"), Language("Skip_A_Day_Options_3_Day"), _
                                                     Language("Skip_A_Day_Options_4_Day"), Language("Skip_A_Day_Options_5_Day"), _
                                                     Language("Skip_A_Day_Options_6_Day"), Language("Skip_A_Day_Options_Week")})
    End Sub
    ''' <summary>
    ''' intIndex starts at 1 and ElementConverter advances it by each element's size. The read order
    ''' must match CopyDataForTransmit exactly, or later fields shift.
    ''' </summary>
    Protected Overrides Sub CopyDataForReceive()

        Dim intIndex As Integer = 1

        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, DataDirection.FromControllerToPC, intIndex, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, DataDirection.FromControllerToPC, intIndex, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, DataDirection.FromControllerToPC, intIndex, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.Quantity, DataDirection.FromControllerToPC, intIndex, IsBigEndian)

        For Fcnt = 0 To m_structWaterAndFeed.WaterFrom.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom( _
            Fcnt), DataDirection.FromControllerToPC, intIndex, IsBigEndian)
        Next

        For Fcnt = 0 To m_structWaterAndFeed.WaterTo.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo( _
            Fcnt), DataDirection.FromControllerToPC, intIndex, IsBigEndian)
        Next

        ' Example: FeedCycle 2 (the 3-day option) gives m_enumCycleDays 3.
        m_enumCycleDays = m_structWaterAndFeed.FeedCycle + 1

        m_boolFeedCycleInCycle = False
        ' Any non-daily cycle (FeedCycle 1..6) counts as feeding in a cycle.
        If m_structWaterAndFeed.FeedCycle > CycleDays.Daily Then
            m_boolFeedCycleInCycle = True
        End If

        ' The masks are stored by mode index so SetSelectedCycleMode can pick the one matching the
        ' cycle.
        m_intSelectedFeedDays(0) = m_structWaterAndFeed.FeedWeek
        m_intSelectedFeedDays(1) = m_structWaterAndFeed.FeedDays

        ' Must run after m_enumCycleDays and the masks are set, because it unpacks m_enumCycleDays
        ' bits from the active mask.
        SetSelectedCycleMode()

    End Sub
    ''' <summary>
    ''' Writes the struct in the same order and from the same start index as CopyDataForReceive. It
    ''' also passes the quantity and the in-cycle flag to m_objProgramSetup for other tables to use.
    ''' </summary>
    Protected Overrides Sub CopyDataForTransmit()

        Dim intIndex As Integer = 1

        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedCycle, DataDirection.FromPcToController, intIndex, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedDays, DataDirection.FromPcToController, intIndex, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.FeedWeek, DataDirection.FromPcToController, intIndex, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.Quantity, DataDirection.FromPcToController, intIndex, IsBigEndian)
        For Fcnt = 0 To m_structWaterAndFeed.WaterFrom.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterFrom( _
            Fcnt), DataDirection.FromPcToController, intIndex, IsBigEndian)
        Next
        For Fcnt = 0 To m_structWaterAndFeed.WaterTo.Length - 1
            Utilities.ElementConverter(conv_buf, m_structWaterAndFeed.WaterTo( _
            Fcnt), DataDirection.FromPcToController, intIndex, IsBigEndian)
        Next
        m_enumCycleDays = m_structWaterAndFeed.FeedCycle + 1

        m_objProgramSetup.FeedByQuantity = m_structWaterAndFeed.Quantity

        m_boolFeedCycleInCycle = False
        If m_structWaterAndFeed.FeedCycle > CycleDays.Daily Then
            m_boolFeedCycleInCycle = True
        End If
        m_objProgramSetup.FeedCycleInCycle = m_boolFeedCycleInCycle

    End Sub
    ''' <summary>
    ''' FeedCycle 0 gives DAILY, 6 gives WEEK_CYCLE, and 1..5 give DAY_CYCLE.
    ''' </summary>
    Protected Sub SetSelectedCycleMode()
        Dim intCycle_Day_mode As Integer
        Select Case m_structWaterAndFeed.FeedCycle
            Case 0
                m_enumCycleMode = FeedCycleModes.DAILY
            Case 6
                m_enumCycleMode = FeedCycleModes.WEEK_CYCLE
            Case Else
                m_enumCycleMode = FeedCycleModes.DAY_CYCLE
        End Select

        If Not m_enumCycleMode = FeedCycleModes.DAILY Then
            m_intSelectedDays.Clear()
            For Fcnt As Integer = 1 To m_enumCycleDays
                ' Example: DAY_CYCLE with m_enumCycleDays 3 and FeedDays &H5 (binary 101) yields
                ' the list [1, 0, 1].
                intCycle_Day_mode = (m_intSelectedFeedDays(m_enumCycleMode) >> (Fcnt - 1)) And &H1
                m_intSelectedDays.Add(intCycle_Day_mode)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Column 0 holds labels and is locked. Cell (0,1) becomes a combo of the seven cycle options.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell
        For Fcnt As Integer = 0 To m_strListCycleOptions.Count - 1
            dg_display.ComboCellList(0, 1) = m_strListCycleOptions(Fcnt)
        Next

        ' Single controller types have no quantity row (see SetRowsAndColsNum), so only the other
        ' types get a quantity combo in cell (1,1).
        Select Case m_enumPlatinumType
            Case ControllerType.Mercury_D610_STD_Single, ControllerType.Mercury_D610_PLUS_Single, ControllerType.Platinum_Pro_Single
            Case Else
                dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell

                ' Memory versions up to 24 offer two quantity choices and later ones offer three.
                ' The item order matches the Quantity value used as the key suffix in
                ' ConvertDataFromStructureToDataTable.
                Select Case m_intMemoryVersion
                    Case 0 To 24
                        dg_display.ComboCellList(1, 1) = Language("PP_Yes_No0")
                        dg_display.ComboCellList(1, 1) = Language("PP_Yes_No1")

                    Case Else
                        dg_display.ComboCellList(1, 1) = Language("LangKey_SetWaterFeed0")
                        dg_display.ComboCellList(1, 1) = Language("LangKey_SetWaterFeed1")
                        dg_display.ComboCellList(1, 1) = Language("LangKey_SetWaterFeed2")
                End Select
        End Select

        Return True

    End Function
    ''' <summary>
    ''' Builds a 2×4 grid. Row 0 holds fixed Start/Stop captions and row 1 holds the two windows'
    ''' times, in the same column order that UpdateStruct reads back.
    ''' </summary>
    Private Sub PrepareWaterOnNoFeedDaysGridForDisplay()

        Dim dgp As New GridProperties
        Dim dt As New DataTable

        dgp.GridCellsDefinition = New List(Of GridCellDefinition)

        ' Each column gets a read-only caption cell in row 0 and an editable cell in row 1.
        For i = 0 To 3
            dt.Columns.Add("")
            SetDownGridCellsDefinition(dgp.GridCellsDefinition, 0, i, IsReadOnly:=True)
            SetDownGridCellsDefinition(dgp.GridCellsDefinition, 1, i, IsReadOnly:=False)
        Next

        Dim newRow As DataRow
        newRow = dt.NewRow
        newRow(0) = Language("PP_Start")
        newRow(1) = Language("PP_Stop_Cont0")
        newRow(2) = Language("PP_Start")
        newRow(3) = Language("PP_Stop_Cont0")
        dt.Rows.Add(newRow)

        newRow = dt.NewRow
        ' The stored values are turned into a time by Utilities.FromNumToTime and formatted with
        ' the "00:00" pattern. UpdateStruct reverses this with FromTimeToNum.
        newRow(0) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterFrom(0)))
        newRow(1) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterTo(0)))
        newRow(2) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterFrom(1)))
        newRow(3) = String.Format("{0:00:00}", Utilities.FromNumToTime(m_structWaterAndFeed.WaterTo(1)))
        dt.Rows.Add(newRow)

        dt.TableName = Language("WaterOnNoFeedDaysHeader")

        dgp.Data = dt

        UpdateHelpArray(dt)

        dgp.IsReadOnly = False
        ' The list is cleared first, so only this one grid stays in it. UpdateStruct relies on it
        ' being at index 0.
        m_objMoreGridData.Clear()
        m_objMoreGridData.Add(dgp)
    End Sub
    ''' <summary>
    ''' Single controller types show only the cycle row; the others add the quantity row. There are
    ''' two columns, label and value.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Select Case m_enumPlatinumType
            Case ControllerType.Mercury_D610_STD_Single, ControllerType.Mercury_D610_PLUS_Single, ControllerType.Platinum_Pro_Single
                m_intTableTotalRows = 1
            Case Else
                m_intTableTotalRows = 2
        End Select
        m_intTableTotalColumns = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case m_enumPlatinumType
            Case ControllerType.Mercury_D610_STD_Single, ControllerType.Mercury_D610_PLUS_Single, ControllerType.Platinum_Pro_Single
                dg_table(0, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
                ' FeedCycle indexes the option list directly, so it must be 0..6 and
                ' InitializeTable must have run.
                dg_table(0, 1) = m_strListCycleOptions(m_structWaterAndFeed.FeedCycle)
            Case Else
                dg_table(0, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
                dg_table(1, 0) = Language("Sys_WaterAndFeed_Struct.Quantity")
                dg_table(0, 1) = m_strListCycleOptions(m_structWaterAndFeed.FeedCycle)

                ' The quantity text key is built from the stored value. For example, Quantity 2 on
                ' memory version 30 reads "LangKey_SetWaterFeed2".
                Select Case m_intMemoryVersion
                    Case 0 To 24
                        dg_table.AddData(Language("PP_Yes_No" & m_structWaterAndFeed.Quantity), 1, 1)
                    Case Else
                        dg_table.AddData(Language("LangKey_SetWaterFeed" & m_structWaterAndFeed.Quantity), 1, 1)
                End Select
        End Select

        ' Rebuilds the lower grid tables without pushing them to the display. That push happens
        ' later through DownGridProperties.
        UpdateDownGrid(False)
    End Sub
    ''' <summary>
    ''' Rebuilds the day table and the water-window grid from the current mode, cycle length and day
    ''' list. When UpdateGrid is True it hands them to m_objUpdateLowerGridMethod.
    ''' </summary>
    Protected Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)

        ' Reset drops both columns and rows, so the column count can change when the cycle length
        ' changes.
        m_objDtForDownGrid.Reset()

        ' In daily mode an empty GridProperties is passed on whatever UpdateGrid says, which
        ' clears the lower grid.
        If m_enumCycleMode = FeedCycleModes.DAILY Then
            m_objDownGridProperties = New GridProperties

            m_objUpdateLowerGridMethod(m_objDownGridProperties)
        Else
            m_objDownGridProperties.GridCellsDefinition = New List(Of GridCellDefinition)

            ' This makes m_enumCycleDays + 1 columns: the label column plus one per day. A 3-day
            ' cycle gives 4 columns.
            For Fcnt = 0 To m_enumCycleDays
                m_objDtForDownGrid.Columns.Add("")
            Next
            Dim newrow As DataRow = m_objDtForDownGrid.NewRow()

            newrow(0) = Language("PP_Day")
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, 0, IsReadOnly:=True)

            m_objDtForDownGrid.Rows.Add(newrow)

            newrow = m_objDtForDownGrid.NewRow()
            newrow(0) = Language("PP_Feed")
            SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 1, 0, IsReadOnly:=True)

            m_objDtForDownGrid.Rows.Add(newrow)


            ' Column Fcnt is day Fcnt. The week cycle shows localized weekday names (keys ending
            ' 0..6), and the other cycles show the day number.
            For Fcnt = 1 To m_intSelectedDays.Count
                If m_enumCycleMode = FeedCycleModes.WEEK_CYCLE Then
                    m_objDtForDownGrid.Rows(0)(Fcnt) = Language("PP_Time_Date_Day" & (Fcnt - 1))
                Else
                    m_objDtForDownGrid.Rows(0)(Fcnt) = Fcnt
                End If

                SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 0, Fcnt, IsReadOnly:=True)
                ' Row 1 gets the 0/1 feed flag as an editable combo cell. UpdateCycleDays reads
                ' these cells back into the bitmask.
                m_objDtForDownGrid.Rows(1)(Fcnt) = m_intSelectedDays(Fcnt - 1)

                SetDownGridCellsDefinition(m_objDownGridProperties.GridCellsDefinition, 1, Fcnt, GridCellType.ComboBox, IsReadOnly:=False)

            Next

            m_objDtForDownGrid.TableName = Language("DaysCycleHeader")

            ' Replaces the contents of m_objMoreGridData with the water-window grid. UpdateStruct reads the first
            ' entry of that list.
            PrepareWaterOnNoFeedDaysGridForDisplay()

            ' A failure while assigning or pushing the grid is written to the error file and not
            ' rethrown.
            Try
                m_objDownGridProperties.Data = m_objDtForDownGrid
                m_objDownGridProperties.MoreGridData = m_objMoreGridData
                If UpdateGrid Then
                    m_objUpdateLowerGridMethod(m_objDownGridProperties)
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("System Parameters - Water And Feed", "UpdateDownGrid", m_intControllerID, Nothing, ex.ToString(), 0, False, "", False)

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Appends one cell definition. With no optional arguments the cell is a read-only text box.
    ''' </summary>
    Private Sub SetDownGridCellsDefinition(ByRef Cells As List(Of GridCellDefinition), CellRow As Integer, cellColumn As Integer, Optional ByVal CellType As GridCellType = GridCellType.TextBox, Optional ByVal IsReadOnly As Boolean = True)
        Dim Cell As New GridCellDefinition
        Cell.CellColumn = cellColumn
        Cell.CellRow = CellRow
        Cell.CellType = CellType
        Cell.IsReadOnly = IsReadOnly
        Cells.Add(Cell)
    End Sub

    ''' <summary>
    ''' The cycle is read from cell (0,1), and the quantity from cell (1,1) on non-single types
    ''' only.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_structWaterAndFeed.FeedCycle = CByte(dg_display(0, 1))
        Select Case m_enumPlatinumType
            Case ControllerType.Mercury_D610_STD_Single, ControllerType.Mercury_D610_PLUS_Single, ControllerType.Platinum_Pro_Single
            Case Else
                m_structWaterAndFeed.Quantity = CByte(dg_display(1, 1))
        End Select
        ' Both masks are copied back, so the mask of the inactive mode keeps its last value.
        m_structWaterAndFeed.FeedDays = m_intSelectedFeedDays(FeedCycleModes.DAY_CYCLE)
        m_structWaterAndFeed.FeedWeek = m_intSelectedFeedDays(FeedCycleModes.WEEK_CYCLE)

        ' Water times are taken from row 1 of the first extra grid (columns From0, To0, From1,
        ' To1). In daily mode the struct keeps its previous water times.
        If Not m_enumCycleMode = FeedCycleModes.DAILY Then
            m_structWaterAndFeed.WaterFrom(0) = Utilities.FromTimeToNum(CType(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(0), String))
            m_structWaterAndFeed.WaterTo(0) = Utilities.FromTimeToNum(CType(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(1), String))
            m_structWaterAndFeed.WaterFrom(1) = Utilities.FromTimeToNum(CType(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(2), String))
            m_structWaterAndFeed.WaterTo(1) = Utilities.FromTimeToNum(CType(m_objDownGridProperties.MoreGridData(0).Data.Rows(1)(3), String))
        End If
    End Sub
    ''' <summary>
    ''' Only row 0, the cycle selection, is handled here. Other rows are left unchecked.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If row_num = 0 Then
            If Not row_num = 1 Then
                Dim millSec As Object = dg_table.Item(row_num, col_num)
                Utilities.SearchedValue = millSec
                ' The search value is passed to FindItemInArray through the shared
                ' Utilities.SearchedValue, so the two must be set in this order. FindIndex returns
                ' -1 when there is no match.
                Dim indexFound As Object = m_strListCycleOptions.FindIndex(AddressOf Utilities.FindItemInArray)

                ' Index 0 (daily) and -1 (not found) both switch to DAILY. Indexes 1..5 give
                ' DAY_CYCLE and 6 gives WEEK_CYCLE.
                If indexFound > 0 Then
                    m_enumCycleMode = FeedCycleModes.DAY_CYCLE
                    If indexFound = 6 Then
                        m_enumCycleMode = FeedCycleModes.WEEK_CYCLE
                    End If

                    ' The day list is rebuilt only when the cycle length changes. For example,
                    ' choosing index 2 sets FeedCycle 2, three cycle days and the low three bits
                    ' of the day mask.
                    If indexFound + 1 <> m_enumCycleDays Then
                        m_enumCycleDays = indexFound + 1
                        m_structWaterAndFeed.FeedCycle = indexFound
                        m_intSelectedDays.Clear()
                        Dim tmpModeValue As Integer

                        For Fcnt As Integer = 1 To m_enumCycleDays
                            tmpModeValue = (m_intSelectedFeedDays(m_enumCycleMode) >> (Fcnt - 1)) And &H1
                            m_intSelectedDays.Add(tmpModeValue)
                        Next

                    End If
                Else
                    m_enumCycleMode = FeedCycleModes.DAILY
                End If

                ' Redraws and pushes the lower grid for the new mode right away.
                UpdateDownGrid()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Packs row 1 of the day table back into the active mode's bitmask. Each cell is reduced to 0
    ''' or 1 and only bits 0..m_enumCycleDays-1 are replaced, so higher bits keep their values.
    ''' </summary>
    Private Sub UpdateCycleDays()
        Dim tmpModeValue As Integer
        Dim tmpDayModeValue As Byte = m_intSelectedFeedDays(m_enumCycleMode)

        For Fcnt As Integer = 1 To m_enumCycleDays
            tmpModeValue = CInt(m_objDtForDownGrid.Rows(1)(Fcnt))

            If Not tmpModeValue = 0 Then
                tmpModeValue = 1
            End If

            ' First clear the day's bit, then OR in the flag. Example: mask &H6 with flags [1,0,1]
            ' goes &H7, then &H5, then stays &H5.
            tmpDayModeValue = tmpDayModeValue And Not (1 << (Fcnt - 1))
            tmpDayModeValue = (tmpDayModeValue Or (tmpModeValue << (Fcnt - 1)))

        Next
        m_intSelectedFeedDays(m_enumCycleMode) = tmpDayModeValue
    End Sub
End Class
