' Edits the table of 30 ventilation levels, each with a temperature difference, on and off seconds
' and a mode for every exhaust and tunnel fan present in the relay layout. InitializeTable binds
' related objects and collects the fans. CopyData then moves each level between conv_buf and a
' LevelData_Struct in m_objListAllLevelsData, decoding two-bit fan modes and computing capacity
' and, for tunnel levels, a chill range. SetRowsAndColsNum shifts column indexes for the layout
' before PrepareGridForDisplay adds fan, capacity and chill columns. Clicking a fan cell reaches
' ChangeImages, which cycles and repacks that fan's mode.
Imports DalnoMex
Imports SolnoLio

Public Class LevelsOfVentilation
    Inherits cPlatinumTable

#Region "private_Members"

    Protected Const ARRAY_SIZE As Integer = 31

    ''' <summary>
    ''' Chill values handed to UpdateChillrange to get the lower and upper bound of a tunnel level's
    ''' chill range.
    ''' </summary>
    Protected Const MIN_CHILL As Integer = 28
    Protected Const MAX_CHILL As Integer = 49

    ''' <summary>
    ''' Number of levels; it fixes the row count and the number of records CopyData reads or writes.
    ''' </summary>
    Protected Const MAX_LEVEL As Integer = 30


    ''' <summary>
    ''' First fan column with the full layout (level, diff, on, off). SetRowsAndColsNum lowers it by
    ''' 1 when the off column is hidden and by 2 in by-weight mode, and the other column indexes
    ''' move with it.
    ''' </summary>
    Protected START_EXH_COL As Byte = 4

    ''' <summary>
    ''' Values 0 to 3 fit the two bits each fan takes in the packed level modes and are also the
    ''' indexes of the matching icons in FanModeImages.
    ''' </summary>
    Protected Enum FanWorkingMode As Integer
        None = 0
        Continues = 1
        Cycle = 2
        Rotate = 3
    End Enum

    ''' <summary>
    ''' Fixed data column indexes; ON and OFF are filled only outside by-weight mode, and OFF only
    ''' while the off column is displayed.
    ''' </summary>
    Protected DIFF_COLUMN As Byte = 1
    Protected ON_COLUMN As Byte = 2
    Protected OFF_COLUMN As Byte = 3

    ''' <summary>
    ''' Start values for a single fan column; SetRowsAndColsNum moves them past all fan columns.
    ''' Example: cycle time set, 3 exhausts, 2 tunnels turns 5 and 6 into 4 and 5, then 6 and 7,
    ''' then 8 and 9.
    ''' </summary>
    Protected AIR_CAPACITY_COLUMN As Byte = 5
    Protected WIND_CHILL_COLUMN As Byte = 6

    'Holds the structure data
    Protected m_objSysVentilationLevels As Object
    ''' <summary>
    ''' Queried by relay id for a fan's rated capacity, which CapacityToView turns into the shown
    ''' unit.
    ''' </summary>
    Private m_objFanAirCapacity As FanAirCapacity
    ''' <summary>
    ''' Supplies the floor area that CopyData stores in m_sngHouseDimention for the chill range
    ''' formula.
    ''' </summary>
    Protected m_objHouseDimensions As HouseDimensions


    ''' <summary>
    ''' Column indexes whose right divider PrepareGridForDisplay widens: after the last fixed
    ''' column, after the last exhaust, and just before the air capacity column.
    ''' </summary>
    Private seperator1 As Integer
    Private seperator2 As Integer
    Private seperator3 As Integer

#End Region

#Region "Class_Data_Members"

    ''' <summary>
    ''' Working copy of one level. Instances are stored boxed in m_objListAllLevelsData; the methods
    ''' that edit a level take it out, change it through an Object variable and put it back at the
    ''' same index.
    ''' </summary>
    Protected Structure LevelData_Struct

        Public LevelDiffTemperature As Single

        Public LevelOnSeconds As Short
        Public LevelOffSeconds As Short

        ''' <summary>
        ''' Packed fan modes, two bits per fan, with the fan's offset from EXH_FAN1 or TUN_FAN1
        ''' selecting the bit pair; an Integer holds 16 such pairs.
        ''' </summary>
        Public LevelExhaustTotalMode As Integer
        Public LevelTunnelTotalMode As Integer


        ''' <summary>
        ''' Filled by SetLevelDevicesData: fans in Rotate mode are summed here instead of in
        ''' LevelTotalCapacity, then reduced to one time-weighted share and added to the total.
        ''' </summary>
        Public LevelContainsDevicesInRotateMode As Boolean
        Public LevelTotalRotatesCapacity As Single
        Public LevelTotalCapacity As Single

        Public LevelTotalDeviceInRotateMode As Integer

        ''' <summary>
        ''' Set only for tunnel levels; other levels keep 0 and show as 0-0.
        ''' </summary>
        Public LevelChillRangeMin As Single
        Public LevelChillRangeMax As Single

        ''' <summary>
        ''' Parallel per-fan arrays: exhausts first in m_listEnumExhausts order, then tunnels, the
        ''' same order as the fan columns, so array index equals column minus START_EXH_COL.
        ''' </summary>
        Public DeviceID As Integer()
        Public DeviceFanModes As FanWorkingMode()
        Public DevicesAirCapacity As Single()

        Public IsTunnelLevel As Boolean

        ''' <summary>
        ''' VB array bounds are upper indexes, hence the minus one to get exactly numOfDevice
        ''' elements.
        ''' </summary>
        Public Sub New(ByVal numOfDevice As Integer)
            DeviceFanModes = New FanWorkingMode(numOfDevice - 1) {}
            DevicesAirCapacity = New Single(numOfDevice - 1) {}
            DeviceID = New Integer(numOfDevice - 1) {}
        End Sub


    End Structure

    ''' <summary>
    ''' Order matters: the icon at index n shows FanWorkingMode n, because PutImages uses the mode
    ''' value as image index.
    ''' </summary>
    Private FanModeIcons As Icon() = {New Icon(SkinFolder & "\CommonIcons\Vent1.ico"), New Icon(SkinFolder & "\CommonIcons\Vent2.ico"), _
                                        New Icon(SkinFolder & "\CommonIcons\Vent3.ico"), New Icon(SkinFolder & "\CommonIcons\Vent4.ico")}

    Protected FanModeImages As New ImageList
    ''' <summary>
    ''' One boxed LevelData_Struct per level, index 0 for level 1; filled by CopyData and read by
    ''' every grid method.
    ''' </summary>
    Protected m_objListAllLevelsData As New List(Of Object)

    ''' <summary>
    ''' Relay ids of the fans present in the layout, in enum order; their counts set the number of
    ''' fan columns and the array sizes.
    ''' </summary>
    Protected m_listEnumExhausts As New List(Of Object)
    Protected m_listEnumTunnels As New List(Of Object)

    ''' <summary>
    ''' Cleared by SetRowsAndColsNum when a cycle time is set; cycle capacities then use
    ''' m_intCycleTime in place of off seconds.
    ''' </summary>
    Private m_boolIsOffColumnDisplayed As Boolean = True
    ''' <summary>
    ''' When True the on and off columns are dropped from layout, display, grid data and struct
    ''' updates.
    ''' </summary>
    Protected m_boolByWeightLevelControl As Boolean = False

#End Region

#Region "Initiaization"
    ''' <summary>
    ''' Sets the table command id and record size used by the base table, loads the mode icons and
    ''' turns on the vent panel and the upper info label.
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 46


        Me._ShowColumnsHeader = True
        Me.enable_send_to = True

        Me.m_intRecordSize = 16

        For iX As Short = 0 To 3
            Me.FanModeImages.Images.Add(Me.FanModeIcons(iX))
        Next iX


        ' Start value for the first divider; SetRowsAndColsNum recomputes it when exhausts exist
        ' and lowers it by one when none exist.
        seperator1 = START_EXH_COL - 1


        m_boolShowVentPanel = True
        m_boolShowUpLabel = True

    End Sub

    ''' <summary>
    ''' Asks the upper level to refresh specific cells after a data cell change, with ChangeImages
    ''' as handler. The single-entry lists are placeholders that ChangeImages clears and refills
    ''' with the cells it changed.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim actionDefDataChanged As New TableGridEventsHandlerDefinition
        actionDefDataChanged.GridEvent = DataGridViewEvents.DataCellChanged
        actionDefDataChanged.EventHandler = AddressOf ChangeImages
        actionDefDataChanged.PerformActionInUpperLevel = True
        actionDefDataChanged.ActionToPerform = ActionToPerformInUpperLevel.UpdateSpecificGridCells
        actionDefDataChanged.ActionColumns = New List(Of Integer)(New Integer() {1})
        actionDefDataChanged.ActionRows = New List(Of Integer)(New Integer() {1})
        actionDefDataChanged.ActionData = New List(Of Object)(New Object() {1})

        ' Kept so ChangeImages can reach the definition it fills; ChangeImages reads entry 0 of
        ' this list.
        m_objTableGridEventListObject = TableGridEventListObject
        TableGridEventListObject.Add(actionDefDataChanged)

    End Sub

