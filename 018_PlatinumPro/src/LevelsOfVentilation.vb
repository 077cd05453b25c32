' Edits a 30-row table of ventilation levels. Each level holds a temperature difference, on/off
' seconds and one cycle state per exhaust or tunnel fan. CopyDataForReceive unpacks the controller
' buffer into m_objListAllLevelsData, and SetRowsAndCols then fixes the column layout and the
' column-to-device map. PrepareGridForDisplay and ConvertDataFromStructureToDataTable fill the
' grid from that list. Cell edits come back through ValueValidation and UpdateStruct, a
' double-click on a fan cell steps its state in ChangeImages, and CopyDataForTransmit writes the
' list out in the same field order it was read. m_structLevelCompleteInfo is a shared working slot
' read by SetLevelDevicesData and CalculateDeviceAirCapacity, so a level must be loaded into it
' before either is called.
Imports DalnoMex

Public Class LevelsOfVentilation
    Inherits cPlatinumProTable

    ''' <summary>
    ''' The numeric values do two jobs: they index FanModeImages in PutImages, and they set the
    ''' order ChangeImages steps through, which is None, Continues, Cycle, Rotate and then back to
    ''' None.
    ''' </summary>
    Public Enum FanCycleState As Byte
        None = 0
        Continues = 1
        Cycle = 2
        Rotate = 3
    End Enum

    ''' <summary>
    ''' Pairs a fan device ID with its state. A new entry starts at None, so a fan for which no
    ''' state is received stays at None.
    ''' </summary>
    Public Structure structFanCycleStateData
        Dim DeviceID As Integer
        Dim CycleState As FanCycleState
        Public Sub New(ByVal _DeviceID As Integer)
            DeviceID = _DeviceID
            CycleState = FanCycleState.None
        End Sub
    End Structure

    ''' <summary>
    ''' Per-level data in the form exchanged with the controller. InitializeTable counts its size 30
    ''' times in the table data size.
    ''' </summary>
    Public Structure structControllerLevelData
        Dim mFansCycleStateInfo() As structFanCycleStateData
        Dim mLevelDiffTemperature As Single
        Dim mLevelOnSeconds As Int16
        Dim mLevelOffSeconds As Int16

        ''' <summary>
        ''' Builds one entry per installed fan in list order. The array order therefore matches
        ''' m_listIntDevicesID, and that is the order CopyDataForTransmit writes. An empty list
        ''' gives an empty array.
        ''' </summary>
        Public Sub New(ByVal InstalledFansIDs As List(Of Integer))
            Dim tmpList As New List(Of structFanCycleStateData)
            Dim item As structFanCycleStateData

            For Each tmpValue As Integer In InstalledFansIDs
                item = New structFanCycleStateData(tmpValue)
                tmpList.Add(item)
            Next
            mFansCycleStateInfo = tmpList.ToArray
        End Sub
        Public Sub SetFanCycleState(ByVal FanDeviceID As Integer, ByVal CycleState As FanCycleState)
            Dim TempDeviceCycleState As structFanCycleStateData
            Dim index As Int16

            ' FirstOrDefault returns a copy of the structure. The array slot found through IndexOf
            ' is what gets written, so the change persists in mFansCycleStateInfo.
            TempDeviceCycleState = mFansCycleStateInfo.FirstOrDefault(Function(y) y.DeviceID = FanDeviceID)
            index = FansCycleStateInfo.IndexOf(TempDeviceCycleState)
            TempDeviceCycleState.CycleState = CycleState
            mFansCycleStateInfo(index).CycleState = CycleState
        End Sub

        ''' <summary>
        ''' Returns a new list on each call, so changes made to the returned items never reach the
        ''' array; SetFanCycleState is the way to change a state.
        ''' </summary>
        ReadOnly Property FansCycleStateInfo As List(Of structFanCycleStateData)
            Get
                Return (New List(Of structFanCycleStateData)(mFansCycleStateInfo))
            End Get
        End Property

    End Structure

    ''' <summary>
    ''' A class despite its name, so the instance in m_objListAllLevelsData and the one held in
    ''' m_structLevelCompleteInfo are the same object. The RemoveAt/Insert pairs elsewhere put that
    ''' same object back in place.
    ''' </summary>
    Protected Class structLevelData
        Implements IDisposable
        ''' <summary>
        ''' Kept as a field rather than a property, so calls such as ControllerData.SetFanCycleState
        ''' change the stored structure instead of a temporary copy.
        ''' </summary>
        Public ControllerData As structControllerLevelData

        ''' <summary>
        ''' The four rotate and total fields below are reset and recomputed by SetLevelDevicesData
        ''' whenever a level's fan states change.
        ''' </summary>
        Public LevelContainsDevicesInRotateMode As Boolean
        Public LevelTotalRotatesCapacity As Single
        Public LevelTotalCapacity As Single
        Public LevelTotalDeviceInRotateMode As Integer
        ''' <summary>
        ''' Set only for tunnel levels. Exhaust levels keep 0 and display as "0-0".
        ''' </summary>
        Public LevelChillRangeMin As Single
        Public LevelChillRangeMax As Single
        Public IsTunnelLevel As Boolean
        Public LevelNumber As Int16

        Public Sub New(ByVal DevicesExist As List(Of Integer))
            ControllerData = New structControllerLevelData(DevicesExist)
        End Sub
        ''' <summary>
        ''' These three properties forward to ControllerData, so grid edits land in the same fields
        ''' that CopyDataForTransmit serialises.
        ''' </summary>
        Public Property LevelOnSeconds As Int16
            Get
                Return ControllerData.mLevelOnSeconds
            End Get
            Set(ByVal value As Int16)
                ControllerData.mLevelOnSeconds = value
            End Set
        End Property
        Public Property LevelOffSeconds As Int16
            Get
                Return ControllerData.mLevelOffSeconds
            End Get
            Set(ByVal value As Int16)
                ControllerData.mLevelOffSeconds = value
            End Set
        End Property
        Public Property LevelDiffTemperature As Single
            Get
                Return ControllerData.mLevelDiffTemperature
            End Get
            Set(ByVal value As Single)
                ControllerData.mLevelDiffTemperature = value
            End Set
        End Property
        ''' <summary>
        ''' Default indexer, written as level(DeviceID). An ID not in the level makes FirstOrDefault
        ''' return a default entry whose CycleState is None.
        ''' </summary>
        Default Public Property DeviceCycleState(DeviceID As Integer) As FanCycleState
            Get
                Return ControllerData.FansCycleStateInfo.FirstOrDefault(Function(x) x.DeviceID = DeviceID).CycleState
            End Get
            Set(ByVal value As FanCycleState)
                ControllerData.SetFanCycleState(DeviceID, value)
            End Set
        End Property

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    DisposeObject(ControllerData)
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' These match the limits ValueValidation passes to ValidateOnOFF for the on and off columns.
    ''' </summary>
    Private Const ON_MAX_VAL As Short = 999
    Private Const OFF_MAX_VAL As Short = 9999
    ''' <summary>
    ''' MIN_CHILL and MAX_CHILL are passed as the chill argument to UpdateChillrange for the two
    ''' ends of a tunnel level's chill range.
    ''' </summary>
    Protected Const MIN_CHILL As Integer = 28
    Private Const MAX_CHILL As Integer = 49

    ''' <summary>
    ''' Fixed grid indexes of the editable columns; column 0 holds the level number. They do not
    ''' move when SetRowsAndCols hides columns.
    ''' </summary>
    Private Const DIFF_COLUMN As Byte = 1
    Private Const ON_COLUMN As Byte = 2
    Private Const OFF_COLUMN As Byte = 3


    ''' <summary>
    ''' Return codes of DeviceIS. EXHAUST and TUNNEL also index DEVICE_COLUMN_COLOR.
    ''' </summary>
    Private Const EXHAUST As Short = 0
    Private Const TUNNEL As Short = 1
    Private Const DEVICe_NOT_EXIST As Short = -1

    Private EXHAUST_COLOR As Color = Color.LightSeaGreen
    Private TUNNEL_COLOR As Color = Color.LightSalmon
    Private DEVICE_COLUMN_COLOR() As Color = {EXHAUST_COLOR, TUNNEL_COLOR}

    ''' <summary>
    ''' Columns whose right divider is widened. seperator1 is the column before the first fan,
    ''' seperator2 the last exhaust fan column and seperator3 the last tunnel fan column.
    ''' </summary>
    Private seperator1 As Integer
    Private seperator2 As Integer
    Private seperator3 As Integer

    ''' <summary>
    ''' Starts after the level, diff, on and off columns. SetRowsAndCols lowers it when columns are
    ''' hidden and moves the capacity and chill columns to follow the last fan column.
    ''' </summary>
    Protected START_EXH_COL As Byte = 4
    Protected AIR_CAPACITY_COLUMN As Byte = 5
    Protected WIND_CHILL_COLUMN As Byte = 6
    ''' <summary>
    ''' Holds the four icons loaded in the constructor, indexed by FanCycleState value.
    ''' </summary>
    Protected FanModeImages As New Windows.Forms.ImageList
    ''' <summary>
    ''' Holds 30 levels after a receive; the row index is the level number minus one.
    ''' </summary>
    Protected m_objListAllLevelsData As New List(Of structLevelData)
    Protected m_structLevelCompleteInfo As structLevelData
    ''' <summary>
    ''' When this is nonzero, a fan's on time is taken as a fraction of this cycle and the off
    ''' column is hidden.
    ''' </summary>
    Protected m_intCycleTime As Integer
    Protected m_sngHouseDimention As Single
    Protected m_tunnelTemp As Single
    Protected m_listIntDevicesID As New List(Of Integer)
    Protected m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)
    Private m_boolIsOffColumnDisplayed As Boolean = True
    ''' <summary>
    ''' Maps a grid column index to the fan device ID shown there. SetRowsAndCols fills it, and
    ''' ChangeImages, DeviceIS and PrepareGridForDisplay depend on it.
    ''' </summary>
    Private m_listDevicesColumnsNumber As New SortedList(Of Short, Integer)

    Public Sub New()
        _ShowColumnsHeader = True
        enable_send_to = True
        m_intRecordSize = 16
        ' Loads the Vent1 to Vent4 icons; a file that fails to load is ignored.
        For i As Int16 = 1 To 4
            Try
                FanModeImages.Images.Add(New Icon(SkinFolder & "\CommonIcons\Vent" & i.ToString & ".ico"))
            Catch ex As Exception

            End Try

        Next

        ' With the default START_EXH_COL of 4, this makes the divider fall after column 3 until
        ' SetRowsAndCols recomputes it.
        seperator1 = START_EXH_COL - 1
        m_boolShowVentPanel = True
        m_boolShowUpLabel = True
        m_intTableCommandID = 153
        m_intRecordSize = 2
    End Sub

    ''' <summary>
    ''' Registers ChangeImages for cell double-clicks with a redraw afterwards. The placeholder
    ''' lists holding 1 are cleared and refilled by ChangeImages with the cells to redraw.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))
        Dim TableEventDefinition As New TableGridEventsHandlerDefinition

        TableEventDefinition.GridEvent = DataGridViewEvents.CellDoubleClick
        TableEventDefinition.EventHandler = AddressOf ChangeImages
        TableEventDefinition.PerformActionInUpperLevel = True
        TableEventDefinition.ActionToPerform = ActionToPerformInUpperLevel.RedrawGridAfterEvent
        TableEventDefinition.ActionColumns = New List(Of Integer)({1})
        TableEventDefinition.ActionRows = New List(Of Integer)({1})
        TableEventDefinition.ActionData = New List(Of Object)({1})
        ' ChangeImages edits entry 0 of this stored list, so it relies on this definition being
        ' the first one added.
        m_objTableGridEventListObject = TableGridEventListObject
        TableGridEventListObject.Add(TableEventDefinition)

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_structVentPanelProperties.ShowCycleHelpers.AddRange({True, True, True, True})
        m_structVentPanelProperties.ShowCapacityHelper = True
        m_strUpperInfoLabelText = CStr(Language("PP_VentLevels_Msg"))

        ' Exhaust fan IDs go first and tunnel fan IDs after them. This order sets the fan column
        ' order and the per-fan record order in the buffer.
        m_listIntDevicesID.Clear()
        m_objListAllLevelsData.Clear()
        m_listIntDevicesID.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.GetInputs, True))
        m_listIntDevicesID.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.GetInputs, True))
        SetVentPanelProperties()

        ' This temporary level exists only to measure size: cycle time, plus house dimension, plus
        ' 30 times one level's structure.
        m_structLevelCompleteInfo = New structLevelData(m_listIntDevicesID)
        m_intTotalTableDataSize = sizeof(m_intCycleTime)
        m_intTotalTableDataSize += sizeof(m_sngHouseDimention)
        m_intTotalTableDataSize += sizeof(m_structLevelCompleteInfo.ControllerData) * 30
        DisposeObject(m_structLevelCompleteInfo)
    End Sub
    ''' <summary>
    ''' Reads the buffer in a fixed order: cycle time, house dimension, then for each of 30 levels
    ''' the diff, on and off values followed by one device ID and state pair per fan.
    ''' </summary>
    Protected Overloads Overrides Sub CopyDataForReceive()
        Dim i As Integer
        Dim deviceId As Integer
        Dim State As FanCycleState
        Dim IntegerCount As Integer = 1

        Try
            ElementConverterA(conv_buf, m_intCycleTime, DataDirection.Out, IntegerCount)
            ElementConverterA(conv_buf, m_sngHouseDimention, DataDirection.Out, IntegerCount)
            For i = 1 To 30
                ' A fresh object each pass gives every list entry its own level. The list itself
                ' is cleared only in InitializeTable.
                m_structLevelCompleteInfo = New structLevelData(m_listIntDevicesID)
                m_structLevelCompleteInfo.LevelNumber = i
                ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelDiffTemperature, DataDirection.Out, IntegerCount)
                ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelOnSeconds, DataDirection.Out, IntegerCount)
                ElementConverterA(conv_buf, m_structLevelCompleteInfo.LevelOffSeconds, DataDirection.Out, IntegerCount)
                ' The raw value is converted to display units here; UpdateStruct converts it back
                ' with DiffToTransmit.
                m_structLevelCompleteInfo.LevelDiffTemperature = DiffToView(m_structLevelCompleteInfo.LevelDiffTemperature)
                ' Levels from FirstTunnelLevel onward are tunnel levels. For example, with 21,
                ' levels 21 to 30 are tunnel levels; with 0, every level counts as one because i
                ' is always at least 1.
                m_structLevelCompleteInfo.IsTunnelLevel = IIf(i >= m_objProgramSetup.FirstTunnelLevel, True, False)
                For j As Integer = 0 To m_listIntDevicesID.Count - 1
                    ElementConverterA(conv_buf, deviceId, DataDirection.Out, IntegerCount)
                    ElementConverterA(conv_buf, State, DataDirection.Out, IntegerCount)
                    Dim strGroupKeyName As String = m_objDevicesGroupsManager.GroupKeyName(deviceId)
                    Debug.WriteLine("{0}=>{1}", deviceId, strGroupKeyName)
                    ' The state is applied by the device ID read from the buffer, not by its
                    ' position in the record.
                    m_structLevelCompleteInfo.ControllerData.SetFanCycleState(deviceId, State)
                Next
                ' Totals and chill range are computed while the level sits in
                ' m_structLevelCompleteInfo, before it is added to the list.
                SetLevelDevicesData()
                m_objListAllLevelsData.Add(m_structLevelCompleteInfo)
            Next
            ' Runs only after all 30 levels are read, because it sets the row count to 30 and
            ' builds the column map.
            SetRowsAndCols() 'OK
        Catch ex As Exception
            WriteErrorToFile("LevelOfVentilation", "CopyDataForReceive", m_intControllerID, m_intTableCommandID, ex.ToString(), 0, False, "", False)
        End Try
    End Sub
    Protected Overloads Overrides Sub CopyDataForTransmit()
        Dim i As Integer
        Dim IntegerCount As Integer = 1

        Try
            ElementConverterB(m_intCycleTime, IntegerCount)
            ElementConverterB(m_sngHouseDimention, IntegerCount)


            ' Writes the same sequence CopyDataForReceive reads, level by level in list order.
            For Each LevelInfo As structLevelData In m_objListAllLevelsData
                ElementConverterA(conv_buf, LevelInfo.LevelDiffTemperature, DataDirection.In, IntegerCount)
                ElementConverterA(conv_buf, LevelInfo.LevelOnSeconds, DataDirection.In, IntegerCount)
                ElementConverterA(conv_buf, LevelInfo.LevelOffSeconds, DataDirection.In, IntegerCount)

                ' Reads the array directly, so fans go out in m_listIntDevicesID order.
                For i = 0 To (LevelInfo.ControllerData.mFansCycleStateInfo.Count - 1)
                    Dim CycleStateData As structFanCycleStateData = LevelInfo.ControllerData.mFansCycleStateInfo(i)

                    ElementConverterA(conv_buf, CycleStateData.DeviceID, DataDirection.In, IntegerCount)
                    ElementConverterA(conv_buf, CycleStateData.CycleState, DataDirection.In, IntegerCount)
                Next
            Next
        Catch ex As Exception
            WriteErrorToFile("LevelOfVentilation", "CopyDataForTransmit", m_intControllerID, m_intTableCommandID, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim j As Integer
        Dim k As Integer
        Dim col_count As Integer = 1
        Dim exh_col As Integer = 1
        Dim bytAdj As Integer

        ' The grid is hidden while columns are added and filled, and shown again before painting.
        dg_display.TheDataGrid.Visible = False

        ' col equals the fan count plus 1, and AddImageAndCalculatedDataCellsToGrid adds col + 1
        ' columns. For example, 6 fans gives col = 7 and 8 new columns: 6 fan columns plus air
        ' capacity and chill range.
        Dim col As Integer = m_listIntDevicesID.Count + exh_col + col_count - 1
        AddImageAndCalculatedDataCellsToGrid(dg_display, col)
        dg_display.TheDataGrid.Refresh()
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).ReadOnly = True
        dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).ReadOnly = True

        For j = 1 To (START_EXH_COL - 1)
            dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
        Next j

        dg_display.ColumnFormat(DIFF_COLUMN) = "{0:0.0}"
        dg_display.ColumnSpecialPresentation(DIFF_COLUMN, "55.5") = Column_Special_Presentation.ReadOnly
        dg_display.ColumnSpecialPresentation(ON_COLUMN, "999") = Column_Special_Presentation.ReadOnly
        dg_display.ColumnSpecialPresentation(OFF_COLUMN, "9999") = Column_Special_Presentation.ReadOnly

        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("PP_Level"))
        dg_display.TheDataGrid.Columns(DIFF_COLUMN).HeaderText = CStr(Language("PP_P_Venets_Levels2"))

        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.TheDataGrid.Columns(DIFF_COLUMN).Frozen = True

        ' In by-weight mode the on and off headings are not set, because SetRowsAndCols removed
        ' those columns.
        If Not ByWeight() Then
            dg_display.TheDataGrid.Columns(ON_COLUMN).HeaderText = CStr(Language("PP_ONN"))
            dg_display.TheDataGrid.Columns(ON_COLUMN).Frozen = True
            If m_boolIsOffColumnDisplayed Then
                dg_display.TheDataGrid.Columns(OFF_COLUMN).HeaderText = CStr(Language("PP_P_Venets_Levels9"))
                dg_display.TheDataGrid.Columns(OFF_COLUMN).Frozen = True
            End If
        End If
        dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).HeaderText = CStr(Language("AirCapacity"))
        dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).HeaderText = CStr(Language("ChillRange"))

        ' bytAdj walks the fan columns from the first one; k is the device ID that
        ' m_listDevicesColumnsNumber maps to each column.
        bytAdj = START_EXH_COL

        For j = 0 To (m_listIntDevicesID.Count - 1)
            k = m_listDevicesColumnsNumber(bytAdj)
            Dim stHead As String = CStr(Language("LevelOfVent_E"))
            If DeviceIS(bytAdj) = TUNNEL Then
                stHead = CStr(Language("LevelOfVent_T"))
            End If
            dg_display.TheDataGrid.Columns(bytAdj).HeaderText = stHead + m_objDevicesGroupsManager.DeviceNumber(k).ToString
            dg_display.ColumnAlignment(bytAdj) = DataGridViewContentAlignment.MiddleCenter
            For l = 0 To m_intTableTotalRows - 1
                m_structLevelCompleteInfo = m_objListAllLevelsData(l)
                ' Each row gets an image cell for this fan's state in that level.
                dg_display.TheDataGrid.Rows(l).Cells(bytAdj) = PutImages(m_structLevelCompleteInfo.DeviceCycleState(k))
                dg_display.TheDataGrid.Rows(l).Cells(AIR_CAPACITY_COLUMN).Value() = Fix(m_structLevelCompleteInfo.LevelTotalCapacity)
                dg_display.TheDataGrid.Rows(l).Cells(WIND_CHILL_COLUMN).Value() = m_structLevelCompleteInfo.LevelChillRangeMin.ToString & "-" & m_structLevelCompleteInfo.LevelChillRangeMax.ToString
                ' Row headers are coloured by level type only when a first tunnel level is
                ' configured.
                If m_objProgramSetup.FirstTunnelLevel > 0 Then
                    m_structVentPanelProperties.ShowTunnelHelper = True
                    If m_structLevelCompleteInfo.IsTunnelLevel Then
                        dg_display.TheDataGrid.Rows(l).HeaderCell.Style.BackColor = Color.LightSalmon
                    Else
                        dg_display.TheDataGrid.Rows(l).HeaderCell.Style.BackColor = Color.LightSeaGreen
                    End If
                End If
            Next
            bytAdj += 1
        Next

        If m_objProgramSetup.FirstTunnelLevel > 0 Then
            ' Row FirstTunnelLevel - 1 holds level FirstTunnelLevel, so the first tunnel level
            ' shows dashes for its diff and cannot be edited. For example, FirstTunnelLevel 21
            ' marks row 20.
            dg_display.TheDataGrid.Rows(m_objProgramSetup.FirstTunnelLevel - 1).Cells(DIFF_COLUMN).Value = "-----"
            dg_display.TheDataGrid.Rows(m_objProgramSetup.FirstTunnelLevel - 1).Cells(DIFF_COLUMN).ReadOnly = True
        End If

        dg_display.TheDataGrid.Visible = True
        PaintDevicesColumns(dg_display)
        dg_display.TheDataGrid.Columns(seperator1).DividerWidth = 4
        ' The group dividers are widened only when the first fan column holds an exhaust fan.
        ' DeviceIS returns -1 when that column has no fan.
        If DeviceIS(START_EXH_COL) = EXHAUST Then
            dg_display.TheDataGrid.Columns(seperator2).DividerWidth = 4
            dg_display.TheDataGrid.Columns(seperator3).DividerWidth = 4
        End If

        Return True
    End Function


    ''' <summary>
    ''' Rows and columns are set by SetRowsAndCols after a receive, so this override does nothing.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
    End Sub


    Private Sub SetRowsAndCols()
        Dim i As Integer
        Dim j As Int16

        m_intTableTotalRows = 30

        ' Starts from 4 base columns: level, diff, on and off. By weight drops on and off, giving
        ' 2 columns with fans from column 2. A nonzero cycle time drops only off, giving 3 columns
        ' with fans from column 3.
        m_intTableTotalColumns = 4
        If ByWeight() Then
            m_intTableTotalColumns -= 2
            START_EXH_COL -= 2
        Else
            If m_intCycleTime > 0 Then
                m_boolIsOffColumnDisplayed = False
                m_intTableTotalColumns -= 1
                START_EXH_COL -= 1
            End If
        End If

        seperator1 = START_EXH_COL - 1
        ' Example with START_EXH_COL 4, 3 exhaust and 2 tunnel fans: seperator1 = 3, seperator2 =
        ' 6, seperator3 = 4 + 3 + 2 - 1 = 8, so capacity lands in 9 and chill in 10. The group
        ' counts are expected to match the IDs in m_listIntDevicesID.
        seperator2 = seperator1 + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", TypeOfIO.GetInputs)
        seperator3 = START_EXH_COL + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", TypeOfIO.GetInputs) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("TunnelFan", TypeOfIO.GetInputs) - 1

        AIR_CAPACITY_COLUMN = seperator3 + 1
        WIND_CHILL_COLUMN = AIR_CAPACITY_COLUMN + 1
        'find future expantion
        j = START_EXH_COL
        For i = 0 To m_listIntDevicesID.Count - 1
            Debug.WriteLine("BBB=>" & m_objDevicesGroupsManager.GroupKeyName(m_listIntDevicesID(i)))
            ' Column keys run consecutively from START_EXH_COL in m_listIntDevicesID order,
            ' exhaust fans first.
            m_listDevicesColumnsNumber.Add(START_EXH_COL + i, m_listIntDevicesID(i))
        Next
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim Counter As Int32
        Dim ObjectData As Object

        ' Column 0 gets the level number, Counter + 1. On and off are filled only if their columns
        ' exist.
        For Counter = 0 To m_intTableTotalRows - 1
            ObjectData = m_objListAllLevelsData(Counter)
            dg_table.AddData(Counter + 1, Counter, 0)
            dg_table.AddData(ObjectData.LevelDiffTemperature, Counter, 1)
            If Not ByWeight() Then
                dg_table.AddData(ObjectData.LevelOnSeconds, Counter, ON_COLUMN)
                If m_boolIsOffColumnDisplayed Then
                    dg_table.AddData(ObjectData.LevelOffSeconds, Counter, OFF_COLUMN)
                End If
            End If
        Next
        ' Snapshots the table values; the validators restore from this snapshot when an entry is
        ' rejected.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        For ROW_index As Integer = 0 To m_intTableTotalRows - 1
            Try
                m_structLevelCompleteInfo = m_objListAllLevelsData(ROW_index)
                ' The level is removed and re-inserted at the same index, so list order is
                ' unchanged.
                m_objListAllLevelsData.RemoveAt(ROW_index)
                ' Non-numeric text, such as the dashes on the first tunnel level, leaves the
                ' stored diff unchanged.
                If IsNumeric(dg_table.Cells(ROW_index, 1, -1)) Then
                    m_structLevelCompleteInfo.LevelDiffTemperature = DiffToTransmit(dg_table.Cells(ROW_index, 1, -1))
                End If

                If Not ByWeight() Then
                    m_structLevelCompleteInfo.LevelOnSeconds = dg_table.Cells(ROW_index, 2, -1)
                    If m_boolIsOffColumnDisplayed Then
                        ' An empty off cell keeps the previous off seconds.
                        If dg_table.Cells(ROW_index, 3, -1) IsNot DBNull.Value Then
                            m_structLevelCompleteInfo.LevelOffSeconds = dg_table.Cells(ROW_index, 3, -1)
                        End If
                    End If
                End If
                m_objListAllLevelsData.Insert(ROW_index, m_structLevelCompleteInfo)
            Catch ex As Exception
                ' Rethrows with the original stack, so the caller sees the failure; the row
                ' already removed is not re-inserted.
                Throw
            End Try

        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim l_range As Object = 0
        Dim h_range As Object = 0
        Dim data As Object = dg_table.Cells(row_num, col_num, -1)
        Dim OnOffColumns() As Int16 = {DIFF_COLUMN, ON_COLUMN, OFF_COLUMN}

        ' Only the diff, on and off columns are validated; edits in any other column return at
        ' once.
        If Not OnOffColumns.Contains(CShort(col_num)) Then
            Return
        End If

        Try
            If Not GeneralValidationOK(row_num, col_num, dg_table) Then
                Return
            End If
            ' The on limit is 999 and the off limit is 9999; the diff limit is worked out in
            ' ValidateDIFF.
            Select Case col_num
                Case DIFF_COLUMN
                    ValidateDIFF(row_num, col_num, dg_table)
                    Return
                Case ON_COLUMN, OFF_COLUMN       'On
                    h_range = 999
                    If col_num = OFF_COLUMN Then
                        h_range = 9999
                    End If
                    ValidateOnOFF(row_num, col_num, dg_table, h_range)
                    Return
            End Select

        Catch ex As Exception
            MessageBox.Show(ex.Message(), "VentilationLevels::ValueValidationVer1")
        End Try

    End Sub
    Private Sub ValidateDIFF(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim l_range As Object = 0
        Dim h_range As Object = 0
        Dim data As Object = dg_table.Cells(row_num, col_num, -1)
        Dim AdjustedCounter As Byte

        ' With no tunnel levels, or on row 0, the lower bound is the previous row's value, or 0
        ' for row 0.
        If m_objProgramSetup.FirstTunnelLevel = 0 Or row_num = 0 Then
            l_range = If(row_num = 0, 0, dg_table.Cells(row_num - 1, col_num, -1))
        Else
            ' Exhaust rows must be at least the largest value above them. For example, row 5 uses
            ' the maximum of rows 0 to 4.
            If row_num < (m_objProgramSetup.FirstTunnelLevel - 1) Then
                l_range = dg_table.Cells(0, col_num, -1)
                For AdjustedCounter = 1 To row_num - 1
                    If l_range < dg_table.Cells(AdjustedCounter, col_num, -1) Then
                        l_range = dg_table.Cells(AdjustedCounter, col_num, -1)
                    End If
                Next
            Else
                ' Tunnel rows compare only with tunnel rows after the dashed one. With
                ' FirstTunnelLevel 21, row 23 uses the maximum of rows 21 and 22.
                l_range = dg_table.Cells(m_objProgramSetup.FirstTunnelLevel, col_num, -1)
                For AdjustedCounter = m_objProgramSetup.FirstTunnelLevel + 1 To row_num - 1
                    If l_range < dg_table.Cells(AdjustedCounter, col_num, -1) Then
                        l_range = dg_table.Cells(AdjustedCounter, col_num, -1)
                    End If
                Next
            End If
        End If

        ' The upper bound is the display-unit form of 55.5.
        h_range = DiffToView(55.5F)
        If CheckMinMaxValue(data, l_range, h_range) Then
            ' Accepted values are stored with one decimal and copied into help_array. Rejected
            ' ones show a message and revert to the help_array copy.
            dg_table.Cells(row_num, col_num, -1) = String.Format("{0:0.0}", data)
            help_array(row_num, col_num) = dg_table.Cells(row_num, col_num, -1)
        Else
            ShowMinMaxMsg(CStr(Language("PP_Message5")), l_range, h_range)
            dg_table.Cells(row_num, col_num, -1) = String.Format("{0:0.0}", help_array(row_num, col_num))
        End If

    End Sub

    Private Sub ValidateOnOFF(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable, maxVal As Object)
        Dim l_range As Object = 0
        Dim h_range As Object = maxVal
        Dim data As Object = dg_table.Cells(row_num, col_num, -1)
        ' Accepts 0 to maxVal and formats as a whole number; otherwise it reverts to the
        ' help_array copy.
        If CheckMinMaxValue(data, l_range, h_range) Then
            dg_table.Cells(row_num, col_num, -1) = String.Format("{0:0}", data)
            help_array(row_num, col_num) = dg_table.Cells(row_num, col_num, -1)
        Else
            ShowMinMaxMsg(CStr(Language("PP_Message5")), l_range, h_range)
            dg_table.Cells(row_num, col_num, -1) = String.Format("{0:0}", help_array(row_num, col_num))
        End If
    End Sub


    Protected Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As datagridDisplay, ByVal NumberOfColumnToAdd As Integer)
        Dim i As Integer

        Try
            ' The loop is inclusive, so NumberOfColumnToAdd + 1 columns are added, and each one is
            ' counted into m_intTableTotalColumns.
            For i = 0 To NumberOfColumnToAdd
                dg_display.TheDataGrid.Columns.Add(CStr(i + 4), CStr(i))
                m_intTableTotalColumns += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message(), "VentilationLevels::CreateNewGrid")
        End Try

    End Sub
    Protected Sub ChangeImages(GridData As GridProperties)
        Dim row As Integer = GridData.EditedCellRow
        Dim col As Integer = GridData.EditedCellColumn
        Dim StructModified As Boolean = False
        Dim state As FanCycleState
        Dim DeviceID As Int32

        Try
            ' The three action lists are cleared first, so a click outside the fan columns
            ' requests no cell updates.
            If m_objTableGridEventListObject(0).ActionColumns IsNot Nothing Then
                m_objTableGridEventListObject(0).ActionColumns.Clear()
            End If
            If m_objTableGridEventListObject(0).ActionRows IsNot Nothing Then
                m_objTableGridEventListObject(0).ActionRows.Clear()
            End If
            If DirectCast(m_objTableGridEventListObject(0).ActionData, List(Of Object)) IsNot Nothing Then
                DirectCast(m_objTableGridEventListObject(0).ActionData, List(Of Object)).Clear()
            End If
            ' Double-clicks on the capacity or chill column also pass this test. The lookup then
            ' throws before the list is touched, and the catch only logs it.
            If col >= START_EXH_COL Then
                DeviceID = m_listDevicesColumnsNumber(col)

                m_structLevelCompleteInfo = m_objListAllLevelsData(row)
                m_objListAllLevelsData.RemoveAt(row)
                StructModified = True
                state = m_structLevelCompleteInfo.DeviceCycleState(DeviceID)
                ' Steps to the next state, wrapping after Rotate. For example, Cycle (2) becomes
                ' Rotate (3), and Rotate becomes 4, which is reset to None.
                state += 1
                If state > FanCycleState.Rotate Then
                    state = FanCycleState.None
                End If

                m_structLevelCompleteInfo.DeviceCycleState(DeviceID) = state
                ' Recomputes capacity and chill range for the clicked level, which is the level
                ' held in m_structLevelCompleteInfo.
                SetLevelDevicesData()
                m_objListAllLevelsData.Insert(row, m_structLevelCompleteInfo)
                ' Asks the upper level to redraw three cells in the clicked row: the fan image,
                ' the total capacity and the chill range text.
                m_objTableGridEventListObject(0).ActionColumns.AddRange(New Integer() {col, AIR_CAPACITY_COLUMN, WIND_CHILL_COLUMN})
                m_objTableGridEventListObject(0).ActionRows.AddRange(New Integer() {row, row, row})
                DirectCast(m_objTableGridEventListObject(0).ActionData, List(Of Object)).AddRange(New Object() {PutImages(state), m_structLevelCompleteInfo.LevelTotalCapacity, m_structLevelCompleteInfo.LevelChillRangeMin.ToString & "-" & m_structLevelCompleteInfo.LevelChillRangeMax.ToString})
            End If
        Catch ex As Exception
            ' Puts the removed level back if a later step failed, so the list keeps 30 entries.
            If StructModified Then
                m_objListAllLevelsData.Insert(row, m_structLevelCompleteInfo)
            End If
            WriteErrorToFile("LevelOfVentilation", "ChangeImages", 0, m_intTableCommandID, "RowIndex:" & row.ToString & ", ColumnIndex:" & col.ToString & vbCrLf & ex.ToString, 0, False, "", False)
        End Try
    End Sub

    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim il As New Windows.Forms.ImageList
        Dim tt As New DataGridViewImageCell

        ' FanMode is used directly as the image index, so it follows the FanCycleState values 0 to
        ' 3.
        tt.Value = FanModeImages.Images(FanMode)
        Return tt
    End Function

    Protected Function UpdateChillrange(ByVal air_cap As Single, ByVal chill As Integer) As Single
        Dim wind_chill As Single

        ' Example: air_cap 2,000,000, house dimension 1000 and chill 28 give 2000 / 18.29 ≈
        ' 109.35, then ÷ 22.4 ≈ 4.882, then - 3.3333 ≈ 1.548, then ÷ 1.8 ≈ 0.86. The same inputs
        ' with chill 49 go below zero and are clamped to 0, so a larger chill argument yields a
        ' smaller result.
        wind_chill = CSng((((air_cap / m_sngHouseDimention / 18.29) / (chill / 1.25)) - 3.3333) / 1.8)
        If wind_chill < 0 Then
            wind_chill = 0
        End If

        Return wind_chill
    End Function

    Protected Overrides Sub SetVentPanelProperties()
        ' Adds one helper string per state, with keys built from the enum names, for example
        ' "PP_FanWorkingMode_Cycle". Strings are appended, so each call adds four more.
        For x As FanCycleState = FanCycleState.None To FanCycleState.Rotate
            m_structVentPanelProperties.CycleHelperStrings.Add(CStr(Language("PP_FanWorkingMode_" + x.ToString)))
        Next
        m_structVentPanelProperties.TunnelHelperString = CStr(Language("PP_TunnelLevel"))
        m_structVentPanelProperties.CapacityHelperString = CStr(Language("PP_CapacityUnit") & ": ")
        If CapacityUnit = CapcityUnits.CapacityCBM Then
            m_structVentPanelProperties.CapacityHelperString += "(M3/h)"
        Else
            m_structVentPanelProperties.CapacityHelperString += "(CFM)"
        End If
    End Sub

    ''' <summary>
    ''' Works on m_structLevelCompleteInfo. It resets the totals, then adds each fan's capacity from
    ''' CalculateDeviceAirCapacity.
    ''' </summary>
    Protected Sub SetLevelDevicesData()
        Dim AirCapacity As Single
        Dim state As FanCycleState
        Dim DeviceID As Int32
        Dim DeviceKey As String
        Dim DeviceNum As Int16

        m_structLevelCompleteInfo.LevelContainsDevicesInRotateMode = False
        m_structLevelCompleteInfo.LevelTotalRotatesCapacity = 0
        m_structLevelCompleteInfo.LevelTotalCapacity = 0
        m_structLevelCompleteInfo.LevelTotalDeviceInRotateMode = 0
        For i = 0 To m_listIntDevicesID.Count - 1
            DeviceID = m_listIntDevicesID(i)
            DeviceKey = m_objDevicesGroupsManager.GroupKeyName(DeviceID)
            DeviceNum = m_objDevicesGroupsManager.DeviceNumber(DeviceID)
            state = m_structLevelCompleteInfo.DeviceCycleState(DeviceID)
            AirCapacity = CalculateDeviceAirCapacity(DeviceID)
            m_structLevelCompleteInfo.LevelTotalCapacity += AirCapacity
            ' Rotate fans with a nonzero configured capacity are tallied separately. Their share
            ' of LevelTotalCapacity is 0 because CalculateDeviceAirCapacity returns 0 for Rotate.
            If ((state = FanCycleState.Rotate) And (CInt(m_objProgramSetup.FanCapacity(DeviceID)) <> 0)) Then
                m_structLevelCompleteInfo.LevelContainsDevicesInRotateMode = True
                m_structLevelCompleteInfo.LevelTotalRotatesCapacity += CInt(m_objProgramSetup.FanCapacity(DeviceID))
                m_structLevelCompleteInfo.LevelTotalDeviceInRotateMode += 1
            End If

        Next
        ' The total is passed through CapacityToTransmit before UpdateChillrange, and the result
        ' through DiffToView, for the MIN_CHILL and MAX_CHILL ends.
        If m_structLevelCompleteInfo.IsTunnelLevel Then
            m_structLevelCompleteInfo.LevelChillRangeMin = DiffToView(UpdateChillrange(CapacityToTransmit(m_structLevelCompleteInfo.LevelTotalCapacity), MIN_CHILL))
            m_structLevelCompleteInfo.LevelChillRangeMax = DiffToView(UpdateChillrange(CapacityToTransmit(m_structLevelCompleteInfo.LevelTotalCapacity), MAX_CHILL))
        End If

    End Sub
    ''' <summary>
    ''' Takes Object, so member access is late-bound. It averages the rotate capacity per rotating
    ''' fan and scales it by on time. For example, 20000 over 2 fans with on 30 and off 90 and no
    ''' cycle time gives 10000 × 30 / 120 = 2500.
    ''' </summary>
    Protected Sub SetLevelTotalCapacityForRotate(ByRef LevelCompleteInfo As Object)
        Dim CapacityPerDevice As Single

        CapacityPerDevice = LevelCompleteInfo.LevelTotalRotatesCapacity / LevelCompleteInfo.LevelTotalDeviceInRotateMode

        If m_intCycleTime = 0 Then
            If (LevelCompleteInfo.LevelOnSeconds) + (LevelCompleteInfo.LevelOffSeconds) <> 0 Then
                LevelCompleteInfo.LevelTotalRotatesCapacity = CapacityPerDevice * (LevelCompleteInfo.LevelOnSeconds / (LevelCompleteInfo.LevelOnSeconds + LevelCompleteInfo.LevelOffSeconds))
            Else
                LevelCompleteInfo.LevelTotalRotatesCapacity = 0
            End If
        Else
            LevelCompleteInfo.LevelTotalRotatesCapacity = CapacityPerDevice * (LevelCompleteInfo.LevelOnSeconds / m_intCycleTime)
        End If
    End Sub
    Protected Function CalculateDeviceAirCapacity(ByVal DeviceID As Integer) As Integer
        Dim AirCapacity As Integer

        ' Starts from the fan's configured capacity. Continues keeps it in full, Cycle scales it
        ' by on time, and Rotate and None contribute 0.
        AirCapacity = CInt(m_objProgramSetup.FanCapacity(DeviceID))
        Select Case m_structLevelCompleteInfo.DeviceCycleState(DeviceID)
            Case FanCycleState.Continues
            Case FanCycleState.Cycle
                ' With no cycle time the fraction is on / (on + off). For example, capacity 10000
                ' with on 45 and off 75 gives 3750. Otherwise the fraction is on / cycle time, so
                ' on 45 with cycle 120 also gives 3750. The product is converted back to Integer.
                If m_intCycleTime = 0 Then
                    If (m_structLevelCompleteInfo.LevelOnSeconds + m_structLevelCompleteInfo.LevelOffSeconds) = 0 Then
                        'return zero, it means that level capacity not added
                        AirCapacity = 0
                    Else
                        AirCapacity *= (m_structLevelCompleteInfo.LevelOnSeconds / (m_structLevelCompleteInfo.LevelOnSeconds + m_structLevelCompleteInfo.LevelOffSeconds))
                    End If
                Else
                    AirCapacity *= (m_structLevelCompleteInfo.LevelOnSeconds / m_intCycleTime)
                End If
            Case FanCycleState.Rotate
                AirCapacity = 0
            Case FanCycleState.None
                'fans list in calculations, but it's considered as Zero
                AirCapacity = 0
        End Select
        Return AirCapacity
    End Function
    Private Function ByWeight() As Boolean
        Return (m_objProgramSetup.LevelControl = DalnoMex.LevelControl.ByWeight)
    End Function