#End Region

    ''' <summary>
    ''' Must run before CopyData: it binds the related objects and builds the fan lists whose counts
    ''' size every LevelData_Struct.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        Dim i As Integer
        For i = 0 To Me._RelatedObjects.Count - 1
            ' Objects are recognised by runtime type name; an unmatched name is ignored and the
            ' matching member stays Nothing.
            Select Case Me._RelatedObjects(i).GetType.Name
                Case "Sys_VentilationLevels"
                    Me.m_objSysVentilationLevels = Me._RelatedObjects(i)
                Case "FanAirCapacity"
                    Me.m_objFanAirCapacity = Me._RelatedObjects(i)
                Case "HouseDimensions"
                    Me.m_objHouseDimensions = Me._RelatedObjects(i)
            End Select
        Next i

        ' One flag per fan mode, matching the four mode strings added in SetVentPanelProperties.
        Me.m_structVentPanelProperties.ShowCycleHelpers.AddRange({True, True, True, True})
        Me.m_structVentPanelProperties.ShowCapacityHelper = True

        m_strUpperInfoLabelText = Language.Item("PP_VentLevels_Msg")
        SetVentPanelProperties()
        GetActualDevices()

        ' Counts used from here on for array sizes, column arithmetic and loops.
        m_intNOFExistExhs = m_listEnumExhausts.Count
        m_intNOFExistTunnels = m_listEnumTunnels.Count


    End Sub

    ''' <summary>
    ''' Scratch level shared by CopyData, PrepareGridForDisplay, UpdateStruct and ChangeImages; each
    ''' assigns it before reading it.
    ''' </summary>
    Protected m_structLevelCompleteInfo As Object
    Protected m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)

    ''' <summary>
    ''' One-based number of the first tunnel level, 0 when there are none; levels from it to
    ''' MAX_LEVEL are tunnel levels.
    ''' </summary>
    Protected m_intFirstTunnelLevel As Integer
    Protected m_intCycleTime As Integer
    Protected m_sngHouseDimention As Single

    Protected m_intNOFExistExhs As Integer
    Protected m_intNOFExistTunnels As Integer

    ''' <summary>
    ''' Runs once per level: in the ViewToData direction a fresh struct is filled by the converter
    ''' and appended with decoded modes and capacities; otherwise the stored struct is handed to the
    ''' converter with its diff in transmit form.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)


        Dim size As Integer = 17
        Dim intDiff As Single
        Dim I As Integer, j As Integer

        'get the level data structure
        m_intFirstTunnelLevel = m_objSysVentilationLevels.FirstTunnelLevel

        ' Loaded before the loop because the capacity formulas reached from SetLevelDevicesData
        ' use it; SetRowsAndColsNum also reads it to hide the off column.
        m_intCycleTime = m_objSysVentilationLevels.CycleTimeSec

        m_sngHouseDimention = m_objHouseDimensions.GetArea


        For i = 1 To MAX_LEVEL

            j = 0
            If data_direction = DataDirection.ViewToData Then
                ' Arrays sized for all present fans, exhausts followed by tunnels.
                m_structLevelCompleteInfo = New LevelData_Struct(m_intNOFExistExhs + m_intNOFExistTunnels)
            Else
                m_structLevelCompleteInfo = Me.m_objListAllLevelsData(i - 1)
                ' The struct keeps the diff in view units; only the converter sees the transmit
                ' form, and DiffToView reverses it after a read.
                intDiff = DiffToTransmit(m_structLevelCompleteInfo.LevelDiffTemperature)
            End If

            ' The order of these five converter calls is the record layout; reordering them
            ' misplaces every field.
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelOnSeconds, data_direction, size)
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelOffSeconds, data_direction, size)
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelTunnelTotalMode, data_direction, size)
            ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelExhaustTotalMode, data_direction, size)
            ElementConverterA(conv_buf, intDiff, data_direction, size)

            If data_direction = DataDirection.ViewToData Then
                m_structLevelCompleteInfo.LevelDiffTemperature = DiffToView(intDiff)
                ' Example: first tunnel level 10 makes levels 10 to 30 (rows 9 to 29) tunnel
                ' levels; 0 makes none. The flag is set before SetLevelDevicesData, which computes
                ' the chill range only for tunnel levels.
                m_structLevelCompleteInfo.IsTunnelLevel = IIf(m_intFirstTunnelLevel > 0 And i >= m_intFirstTunnelLevel, True, False)
                Me.SetLevelDevicesData(m_structLevelCompleteInfo)
                ' Appends, so one ViewToData pass adds MAX_LEVEL entries; later methods index them
                ' 0 to MAX_LEVEL minus 1.
                m_objListAllLevelsData.Add(m_structLevelCompleteInfo)

            End If

        Next i


    End Sub

    ''' <summary>
    ''' Builds the shown grid on top of the base columns: hides it, adds fan, capacity and chill
    ''' columns, sets headers, icons and colours, then shows it again. Returns False when colouring
    ''' the fan headers fails.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Dim num_of_cols As Integer = 1
        Dim vExhaustColumnSum As Integer = 1
        Dim j As Integer
        Dim fan_num As Integer

        dg_display.TheDataGrid.Visible = False


        ' Example: 3 exhausts and 2 tunnels give 3 + 2 + 1 + 1 - 1 = 6;
        ' AddImageAndCalculatedDataCellsToGrid then adds 7 columns: five fan columns plus capacity
        ' and chill range.
        Dim vTotalColNum As Integer = m_intNOFExistExhs + m_intNOFExistTunnels + vExhaustColumnSum + num_of_cols - 1

        AddImageAndCalculatedDataCellsToGrid(dg_display, vTotalColNum)

        dg_display.TheDataGrid.Refresh()

        ' Level numbers, capacity and chill range are computed, so they are locked.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).ReadOnly = True
        dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).ReadOnly = True


        For i = 1 To START_EXH_COL - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next i

        dg_display.ColumnFormat(DIFF_COLUMN) = "{0:0.0}"
        dg_display.ColumnSpecialPresentation(DIFF_COLUMN, "55.5") = Column_Special_Presentation.MaxValue

        dg_display.ColumnSpecialPresentation(ON_COLUMN, "999") = Column_Special_Presentation.MaxValue
        dg_display.ColumnSpecialPresentation(OFF_COLUMN, "9999") = Column_Special_Presentation.MaxValue

        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Level")
        dg_display.TheDataGrid.Columns(DIFF_COLUMN).HeaderText = Language.Item("PP_P_Venets_Levels2")

        ' Frozen columns stay in view while the fan columns scroll horizontally.
        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.TheDataGrid.Columns(DIFF_COLUMN).Frozen = True

        If Not m_boolByWeightLevelControl Then
            dg_display.TheDataGrid.Columns(ON_COLUMN).HeaderText = Language.Item("PP_ONN")
            dg_display.TheDataGrid.Columns(ON_COLUMN).Frozen = True

            If m_boolIsOffColumnDisplayed Then
                dg_display.TheDataGrid.Columns(OFF_COLUMN).HeaderText = Language.Item("PP_P_Venets_Levels9")
                dg_display.TheDataGrid.Columns(OFF_COLUMN).Frozen = True
            End If
        End If

        dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).HeaderText = Language.Item("AirCapacity")
        dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).HeaderText = Language.Item("ChillRange")

        j = START_EXH_COL
        Dim strTitle As String

        For i = 0 To m_intNOFExistExhs + m_intNOFExistTunnels - 1
            strTitle = Language.Item("LevelOfVent_E")

            ' Columns past the exhausts belong to tunnels and get the tunnel title.
            If j >= (START_EXH_COL + m_intNOFExistExhs) Then
                strTitle = Language.Item("LevelOfVent_T")
            End If

            ' SetLevelDevicesData writes the same device ids in the same order for every level, so
            ' level 0 supplies the header number.
            dg_display.TheDataGrid.Columns(j).HeaderText = strTitle & GetDeviceNumber(GetRelayLanguageString(Me.m_objListAllLevelsData(0).DeviceID(i)))

            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter

            ' Fills this fan column row by row with the icon for the fan's mode; capacity and
            ' chill cells are rewritten on each pass with the same values.
            For factor = 0 To m_intTableTotalRows - 1
                m_structLevelCompleteInfo = Me.m_objListAllLevelsData(factor)
                dg_display.TheDataGrid.Rows(factor).Cells(j) = PutImages(m_structLevelCompleteInfo.DeviceFanModes(i))

                ' Fix drops the fraction toward zero for display.
                dg_display.TheDataGrid.Rows(factor).Cells(AIR_CAPACITY_COLUMN).Value = Fix(m_structLevelCompleteInfo.LevelTotalCapacity)

                dg_display.TheDataGrid.Rows(factor).Cells(WIND_CHILL_COLUMN).Value = m_structLevelCompleteInfo.LevelChillRangeMin.ToString & "-" & m_structLevelCompleteInfo.LevelChillRangeMax.ToString

                ' Tunnel levels get salmon row headers and the rest sea green, matching the fan
                ' header colours below.
                If m_intFirstTunnelLevel > 0 Then
                    m_structVentPanelProperties.ShowTunnelHelper = True

                    If m_structLevelCompleteInfo.IsTunnelLevel Then
                        dg_display.TheDataGrid.Rows(factor).HeaderCell.Style.BackColor = Color.LightSalmon
                    Else
                        dg_display.TheDataGrid.Rows(factor).HeaderCell.Style.BackColor = Color.LightSeaGreen
                    End If
                End If

            Next factor

            j += 1
        Next i


        If m_intFirstTunnelLevel > 0 Then

            ' The first tunnel level's diff cell shows dashes and is locked; its row index is the
            ' one-based level minus one.
            dg_display.TheDataGrid.Rows(m_intFirstTunnelLevel - 1).Cells(CInt(DIFF_COLUMN)).Value = "-----"
            dg_display.TheDataGrid.Rows(m_intFirstTunnelLevel - 1).Cells(CInt(DIFF_COLUMN)).ReadOnly = True

        End If


        dg_display.TheDataGrid.Visible = True


        Try
            ' An Integer count tests True when non-zero.
            If m_intNOFExistExhs Then
                For i = START_EXH_COL To (m_intNOFExistExhs - 1) + START_EXH_COL
                    dg_display.TheDataGrid.Columns(i).HeaderCell.Style.BackColor = Color.LightSeaGreen
                Next
            End If

            If m_intNOFExistTunnels Then
                ' Tunnel columns run from just after the last exhaust to just before the air
                ' capacity column.
                For i = (START_EXH_COL + m_intNOFExistExhs - 1) + 1 To CInt(AIR_CAPACITY_COLUMN) - 1
                    dg_display.TheDataGrid.Columns(i).HeaderCell.Style.BackColor = Color.LightSalmon
                Next
            End If


        Catch ex As Exception
            WriteErrorToFile("LevelsOfVentilation", "DisplayDataGridVer5", m_intControllerID, m_intTableCommandID, "While Showing Tunnel Tunnels" & vbCrLf & ex.ToString, 0, False, "", False)
            Return False
        End Try

        ' A divider widens the right edge of its column, splitting fixed, exhaust and tunnel
        ' groups.
        dg_display.TheDataGrid.Columns(seperator1).DividerWidth = 4

        If m_intNOFExistExhs Then
            dg_display.TheDataGrid.Columns(seperator2).DividerWidth = 4
            dg_display.TheDataGrid.Columns(seperator3).DividerWidth = 4
        End If

        Return True

    End Function

    ''' <summary>
    ''' Takes the text after the last space, or else the last two and then the last one character,
    ''' keeping it only if numeric. Examples: 'Fan 12' gives 12, 'F7' gives 7, 'Fan X' gives an
    ''' empty string.
    ''' </summary>
    Protected Function GetDeviceNumber(ByVal DeviceName As String) As String
        Dim iX As Integer = DeviceName.LastIndexOf(" ")
        Dim str As String

        If iX > -1 Then
            str = DeviceName.Substring(iX + 1)
        Else
            str = DeviceName.Substring(DeviceName.Length - 2)
            If Not IsNumeric(str) Then
                str = DeviceName.Substring(DeviceName.Length - 1)
            End If
        End If

        If Not IsNumeric(str) Then
            str = ""
        End If

        Return str

    End Function

    ''' <summary>
    ''' Sets 30 rows and the base column count, then shifts column indexes for the layout. It reads
    ''' m_intCycleTime and the fan counts, so InitializeTable and CopyData come first; all shifts
    ''' are relative to the current field values.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()


        Me.m_intTableTotalRows = MAX_LEVEL
        Me.m_intTableTotalColumns = 4

        ' By-weight mode drops both the on and the off column.
        If m_boolByWeightLevelControl Then
            m_intTableTotalColumns -= 2

            START_EXH_COL -= 2
            AIR_CAPACITY_COLUMN -= 2
            WIND_CHILL_COLUMN -= 2
        Else
            ' With a cycle time the off column is dropped; example: START_EXH_COL 4 becomes 3.
            If m_intCycleTime > 0 Then
                m_boolIsOffColumnDisplayed = False
                m_intTableTotalColumns -= 1

                START_EXH_COL -= 1
                AIR_CAPACITY_COLUMN -= 1
                WIND_CHILL_COLUMN -= 1
            End If
        End If

        ' Capacity and chill move right by every exhaust beyond the one already counted in their
        ' start values.
        If m_intNOFExistExhs Then
            seperator1 = START_EXH_COL - 1
            seperator2 = seperator1 + m_intNOFExistExhs

            AIR_CAPACITY_COLUMN += (m_intNOFExistExhs - 1)
            WIND_CHILL_COLUMN += (m_intNOFExistExhs - 1)

        Else
            ' With no exhausts the start values, which assume one fan column, move left by one;
            ' example: 2 tunnels and no cycle time put capacity at 5 - 1 + 2 = 6.
            AIR_CAPACITY_COLUMN -= 1
            WIND_CHILL_COLUMN -= 1

            seperator1 -= 1

        End If

        ' Tunnels push capacity and chill right by their full count.
        If m_intNOFExistTunnels Then
            If m_intNOFExistExhs > 10 Then
                seperator2 = seperator1 + 10
            End If

            AIR_CAPACITY_COLUMN += m_intNOFExistTunnels
            WIND_CHILL_COLUMN += m_intNOFExistTunnels


        End If

        ' Divider on the last fan column, just before the capacity column.
        seperator3 = AIR_CAPACITY_COLUMN - 1


    End Sub

    ''' <summary>
    ''' Writes level numbers, diffs and, per layout, on and off seconds into the data table, then
    ''' snapshots it into help_array, from which validation restores rejected input.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Integer
        Dim StructData As Object

        For i = 0 To m_intTableTotalRows - 1

            StructData = Me.m_objListAllLevelsData(i)

            ' Column 0 shows the one-based level number.
            dg_table.AddData((i + 1), i, 0)
            dg_table.AddData(StructData.LevelDiffTemperature, i, DIFF_COLUMN)

            'we have to preset these values in the respective cells, as we have already inserted this record
            'if we have to change the on/off.
            If Not m_boolByWeightLevelControl Then

                dg_table.AddData(StructData.LevelOnSeconds, i, ON_COLUMN)

                If m_boolIsOffColumnDisplayed Then
                    dg_table.AddData(StructData.LevelOffSeconds, i, OFF_COLUMN)
                End If

            End If

        Next i

        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Copies edited diff, on and off values from the data table back into each level. Fan modes
    ''' are not read here; ChangeImages has already stored them.
    ''' </summary>
    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer


        For i = 0 To m_intTableTotalRows - 1
            Try

                m_structLevelCompleteInfo = Me.m_objListAllLevelsData(i)
                ' The level is taken out, edited and inserted back at index i, keeping list order.
                Me.m_objListAllLevelsData.RemoveAt(i)

                ' A non-numeric diff, such as the dashes of the first tunnel level, leaves the
                ' stored diff unchanged.
                If IsNumeric(dg_table(i, DIFF_COLUMN, -1)) Then
                    m_structLevelCompleteInfo.LevelDiffTemperature = CType(dg_table(i, DIFF_COLUMN, -1), Single)
                End If

                If Not m_boolByWeightLevelControl Then
                    m_structLevelCompleteInfo.LevelOnSeconds = dg_table(i, ON_COLUMN, -1)
                    If m_boolIsOffColumnDisplayed Then
                        ' A DBNull off cell keeps the previous off seconds.
                        If dg_table(i, OFF_COLUMN, -1) IsNot DBNull.Value Then
                            m_structLevelCompleteInfo.LevelOffSeconds = dg_table(i, OFF_COLUMN, -1)
                        End If
                    End If
                End If

                m_objListAllLevelsData.Insert(i, m_structLevelCompleteInfo)

            Catch ex As Exception
                Throw
            End Try
        Next i


    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ValueValidationVer5(row_num, col_num, dg_table)
    End Sub

    ''' <summary>
    ''' Checks one edited cell: blank, negative or non-numeric input is replaced by the last
    ''' accepted value in help_array; an in-range value is formatted and becomes the new accepted
    ''' value, otherwise a min/max message is shown and the old value restored.
    ''' </summary>
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim vMinValue As Object = 0
        Dim vMAXValue As Object = 0
        Dim vTemp As Object

        Dim new_temp_value As Object = dg_table(row_num, col_num, -1)

        Try

            If dg_table(row_num, col_num, -1).ToString = "" Then
                dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
                Exit Sub
            End If

            ' CheckMinus and IsNumeric both have to pass; either failing reverts the cell.
            If Not CheckMinus(new_temp_value) Or Not IsNumeric(new_temp_value) Then
                dg_table(row_num, col_num, -1) = Me.help_array(row_num, col_num)
                Exit Sub
            End If


            ' A diff may not drop below earlier levels of its group, keeping diffs non-decreasing
            ' among non-tunnel levels and among tunnel levels.
            Select Case col_num

                '*********************
                '*********************
                '*********************
                Case DIFF_COLUMN
                    '*********************
                    '*********************
                    '*********************

                    If m_intFirstTunnelLevel = 0 Or row_num = 0 Then

                        ' Without tunnel levels the lower bound is simply the previous row's diff,
                        ' 0 for the first row.
                        If row_num = 0 Then
                            vMinValue = 0
                        Else
                            vMinValue = dg_table(row_num - 1, col_num, -1)
                        End If
                    Else

                        ' Non-tunnel rows before the first tunnel row: the bound is the largest
                        ' diff in rows 0 to row_num - 1.
                        If row_num < m_intFirstTunnelLevel - 1 Then

                            vMinValue = dg_table(0, col_num, -1)

                            For i As Byte = 1 To row_num - 1

                                If vMinValue < dg_table(i, col_num, -1) Then
                                    vMinValue = dg_table(i, col_num, -1)
                                End If
                            Next i

                        ElseIf row_num = m_intFirstTunnelLevel Then

                            ' Row index m_intFirstTunnelLevel is the second tunnel level, since
                            ' the first tunnel row holds locked dashes; it starts its group at 0.
                            ' Example: first tunnel level 10 locks row 9 and starts from row 10.
                            vMinValue = 0
                            vMAXValue = DiffToView(55.5)

                        Else
                            ' Later tunnel rows take the largest diff among rows
                            ' m_intFirstTunnelLevel to row_num - 1.
                            vMinValue = dg_table(m_intFirstTunnelLevel, col_num, -1)

                            For i As Byte = m_intFirstTunnelLevel + 1 To row_num - 1

                                If vMinValue < dg_table(i, col_num, -1) Then
                                    vMinValue = dg_table(i, col_num, -1)
                                End If
                            Next i

                        End If
                    End If

                    ' The upper bound for every row is 55.5 converted to view units.
                    vMAXValue = DiffToView(55.5)

                    If CheckMinMaxValue(new_temp_value, vMinValue, vMAXValue) Then
                        ' The accepted diff is stored with one decimal and copied to help_array as
                        ' the new fallback.
                        dg_table(row_num, col_num, -1) = String.Format("{0:0.0}", new_temp_value)
                        Me.help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                    Else
                        ShowMinMaxMsg(Language.Item("PP_Message5"), vMinValue, vMAXValue)
                        dg_table(row_num, col_num, -1) = String.Format("{0:0.0}", Me.help_array(row_num, col_num))
                    End If

                    '*********************
                    '*********************
                    '*********************
                Case ON_COLUMN
                    '*********************
                    '*********************
                    '*********************
                    vMinValue = 0
                    ' On seconds are limited to 0 to 999.
                    vMAXValue = 999
                    If CheckMinMaxValue(new_temp_value, vMinValue, vMAXValue) Then
                        dg_table(row_num, col_num, -1) = String.Format("{0:0}", new_temp_value)
                        Me.help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                    Else
                        ShowMinMaxMsg(Language.Item("PP_Message5"), vMinValue, vMAXValue)
                        dg_table(row_num, col_num, -1) = String.Format("{0:0}", Me.help_array(row_num, col_num))
                    End If

                    '*********************
                    '*********************
                    '*********************
                Case OFF_COLUMN
                    '*********************
                    '*********************
                    '*********************


                    vMinValue = 0
                    ' Off seconds are limited to 0 to 9999.
                    vMAXValue = 9999

                    If CheckMinMaxValue(new_temp_value, vMinValue, vMAXValue) Then
                        dg_table(row_num, col_num, -1) = String.Format("{0:0}", new_temp_value)
                        Me.help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                    Else
                        ShowMinMaxMsg(Language.Item("PP_Message5"), vMinValue, vMAXValue)
                        dg_table(row_num, col_num, -1) = String.Format("{0:0}", Me.help_array(row_num, col_num))
                    End If

            End Select

        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "VentilationLevels::ValueValidationVer1")
        End Try


    End Sub
  ''' <summary>
  ''' The loop is inclusive, so NumberOfColumnToAdd + 1 columns are appended, named from 4 upward,
  ''' each counted in m_intTableTotalColumns.
  ''' </summary>
  Protected Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As datagridDisplay, ByVal NumberOfColumnToAdd As Integer)

        Dim i As Integer

        Try

            For i = 0 To NumberOfColumnToAdd

                dg_display.TheDataGrid.Columns.Add(i + 4, CStr(i))
                Me.m_intTableTotalColumns += 1
            Next i


        Catch ex As Exception
            Windows.Forms.MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
        End Try

    End Sub

    
    ''' <summary>
    ''' Returns an image cell showing the icon at index FanMode, which is the mode value 0 to 3.
    ''' </summary>
    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim lgload As New System.Windows.Forms.ImageList

        Dim STR_1 As New DataGridViewImageCell

        STR_1.Value = Me.FanModeImages.Images.Item(FanMode)

        Return STR_1
    End Function


    ''' <summary>
    ''' True when the column lies among the exhaust columns, START_EXH_COL to START_EXH_COL plus
    ''' exhaust count minus 1.
    ''' </summary>
    Private Function CheckCell(ByVal value As Integer) As Boolean
        If (value >= START_EXH_COL) And (value <= (START_EXH_COL + m_intNOFExistExhs - 1)) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Handles a changed cell. For a fan column it advances that fan's mode, repacks it, recomputes
    ''' the level and lists the icon, capacity and chill cells for the upper level to refresh; other
    ''' columns leave the lists empty.
    ''' </summary>
    Protected Overridable Sub ChangeImages(ByVal GridData As GridProperties)
        Dim RowIndex As Integer = GridData.EditedCellRow
        Dim ColumnIndex As Integer = GridData.EditedCellColumn
        Dim fanNewMode As FanWorkingMode
        Dim RelayIndex As Integer = ColumnIndex - START_EXH_COL

        Try

            ' Lists are emptied first so that a non-fan column or an early exit reports no cells.
            If Me.m_objTableGridEventListObject(0).ActionColumns IsNot Nothing Then
                Me.m_objTableGridEventListObject(0).ActionColumns.Clear()
            End If

            If Me.m_objTableGridEventListObject(0).ActionRows IsNot Nothing Then
                Me.m_objTableGridEventListObject(0).ActionRows.Clear()
            End If

            If Me.m_objTableGridEventListObject(0).ActionData IsNot Nothing Then
                CType(Me.m_objTableGridEventListObject(0).ActionData, List(Of Object)).Clear()
            End If

            If ColumnIndex >= START_EXH_COL Then
                m_structLevelCompleteInfo = Me.m_objListAllLevelsData(RowIndex)

                ' Fans above TUN_FAN16 up to TUN_FAN20 are not cycled, matching
                ' SetLevelDevicesData, which decodes only tunnels below TUN_FAN17.
                If (m_structLevelCompleteInfo.DeviceID(RelayIndex) > modConsts.Relays.TUN_FAN16) And (m_structLevelCompleteInfo.DeviceID(RelayIndex) <= modConsts.Relays.TUN_FAN20) Then
                    Exit Sub
                End If

                Me.m_objListAllLevelsData.RemoveAt(RowIndex)

                fanNewMode = m_structLevelCompleteInfo.DeviceFanModes(RelayIndex)

                ' Cycles None, Continues, Cycle, Rotate and back; example: Rotate (3) + 1 = 4
                ' wraps to None (0).
                fanNewMode += 1
                If fanNewMode > FanWorkingMode.Rotate Then
                    fanNewMode = FanWorkingMode.None
                End If

                m_structLevelCompleteInfo.DeviceFanModes(RelayIndex) = fanNewMode

                ' Fan indexes below the exhaust count are exhausts; the bit pair is picked by the
                ' relay's offset from EXH_FAN1 or TUN_FAN1.
                If RelayIndex < m_intNOFExistExhs Then
                    UpdateDeviceFanMode(fanNewMode, m_structLevelCompleteInfo.DeviceID(RelayIndex) - modConsts.Relays.EXH_FAN1, m_structLevelCompleteInfo.LevelExhaustTotalMode)
                Else
                    UpdateDeviceFanMode(fanNewMode, m_structLevelCompleteInfo.DeviceID(RelayIndex) - modConsts.Relays.TUN_FAN1, m_structLevelCompleteInfo.LevelTunnelTotalMode)
                End If

                ' Recomputation decodes modes again from the packed values just updated, keeping
                ' them and DeviceFanModes in step.
                SetLevelDevicesData(m_structLevelCompleteInfo)
                Me.m_objListAllLevelsData.Insert(RowIndex, m_structLevelCompleteInfo)
                ' Three cells, all in the edited row: the fan cell with its new icon, the capacity
                ' and the chill range.
                Me.m_objTableGridEventListObject(0).ActionColumns.AddRange({ColumnIndex, AIR_CAPACITY_COLUMN, WIND_CHILL_COLUMN})
                Me.m_objTableGridEventListObject(0).ActionRows.AddRange({RowIndex, RowIndex, RowIndex})
                CType(Me.m_objTableGridEventListObject(0).ActionData, List(Of Object)).AddRange({PutImages(fanNewMode), m_structLevelCompleteInfo.LevelTotalCapacity, (m_structLevelCompleteInfo.LevelChillRangeMin.ToString & "-" & m_structLevelCompleteInfo.LevelChillRangeMax.ToString)})
            End If

        Catch ex As Exception
            WriteErrorToFile("LevelOfVentilation", "ChangeImages", 0, m_intTableCommandID, "RowIndex:" & RowIndex.ToString & ", ColumnIndex:" & ColumnIndex.ToString & vbCrLf & ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Adds one caption per FanWorkingMode plus the tunnel and capacity captions for the vent
    ''' panel.
    ''' </summary>
    Protected Overloads Overrides Sub SetVentPanelProperties()
        Dim ModeCounter As FanWorkingMode

        For ModeCounter = 0 To FanWorkingMode.Rotate
            ' Enum ToString gives the member name, so the keys are PP_FanWorkingMode_None,
            ' _Continues, _Cycle and _Rotate.
            m_structVentPanelProperties.CycleHelperStrings.Add(Me.Language("PP_FanWorkingMode_" & (ModeCounter).ToString))
        Next


        m_structVentPanelProperties.TunnelHelperString = Me.Language("PP_TunnelLevel")

        m_structVentPanelProperties.CapacityHelperString = Language.Item("PP_CapacityUnit") & ": "

        ' The unit suffix follows the configured capacity unit: cubic metres per hour or CFM.
        If Me.CapacityUnit = CapcityUnits.M3 Then
            m_structVentPanelProperties.CapacityHelperString &= "(M3/h)"
        Else
            m_structVentPanelProperties.CapacityHelperString &= "(CFM)"
        End If

    End Sub

    ''' <summary>
    ''' Collects present exhaust relays from EXH_FAN1 to EXH_FAN10 and tunnel relays from TUN_FAN1
    ''' to TUN_FAN20 in enum order; this order fixes fan column and array order.
    ''' </summary>
    Protected Overridable Sub GetActualDevices()

        Dim ItrrRelayIndex As modConsts.Relays

        For ItrrRelayIndex = modConsts.Relays.EXH_FAN1 To modConsts.Relays.EXH_FAN10
            If RelayExist(Me._RelaysLayout, ItrrRelayIndex) Then
                m_listEnumExhausts.Add(ItrrRelayIndex)
            End If
        Next

        For ItrrRelayIndex = modConsts.Relays.TUN_FAN1 To modConsts.Relays.TUN_FAN20
            If RelayExist(Me._RelaysLayout, ItrrRelayIndex) Then
                m_listEnumTunnels.Add(ItrrRelayIndex)
            End If
        Next


    End Sub

    ''' <summary>
    ''' Rebuilds a level's per-fan data and totals. With GetFanMode it first decodes each mode from
    ''' the packed values; otherwise DeviceFanModes is kept. Totals are reset first, so repeated
    ''' calls do not add up twice.
    ''' </summary>
    Protected Overridable Sub SetLevelDevicesData(ByRef LevelCompleteInfo As Object, Optional ByVal GetFanMode As Boolean = True)

        Dim iX As Integer
        Dim FanMode As FanWorkingMode

        LevelCompleteInfo.LevelContainsDevicesInRotateMode = False
        LevelCompleteInfo.LevelTotalRotatesCapacity = 0
        LevelCompleteInfo.LevelTotalCapacity = 0
        LevelCompleteInfo.LevelTotalDeviceInRotateMode = 0


        ' iX starts at 0 and runs on across both loops, so tunnels follow exhausts in the arrays.
        For relayIndex As Integer = 0 To m_intNOFExistExhs - 1

            If GetFanMode Then

                FanMode = GetDeviceFanMode(LevelCompleteInfo.LevelExhaustTotalMode, m_listEnumExhausts(relayIndex) - modConsts.Relays.EXH_FAN1)
                LevelCompleteInfo.DeviceFanModes(iX) = FanMode

            End If

            FanMode = LevelCompleteInfo.DeviceFanModes(iX)

            LevelCompleteInfo.DevicesAirCapacity(iX) = GetDeviceCalculatedAirCapacity(m_listEnumExhausts(relayIndex), FanMode, LevelCompleteInfo.LevelOnSeconds, LevelCompleteInfo.LevelOffSeconds)

            LevelCompleteInfo.LevelTotalCapacity += LevelCompleteInfo.DevicesAirCapacity(iX)
            LevelCompleteInfo.DeviceID(iX) = m_listEnumExhausts(relayIndex)

            ' Rotate fans get 0 from GetDeviceCalculatedAirCapacity; one with non-zero rated
            ' capacity is instead counted and its capacity summed for
            ' SetLevelTotalCapacityForRotate.
            If (FanMode = FanWorkingMode.Rotate) And CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(iX))) Then
                LevelCompleteInfo.LevelContainsDevicesInRotateMode = True
                LevelCompleteInfo.LevelTotalRotatesCapacity += CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(iX)))
                LevelCompleteInfo.LevelTotalDeviceInRotateMode += 1
            End If

            iX += 1
        Next relayIndex

        For relayIndex As Integer = 0 To m_intNOFExistTunnels - 1

            If GetFanMode Then
                FanMode = FanWorkingMode.None

                ' Tunnels from TUN_FAN17 up are not decoded and keep what the array holds, None
                ' for a new level.
                If m_listEnumTunnels(relayIndex) < modConsts.Relays.TUN_FAN17 Then
                    FanMode = GetDeviceFanMode(LevelCompleteInfo.LevelTunnelTotalMode, m_listEnumTunnels(relayIndex) - modConsts.Relays.TUN_FAN1)
                    LevelCompleteInfo.DeviceFanModes(iX) = FanMode
                End If
            End If

            FanMode = LevelCompleteInfo.DeviceFanModes(iX)

            LevelCompleteInfo.DevicesAirCapacity(iX) = GetDeviceCalculatedAirCapacity(m_listEnumTunnels(relayIndex), FanMode, LevelCompleteInfo.LevelOnSeconds, LevelCompleteInfo.LevelOffSeconds)

            LevelCompleteInfo.LevelTotalCapacity += LevelCompleteInfo.DevicesAirCapacity(iX)
            LevelCompleteInfo.DeviceID(iX) = m_listEnumTunnels(relayIndex)

            If (FanMode = FanWorkingMode.Rotate) And CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(iX))) Then
                LevelCompleteInfo.LevelContainsDevicesInRotateMode = True

                LevelCompleteInfo.LevelTotalRotatesCapacity += CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(iX)))
                LevelCompleteInfo.LevelTotalDeviceInRotateMode += 1
            End If

            iX += 1
        Next relayIndex


        ' Called only when a rotate fan was counted, so the division by the rotate count there has
        ' a non-zero divisor.
        If LevelCompleteInfo.LevelContainsDevicesInRotateMode Then
            SetLevelTotalCapacityForRotate(LevelCompleteInfo)
        End If

        ' Without rotate fans LevelTotalRotatesCapacity is 0 and the total is unchanged.
        LevelCompleteInfo.LevelTotalCapacity += LevelCompleteInfo.LevelTotalRotatesCapacity

        ' Bounds come from the total capacity in transmit units at MIN_CHILL and MAX_CHILL, turned
        ' back into view units.
        If LevelCompleteInfo.IsTunnelLevel Then
            LevelCompleteInfo.LevelChillRangeMin = DiffToView(UpdateChillrange(CapacityToTransmit(LevelCompleteInfo.LevelTotalCapacity), MIN_CHILL))
            LevelCompleteInfo.LevelChillRangeMax = DiffToView(UpdateChillrange(CapacityToTransmit(LevelCompleteInfo.LevelTotalCapacity), MAX_CHILL))

        End If
    End Sub

    ''' <summary>
    ''' Replaces the summed rotate capacity by the average rotate fan capacity times the level's on
    ''' fraction. Example: rotate fans of 1000 and 800, on 30 s, off 90 s, no cycle time give 900 ×
    ''' 30 / 120 = 225.
    ''' </summary>
    Protected Sub SetLevelTotalCapacityForRotate(ByRef LevelCompleteInfo As Object)
        Dim devicesCapacityRatio As Single
        Dim levelRotateTimeRatio As Single

        devicesCapacityRatio = LevelCompleteInfo.LevelTotalRotatesCapacity / LevelCompleteInfo.LevelTotalDeviceInRotateMode

        If m_intCycleTime = 0 Then
            If ((LevelCompleteInfo.LevelOnSeconds + LevelCompleteInfo.LevelOffSeconds) <> 0) Then
                levelRotateTimeRatio = devicesCapacityRatio * (LevelCompleteInfo.LevelOnSeconds / (LevelCompleteInfo.LevelOnSeconds + LevelCompleteInfo.LevelOffSeconds))
            Else
                levelRotateTimeRatio = 0
            End If
        Else
            ' With a cycle time the on fraction is on seconds over that cycle; example: 30 s of
            ' 120 s gives 0.25.
            levelRotateTimeRatio = devicesCapacityRatio * (LevelCompleteInfo.LevelOnSeconds / m_intCycleTime)
        End If

        LevelCompleteInfo.LevelTotalRotatesCapacity = levelRotateTimeRatio

    End Sub

    ''' <summary>
    ''' Capacity a fan adds in its mode: 0 for None, full rated capacity for Continues, its on
    ''' fraction for Cycle, and 0 for Rotate, which the caller handles. Example: 1000 rated, Cycle,
    ''' on 30, off 90, no cycle time gives 250. Fractions are rounded to Integer on return.
    ''' </summary>
    Protected Overridable Function GetDeviceCalculatedAirCapacity(ByVal DeviceRelayType As modConsts.Relays, ByVal DeviceFanMode As FanWorkingMode, ByVal LevelOnSec As Integer, ByVal LevelOffSec As Integer) As Integer
        Dim result As Integer = 0

        If DeviceRelayType = modConsts.Relays.NONE Then
            Return 0
        End If

        result = CapacityToView(m_objFanAirCapacity(DeviceRelayType))


        Select Case DeviceFanMode
            Case FanWorkingMode.None
                Return 0

            Case FanWorkingMode.Continues
                Return result

            ' With no cycle time and zero on plus off seconds the fraction has no divisor, so 0 is
            ' returned.
            Case FanWorkingMode.Cycle
                If m_intCycleTime = 0 Then
                    If (LevelOnSec + LevelOffSec) = 0 Then
                        Return 0
                    End If

                    Return result * (LevelOnSec / (LevelOnSec + LevelOffSec))

                Else
                    Return result * (LevelOnSec / m_intCycleTime)
                End If

        End Select

        Return 0


    End Function

    ''' <summary>
    ''' Takes the two-bit field of fan fan_num. Example: val &amp;H1B (binary 00011011) with fan_num
    ''' 1 shifts right by 2 to 110, masked with 3 gives 2, Cycle; fan_num 0 gives 3, Rotate.
    ''' </summary>
    Protected Function GetDeviceFanMode(ByVal val As Integer, ByVal fan_num As Integer) As Byte
        Return (val >> (fan_num * 2)) And &H3

    End Function

    ''' <summary>
    ''' Clears the fan's two bits, then ORs in the new mode; the result reaches the caller through
    ''' ByRef TotalDevicesMode. Example: &amp;H1B, index 1, mode 0 clears mask &amp;HC and leaves
    ''' &amp;H13.
    ''' </summary>
    Public Function UpdateDeviceFanMode(ByVal NewMode As Integer, ByVal DeviceIndex As Integer, ByRef TotalDevicesMode As Integer) As Integer

        TotalDevicesMode = TotalDevicesMode And (Not (3 << (DeviceIndex * 2)))
        TotalDevicesMode = TotalDevicesMode Or (NewMode << (DeviceIndex * 2))

    End Function


#Region "lala"
    ''' <summary>
    ''' Chill value from air capacity per floor area for the given chill constant, with negative
    ''' results clamped to 0. m_sngHouseDimention, set in CopyData, is the divisor.
    ''' </summary>
    Protected Function UpdateChillrange(ByVal air_cap As Single, ByVal chill As Integer) As Single

        Dim temp As Single
        temp = ((air_cap / m_sngHouseDimention / 18.29 / (chill / 1.25)) - 3.3333) / 1.8

        If temp < 0 Then temp = 0

        Return temp

    End Function

#End Region

End Class