#Region "Devices Columns Painting"

    ''' <summary>
    ''' Looks up the fan in a grid column and reports its group: TUNNEL for the "TunnelFan" group
    ''' and EXHAUST for any other group.
    ''' </summary>
    Private Function DeviceIS(ByVal Column As Short) As Short
        'Exhaust = 0, Tunnel = 1 , Noexist = -1
        Dim DeviceID As Integer
        If Not m_listDevicesColumnsNumber.ContainsKey(Column) Then
            Return DEVICe_NOT_EXIST
        End If

        DeviceID = m_listDevicesColumnsNumber(Column)
        If m_objDevicesGroupsManager.GroupKeyName(DeviceID) = "TunnelFan" Then
            Return TUNNEL
        End If
        Return EXHAUST
    End Function
    Private Sub PaintDevicesColumns(ByRef dg_display As datagridDisplay)
        Dim DeviceID As Integer
        Dim ColumnID As Short
        Dim ColumnDeviceType As Short

        Try
            ' Visits fan columns in ascending column order and colours each header from
            ' DEVICE_COLUMN_COLOR, using the type DeviceIS returns.
            For i As Integer = 0 To m_listDevicesColumnsNumber.Count - 1
                ColumnID = m_listDevicesColumnsNumber.Keys(i)
                DeviceID = m_listDevicesColumnsNumber(ColumnID)
                ColumnDeviceType = DeviceIS(ColumnID)
                dg_display.TheDataGrid.Columns(ColumnID).HeaderCell.Style.BackColor = DEVICE_COLUMN_COLOR(ColumnDeviceType)
            Next
        Catch ex As Exception
            WriteErrorToFile("LevelsOfVentilation", "PaintDevicesColumns", m_intControllerID, m_intTableCommandID, "While Showing Tunnel Tunnels" & vbCrLf & ex.ToString, 0, False, "", False)
        End Try

    End Sub
#End Region

End Class
