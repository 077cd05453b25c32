' Edits a table of ventilation levels; InitializeTable sets the count to 30. Each level holds a
' temperature difference, on and off seconds, and a mode plus variable percentage for every
' installed exhaust and tunnel relay fan. InitializeTable collects the fan IDs, exhaust first and
' then tunnel, and sizes the data block. CopyDataForReceiveVer2 reads the block into one
' structLevelData per level, computes each level's capacity and chill range, and then
' SetRowsAndCols lays out the columns that PrepareGridForDisplay builds. Grid edits come back
' through ValueValidation and UpdateStruct, a click on a fan cell steps its mode in ChangeImages,
' and CopyDataForTransmitVer2 writes the levels back in the same field order. The capacity helpers
' read the shared working level m_structLevelCompleteInfo, so callers assign the level to it
' first.
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class LevelsOfVentilationNew
Inherits cPlatinumProTable

#Region "Variables Region"
    ''' <summary>
    ''' Fan mode within a level. The values 0 to 3 also index FanModeImages, and ChangeImages steps
    ''' through them in order, wrapping from Rotate back to None.
    ''' </summary>
    Public Enum FanCycleState As Byte
        None = 0
        Continues
        Cycle
        [Rotate]
    End Enum

    ''' <summary>
    ''' One fan's setting within a level. Entries are looked up by DeviceID, not by position.
    ''' </summary>
    Public Structure structFanCycleStateData
        Public DeviceID As Integer
        Public CycleState As FanCycleState
        Public VarPercentage As Byte

        ''' <summary>
        ''' A new entry starts in mode None, and VarPercentage keeps the structure default of 0.
        ''' </summary>
        Public Sub New(ByVal _DeviceID As Integer)
            DeviceID = _DeviceID
            CycleState = FanCycleState.None
        End Sub
    End Structure

    ''' <summary>
    ''' The per-level block exchanged with the controller. InitializeTable measures its size once
    ''' for each level.
    ''' </summary>
    Public Structure structControllerLevelData
        Public mFansCycleStateInfo As structFanCycleStateData()
        Public mLevelDiffTemperature As Single
        Public mLevelOnSeconds As Short
        Public mLevelOffSeconds As Short

        ''' <summary>
        ''' Creates one entry per installed fan ID, in the given order, all in mode None.
        ''' CopyDataForTransmitVer2 writes the fans in this same order.
        ''' </summary>
        Public Sub New(ByVal InstalledFansIDs As List(Of Integer))
            Dim workFansIDs As List(Of structFanCycleStateData) = New List(Of structFanCycleStateData)
            Dim workItem As structFanCycleStateData
            For Each fanID In InstalledFansIDs
                workItem = New structFanCycleStateData(fanID)
                workFansIDs.Add(workItem)
            Next
            mFansCycleStateInfo = workFansIDs.ToArray
        End Sub

        Public Sub SetFanCycleState(ByVal FanDeviceID As Integer, ByVal CycleState As FanCycleState, Optional ByVal VarPercentage As Byte = 0)
            ' The position is found through the copied list and the write goes through the array
            ' index. The entries are structures, so fanData is only a copy of the stored one.
            Dim fanData As structFanCycleStateData = mFansCycleStateInfo.FirstOrDefault(Function(x) x.DeviceID = FanDeviceID)
            Dim index As Short = FansCycleStateInfo.IndexOf(fanData)
            fanData.CycleState = CycleState
            mFansCycleStateInfo(index).CycleState = CycleState
            mFansCycleStateInfo(index).VarPercentage = VarPercentage
        End Sub

        ''' <summary>
        ''' Returns a new list of copies of the structure entries, so changing a list item never
        ''' reaches mFansCycleStateInfo. Use SetFanCycleState to change a fan.
        ''' </summary>
        Public ReadOnly Property FansCycleStateInfo As List(Of structFanCycleStateData)
            Get
                Return New List(Of structFanCycleStateData)(mFansCycleStateInfo)
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Working record for one level. It holds the controller block plus values derived by
    ''' SetLevelDevicesData, the level's 1-based number and its tunnel flag.
    ''' </summary>
    Protected Class structLevelData
        Implements IDisposable
        Public ControllerData As structControllerLevelData
        ''' <summary>
        ''' These three properties read and write the fields of the ControllerData field in place,
        ''' so edits made through them are what gets transmitted.
        ''' </summary>
        Public Property LevelOnSeconds As Short
            Get
                Return ControllerData.mLevelOnSeconds
            End Get
            Set(ByVal value As Short)
                ControllerData.mLevelOnSeconds = value
            End Set
        End Property

        Public Property LevelOffSeconds As Short
            Get
                Return ControllerData.mLevelOffSeconds
            End Get
            Set(ByVal value As Short)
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
        ''' The fields from here to LevelChillRangeMax are derived in SetLevelDevicesData from the
        ''' fan modes. None of them is part of the controller block.
        ''' </summary>
        Public LevelContainsDevicesInRotateMode As Boolean
        Public LevelTotalRotatesCapacity As Single
        Public LevelTotalCapacity As Single
        Public LevelTotalDeviceInRotateMode As Integer
        Public LevelChillRangeMin As Single
        Public LevelChillRangeMax As Single
        Public IsTunnelLevel As Boolean
        Public LevelNumber As Short
        Public MDTPressForLevel As Byte
        ''' <summary>
        ''' This is the default property, so m_structLevelCompleteInfo(DeviceID) returns this
        ''' percentage. An ID with no entry yields 0 from the default structure.
        ''' </summary>
        Default Public ReadOnly Property VarPercentage(ByVal DeviceID As Integer) As Byte
            Get
                Return ControllerData.FansCycleStateInfo.FirstOrDefault(Function(x) x.DeviceID = DeviceID).VarPercentage
            End Get
        End Property

        ''' <summary>
        ''' Reading an ID with no entry gives None. The setter changes only the mode and passes the
        ''' fan's current VarPercentage back unchanged.
        ''' </summary>
        Public Property DeviceCycleState(ByVal DeviceID As Integer) As FanCycleState
            Get
                Return ControllerData.FansCycleStateInfo.FirstOrDefault(Function(f) f.DeviceID = DeviceID).CycleState
            End Get
            Set(ByVal value As FanCycleState)
                ControllerData.SetFanCycleState(DeviceID, value, VarPercentage(DeviceID))
            End Set
        End Property

        Public Sub New(ByVal DevicesExist As List(Of Integer))
            ControllerData = New structControllerLevelData(DevicesExist)
        End Sub

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Dispose pattern: the controller block is handed to DisposeObject only on the first
            ' call made with disposing True.
            If Not Me.disposedValue Then
                If disposing Then
                    DisposeObject(Me.ControllerData)
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
#End Region

#Region "Consts Region"
    ''' <summary>
    ''' Upper bounds for the On and Off seconds columns in ValueValidation. ValidateOnOFF uses 0 as
    ''' the lower bound.
    ''' </summary>
    Private Const ON_MAX_VAL As Short = 999
    Private Const OFF_MAX_VAL As Short = 9999
    ''' <summary>
    ''' Chill values passed to UpdateChillrange for the low and high ends of a tunnel level's chill
    ''' range.
    ''' </summary>
    Protected Const MIN_CHILL As Integer = 28
    Private Const MAX_CHILL As Integer = 49
#End Region

#Region "Read-Only Region"

    ''' <summary>
    ''' Fixed grid positions of the only columns that ValueValidation checks.
    ''' </summary>
    Private Const DIFF_COLUMN As Byte = 1
    Private Const ON_COLUMN As Byte = 2
    Private Const OFF_COLUMN As Byte = 3


    ''' <summary>
    ''' Return values of DeviceIS. EXHAUST and TUNNEL also index DEVICE_COLUMN_COLOR.
    ''' </summary>
    Private Const EXHAUST As Short = 0
    Private Const TUNNEL As Short = 1
    Private Const DEVICe_NOT_EXIST As Short = -1

    Private EXHAUST_COLOR As Color = Color.LightSeaGreen
    Private TUNNEL_COLOR As Color = Color.LightSalmon
    Private DEVICE_COLUMN_COLOR() As Color = {EXHAUST_COLOR, TUNNEL_COLOR}

#End Region

#Region "Static Class Variables Region"
    ''' <summary>
    ''' Last column of each block, used for divider lines: fixed columns, exhaust fans and all fans.
    ''' SetRowsAndCols computes them.
    ''' </summary>
    Dim seperator1 As Integer
    Dim seperator2 As Integer
    Dim seperator3 As Integer

    ''' <summary>
    ''' Start with level, diff, on and off in columns 0 to 3. SetRowsAndCols shifts these values
    ''' when columns are hidden.
    ''' </summary>
    Protected START_EXH_COL As Byte = 4
    Protected AIR_CAPACITY_COLUMN As Byte = 5
    Protected WIND_CHILL_COLUMN As Byte = 6

    ''' <summary>
    ''' Mode icons loaded in the constructor. PutImages indexes this list by the FanCycleState
    ''' value.
    ''' </summary>
    Protected FanModeImages As New ImageList
#End Region

#Region "Class Variables Region"
    ''' <summary>
    ''' One entry per level, and grid row i shows entry i. CopyDataForReceiveVer2 fills it and
    ''' CopyDataForTransmitVer2 sends it.
    ''' </summary>
    Protected m_objListAllLevelsData As New List(Of structLevelData)
    ''' <summary>
    ''' Shared working level read by SetLevelDevicesData and CalculateDeviceAirCapacity.
    ''' </summary>
    Protected m_structLevelCompleteInfo As structLevelData
    Protected m_intCycleTime As Integer
    Protected m_sngHouseDimention As Single
    Protected m_tunnelTemp As Single
    ''' <summary>
    ''' Installed fan IDs, exhaust before tunnel. This order fixes the order of each level's fan
    ''' records and each fan's grid column.
    ''' </summary>
    Protected m_listIntDevicesID As New List(Of Integer)
    ''' <summary>
    ''' Reference kept from RegisterForGridEvents. ChangeImages fills entry 0 with the cells the
    ''' form should refresh.
    ''' </summary>
    Protected m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)
    ''' <summary>
    ''' SetRowsAndCols clears this when a cycle time is set, which drops the Off column.
    ''' </summary>
    Private m_boolIsOffColumnDisplayed As Boolean = True
    ''' <summary>
    ''' Maps a grid column number to the device ID shown in it. SetRowsAndCols builds it.
    ''' </summary>
    Private m_listDevicesColumnsNumber As SortedList(Of Short, Integer) = New SortedList(Of Short, Integer)
    Private m_objJalberaDrive As Object
    Private m_objSpeedFanLevels As Object
    ''' <summary>
    ''' Level count. InitializeTable sets it to 30 before the size calculation and before any
    ''' receive.
    ''' </summary>
    Private MAX_LEVEL_NEW As Byte

    Dim RotateGotValue As Integer, CheckRotate As Integer, TotalFans As Integer

#End Region

#Region "Public Functions Region"
    Public Sub New()
        _ShowColumnsHeader = True
        enable_send_to = True
        ''set the images
        m_intRecordSize = 16
        ' Icons Vent1 to Vent4 are loaded in mode order. A file that fails to load is skipped, so
        ' the list holds fewer images and later modes fall on lower indexes.
        For fan_mode As Short = 1 To 4
            Try
                FanModeImages.Images.Add(New Icon(SkinFolder & "\CommonIcons\Vent" & fan_mode.ToString & ".ico"))
            Catch ex As Exception
            End Try
        Next

        ' Provisional value. SetRowsAndCols recomputes it once the layout is known.
        seperator1 = START_EXH_COL - 1
        m_boolShowVentPanel = True
        m_boolShowUpLabel = True
        m_intTableCommandID = 153 'Levels of Ventilation
        m_intRecordSize = 2

    End Sub
    ''' <summary>
    ''' Routes cell clicks to ChangeImages. The column, row and data lists start with placeholders
    ''' that ChangeImages clears and refills with the cells to update.
    ''' </summary>
    Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As System.Collections.Generic.List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Dim eventObject As New TableGridEventsHandlerDefinition
        eventObject.GridEvent = DataGridViewEvents.CellClick
        eventObject.EventHandler = AddressOf ChangeImages
        eventObject.PerformActionInUpperLevel = True
        eventObject.ActionToPerform = ActionToPerformInUpperLevel.AddNewRowToGridInForm_05
        eventObject.ActionColumns = New List(Of Integer)(New Integer() {1})
        eventObject.ActionRows = New List(Of Integer)(New Integer() {1})
        eventObject.ActionData = New List(Of Object)(New Object() {1})
        ' The shared list is kept so ChangeImages can fill in its results later.
        m_objTableGridEventListObject = TableGridEventListObject
        TableGridEventListObject.Add(eventObject)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A related object missing by type name leaves its field Nothing.
        ' CalculateDeviceAirCapacity uses both late-bound for JalberaDrive cards.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "JalberaDrive"
                    m_objJalberaDrive = _RelatedObjects(i)
                Case "SpeedFanLevels"
                    m_objSpeedFanLevels = _RelatedObjects(i)
            End Select
        Next

        ' Must be set before the size sum below and before CopyDataForReceiveVer2 loops over the
        ' levels.
        MAX_LEVEL_NEW = 30

        m_structVentPanelProperties.ShowCycleHelpers.AddRange(New Boolean() {True, True, True, True})
        m_structVentPanelProperties.ShowCapacityHelper = True

        m_strUpperInfoLabelText = Language("PP_VentLevels_Msg")

        m_listIntDevicesID.Clear()
        m_objListAllLevelsData.Clear()

        '    'Fans Inserted To exhaust In Controller
        m_listIntDevicesID.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("ExhaustFan", TypeOfIO.Relay, True))
        m_listIntDevicesID.AddRange(m_objDevicesGroupsManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Relay, True))

        TotalFans = m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", TypeOfIO.Relay) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("TunnelFan", TypeOfIO.Relay)

        Me.SetVentPanelProperties()

        ' Temporary level built only so sizeof measures a block with the current fan count. It is
        ' disposed at the end of this method.
        m_structLevelCompleteInfo = New structLevelData(m_listIntDevicesID)

        ' Total size is cycle time, house dimension and tunnel temperature, followed by one
        ' controller block per level. This is the same order CopyDataForReceiveVer2 reads.
        Me.m_intTotalTableDataSize = sizeof(Me.m_intCycleTime)

        Me.m_intTotalTableDataSize += sizeof(m_sngHouseDimention)

        Me.m_intTotalTableDataSize += sizeof(m_tunnelTemp)

        Me.m_intTotalTableDataSize += (MAX_LEVEL_NEW * sizeof(m_structLevelCompleteInfo.ControllerData))

        DisposeObject(m_structLevelCompleteInfo)
    End Sub

    Protected Overrides Sub CopyDataForReceive()
        ' Only table versions 2 and 66 are decoded. Any other version leaves the level list
        ' unchanged.
        Select Case Me.Table_Version
            Case 2, 66
                CopyDataForReceiveVer2()
        End Select
    End Sub

    Protected Sub CopyDataForReceiveVer2()
        Try
            Dim level_num As Integer, m_objFanID As Integer
            Dim m_objFanCycleState As FanCycleState
            Dim m_objVarPer As Byte

            Dim i As Integer = 1
            ' Reads the three header fields first, then 30 blocks of diff, on, off and per-fan
            ' records. The index i carries the buffer position from one read to the next.
            ElementConverterA(conv_buf, m_intCycleTime, DataDirection.Receive, i)

            ElementConverterA(conv_buf, m_sngHouseDimention, DataDirection.Receive, i)
            ElementConverterA(conv_buf, m_tunnelTemp, DataDirection.Receive, i)


            For level_num = 1 To MAX_LEVEL_NEW
                ' A new object is needed for each level because each one is kept in the list.
                ' Reusing one object would make every entry the same level.
                m_structLevelCompleteInfo = New structLevelData(m_listIntDevicesID)
                m_structLevelCompleteInfo.LevelNumber = level_num

                With m_structLevelCompleteInfo
                    ElementConverterA(conv_buf, .LevelDiffTemperature, DataDirection.Receive, i)
                    ElementConverterA(conv_buf, .LevelOnSeconds, DataDirection.Receive, i)
                    ElementConverterA(conv_buf, .LevelOffSeconds, DataDirection.Receive, i)

                    ' The diff is stored in its DiffToView form, which is what the grid shows.
                    m_structLevelCompleteInfo.LevelDiffTemperature = Me.DiffToView(m_structLevelCompleteInfo.LevelDiffTemperature)
                    ' Levels from FirstTunnelLevel on are tunnel levels. When FirstTunnelLevel is
                    ' 0, every level from 1 to 30 is marked as tunnel.
                    m_structLevelCompleteInfo.IsTunnelLevel = CBool(IIf(level_num >= m_objProgramSetup.FirstTunnelLevel, True, False))

                    ' Reads one record per installed fan. Each record is placed by the fan ID it
                    ' carries, not by its position.
                    For FanID As Integer = 0 To m_listIntDevicesID.Count - 1
                        ElementConverterA(conv_buf, m_objFanID, DataDirection.Receive, i)
                        ElementConverterA(conv_buf, m_objFanCycleState, DataDirection.Receive, i)
                        ElementConverterA(conv_buf, m_objVarPer, DataDirection.Receive, i)

                        Dim strName As String = m_objDevicesGroupsManager.GroupKeyName(m_objFanID)
                        Debug.WriteLine("{0}=>{1}", m_objFanID, strName)

                        m_structLevelCompleteInfo.ControllerData.SetFanCycleState(m_objFanID, m_objFanCycleState, m_objVarPer)
                    Next

                    ' m_structLevelCompleteInfo is this level here, so its totals and chill range
                    ' are computed before it is stored.
                    SetLevelDevicesData()
                    m_objListAllLevelsData.Add(m_structLevelCompleteInfo)
                End With
            Next

            ' The layout depends on m_intCycleTime, which was received above, so it must run after
            ' the reads.
            SetRowsAndCols()

        Catch ex As Exception
            ' On failure the levels already added stay in the list.
            WriteErrorToFile("LevelOfVentilation", "CopyDataForReceive", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub CopyDataForTransmit()
        Select Case Me.Table_Version
            Case 2, 66
                CopyDataForTransmitVer2()
        End Select
    End Sub

    ''' <summary>
    ''' Writes the same sequence that receive reads: header fields, then for each level its diff, on
    ''' and off values and each fan's ID, mode and percentage in installed order.
    ''' </summary>
    Protected Sub CopyDataForTransmitVer2()
        Dim i As Integer = 1
        Try

            ElementConverterB(m_intCycleTime, i)
            ElementConverterB(m_sngHouseDimention, i)
            ElementConverterB(m_tunnelTemp, i)

            Dim fanInfo As structFanCycleStateData

            For Each level_data In m_objListAllLevelsData
                With level_data
                    ElementConverterA(conv_buf, .LevelDiffTemperature, DataDirection.Transmit, i)
                    ElementConverterA(conv_buf, .LevelOnSeconds, DataDirection.Transmit, i)
                    ElementConverterA(conv_buf, .LevelOffSeconds, DataDirection.Transmit, i)
                    ' The loop count is the length of the fan array.
                    For fan_id = 0 To (From info In level_data.ControllerData.mFansCycleStateInfo).Count - 1
                        fanInfo = level_data.ControllerData.mFansCycleStateInfo(fan_id)
                        ElementConverterA(conv_buf, fanInfo.DeviceID, DataDirection.Transmit, i)
                        ElementConverterA(conv_buf, fanInfo.CycleState, DataDirection.Transmit, i)
                        ElementConverterA(conv_buf, fanInfo.VarPercentage, DataDirection.Transmit, i)
                    Next
                End With
            Next

        Catch ex As Exception
            WriteErrorToFile("LevelOfVentilation", "CopyDataForTransmit", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the fan, capacity and chill columns to the base grid and fills them from the level
    ''' list, using the layout SetRowsAndCols computed.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim columns, i, z As Integer, s As Integer = 1, o As Integer = 1
        dg_display.TheDataGrid.Visible = False

        ' With s and o at 1, this is the fan count plus 1. The callee loops inclusively, so it
        ' adds one column per fan plus two, for example 5 fans give 7 columns.
        Dim num_of_cols_to_add As Integer = (m_listIntDevicesID.Count + s + o) - 1
        Me.AddImageAndCalculatedDataCellsToGrid(dg_display, num_of_cols_to_add)

        dg_display.TheDataGrid.Refresh()
        dg_display.TheDataGrid.Columns(0).ReadOnly = True 'ALWAYS READONLY
        dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).ReadOnly = True
        dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).ReadOnly = True

        For columns = 1 To START_EXH_COL - 1
            dg_display.set_ColumnAlignment(columns, DataGridViewContentAlignment.MiddleCenter)
        Next


        dg_display.set_ColumnFormat(1, "{0:0.0}")
        dg_display.set_ColumnSpecialPresentation(1, "55.5", Column_Special_Presentation.OnOffSecondsCell)
        dg_display.set_ColumnSpecialPresentation(2, "999", Column_Special_Presentation.OnOffSecondsCell)
        dg_display.set_ColumnSpecialPresentation(3, "9999", Column_Special_Presentation.OnOffSecondsCell)

        '*****************************************************************************************
        'Set the Headers
        '*****************************************************************************************
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Level")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_P_Venets_Levels2")
        dg_display.TheDataGrid.Columns(0).Frozen = True

        dg_display.TheDataGrid.Columns(1).Frozen = True
        ' On and Off exist only when levels are not by weight, and Off also needs
        ' m_boolIsOffColumnDisplayed.
        If Not Me.ByWeight Then
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_ONN")
            dg_display.TheDataGrid.Columns(2).Frozen = True
            If m_boolIsOffColumnDisplayed Then
                dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_P_Venets_Levels9")
                dg_display.TheDataGrid.Columns(3).Frozen = True
            End If
        End If

        dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).HeaderText = Language("AirCapacity")
        dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).HeaderText = Language("ChillRange")

        ' Walks the fan columns from START_EXH_COL and gets each column's device ID from
        ' m_listDevicesColumnsNumber.
        Dim FirstFanColumnNumber As Integer = START_EXH_COL
        For columns = 0 To m_listIntDevicesID.Count - 1
            Dim TempCol As Integer = m_listDevicesColumnsNumber(FirstFanColumnNumber)
            Dim TypeStr As String = Language("LevelOfVent_E")
            If Me.DeviceIS(FirstFanColumnNumber) = TUNNEL Then TypeStr = Language("LevelOfVent_T")
            dg_display.TheDataGrid.Columns(FirstFanColumnNumber).HeaderText = TypeStr & m_objDevicesGroupsManager.DeviceNumber(TempCol)
            dg_display.set_ColumnAlignment(FirstFanColumnNumber, DataGridViewContentAlignment.MiddleCenter)
            ' For each row, sets this fan's mode icon. The capacity (truncated with Fix) and chill
            ' range cells get the same values again for every fan column.
            For i = 0 To m_intTableTotalRows - 1
                m_structLevelCompleteInfo = m_objListAllLevelsData(i)
                dg_display.TheDataGrid.Rows(i).Cells(FirstFanColumnNumber) = PutImages(m_structLevelCompleteInfo.DeviceCycleState(TempCol))
                dg_display.TheDataGrid.Rows(i).Cells(AIR_CAPACITY_COLUMN).Value = Fix(m_structLevelCompleteInfo.LevelTotalCapacity)
                dg_display.TheDataGrid.Rows(i).Cells(WIND_CHILL_COLUMN).Value = m_structLevelCompleteInfo.LevelChillRangeMin.ToString & "-" & m_structLevelCompleteInfo.LevelChillRangeMax.ToString
                ' Row colors and the tunnel helper apply only when a first tunnel level is set.
                If m_objProgramSetup.FirstTunnelLevel > 0 Then
                    m_structVentPanelProperties.ShowTunnelHelper = True
                    If m_structLevelCompleteInfo.IsTunnelLevel Then
                        dg_display.TheDataGrid.Rows(i).HeaderCell.Style.BackColor = Color.LightSalmon
                    Else
                        dg_display.TheDataGrid.Rows(i).HeaderCell.Style.BackColor = Color.LightSeaGreen
                    End If
                End If
            Next

            FirstFanColumnNumber += 1
        Next

        ' Level n is row n-1. The first tunnel level's diff cell shows dashes for memory versions
        ' 1 to 9 and the tunnel temperature otherwise. For other memory versions, later rows show
        ' dashes when chill is enabled.
        If m_objProgramSetup.FirstTunnelLevel > 0 Then

            Select Case m_intMemoryVersion
                Case 1 To 9
                    dg_display.TheDataGrid.Rows(m_objProgramSetup.FirstTunnelLevel - 1).Cells(1).Value = "-----"
                Case 10 To 19
                    dg_display.TheDataGrid.Rows(m_objProgramSetup.FirstTunnelLevel - 1).Cells(1).Value = TempToView(Me.m_tunnelTemp)
                Case Else
                    dg_display.TheDataGrid.Rows(m_objProgramSetup.FirstTunnelLevel - 1).Cells(1).Value = TempToView(Me.m_tunnelTemp)
                    For i = m_objProgramSetup.FirstTunnelLevel To m_intTableTotalRows - 1
                        If m_objProgramSetup.EnableChill Then
                            dg_display.TheDataGrid.Rows(i).Cells(1).Value = "-----"
                        Else
                            dg_display.TheDataGrid.Rows(i).Cells(1).Value = m_objListAllLevelsData(i).LevelDiffTemperature
                        End If
                    Next
            End Select

        Else
            ' With no tunnel level the loop starts at row 0, so every row shows dashes when chill
            ' is enabled and its diff otherwise.
            For i = m_objProgramSetup.FirstTunnelLevel To m_intTableTotalRows - 1
                If m_objProgramSetup.EnableChill Then
                    dg_display.TheDataGrid.Rows(i).Cells(1).Value = "-----"
                Else
                    dg_display.TheDataGrid.Rows(i).Cells(1).Value = m_objListAllLevelsData(i).LevelDiffTemperature
                End If
            Next
        End If
        dg_display.set_ColumnFormat(1, "{0:0.0}")

        dg_display.TheDataGrid.Visible = True
        ' Dividers close the fixed columns, the exhaust fans and all fans. The last two are drawn
        ' only when the first fan column holds an exhaust fan.
        Me.PaintDevicesColumns(dg_display)
        dg_display.TheDataGrid.Columns(seperator1).DividerWidth = 4
        If DeviceIS(START_EXH_COL) = EXHAUST Then
            dg_display.TheDataGrid.Columns(seperator2).DividerWidth = 4
            dg_display.TheDataGrid.Columns(seperator3).DividerWidth = 4
        End If
        Return True
    End Function

    ''' <summary>
    ''' Left empty. SetRowsAndCols does the layout after receive.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Private Sub SetRowsAndCols()
        ' Columns 0 to 3 are level, diff, on and off, and fan columns follow them.
        m_intTableTotalRows = MAX_LEVEL_NEW
        m_intTableTotalColumns = 4

        ' By weight hides On and Off, moving the fans from column 4 to 2. A cycle time hides only
        ' Off, moving them to 3. START_EXH_COL is changed in place, not reset to 4.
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

        ' Example with On and Off shown, 3 exhaust and 2 tunnel fans: START_EXH_COL 4, seperator1
        ' 3, seperator2 6, seperator3 8, capacity column 9, chill column 10.
        seperator1 = START_EXH_COL - 1
        seperator2 = seperator1 + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", TypeOfIO.Relay)
        seperator3 = CShort(START_EXH_COL + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("ExhaustFan", TypeOfIO.Relay)) + m_objDevicesGroupsManager.NumberOfDevicesConnectedInGroup("TunnelFan", TypeOfIO.Relay) - 1

        AIR_CAPACITY_COLUMN = seperator3 + 1
        WIND_CHILL_COLUMN = AIR_CAPACITY_COLUMN + 1

        Dim FirstFanColumnNumber As Short = START_EXH_COL
        ' Fan i of m_listIntDevicesID gets column START_EXH_COL + i.
        For i = 0 To m_listIntDevicesID.Count - 1
            Debug.WriteLine("BBB=>" & m_objDevicesGroupsManager.GroupKeyName(m_listIntDevicesID(i)))
            m_listDevicesColumnsNumber.Add(START_EXH_COL + i, m_listIntDevicesID(i))
        Next

    End Sub

    ''' <summary>
    ''' One row per level: column 0 holds the 1-based level number, and On and Off are added only
    ''' when shown. The validators restore rejected cells from help_array.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim level_num As Integer, level_data As Object

        For level_num = 0 To m_intTableTotalRows - 1
            level_data = m_objListAllLevelsData.Item(level_num)

            dg_table.AddData(level_num + 1, level_num, 0)
            dg_table.AddData(level_data.LevelDiffTemperature, level_num, 1)

            If Not ByWeight() Then
                dg_table.AddData(level_data.LevelOnSeconds, level_num, 2)
                If m_boolIsOffColumnDisplayed Then dg_table.AddData(level_data.LevelOffSeconds, level_num, 3)
            End If
        Next


        Me.UpdateHelpArray(dg_table)
    End Sub

    ''' <summary>
    ''' Copies edited values back into each level. The entry is removed and reinserted at the same
    ''' index, and if a conversion throws it is put back before rethrowing, so the list stays in row
    ''' order.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        For level_num = 0 To m_intTableTotalRows - 1
            Try
                m_structLevelCompleteInfo = m_objListAllLevelsData(level_num)
                m_objListAllLevelsData.RemoveAt(level_num)
                ' A non-numeric diff leaves the stored value unchanged. An accepted one is stored
                ' through DiffToTransmit for CopyDataForTransmitVer2.
                If IsNumeric(dg_table(level_num, 1)) Then m_structLevelCompleteInfo.LevelDiffTemperature = Me.DiffToTransmit(CSng(dg_table(level_num, 1)))
                If Not ByWeight() Then
                    m_structLevelCompleteInfo.LevelOnSeconds = CShort(dg_table(level_num, 2))

                    If m_boolIsOffColumnDisplayed Then
                        ' An empty Off cell keeps the old Off value.
                        If dg_table(level_num, 3) IsNot DBNull.Value Then
                            m_structLevelCompleteInfo.LevelOffSeconds = CShort(dg_table(level_num, 3))
                        End If
                    End If
                End If


                m_objListAllLevelsData.Insert(level_num, m_structLevelCompleteInfo)
            Catch ex As Exception
                If Not m_objListAllLevelsData.Contains(m_structLevelCompleteInfo) Then m_objListAllLevelsData.Insert(level_num, m_structLevelCompleteInfo)
                Throw
            End Try
        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min_val As Object = 0, max_val As Object = 0, tmp As Object = dg_table(row_num, col_num)


        ' Only the diff, On and Off columns are validated here. Clicks on fan columns go to
        ' ChangeImages instead.
        If Not (New Short() {DIFF_COLUMN, ON_COLUMN, OFF_COLUMN}).Contains(CShort(col_num)) Then Return

        Try
            If GeneralValidationOK(row_num, col_num, dg_table) = False Then Exit Sub

            Select Case col_num
                Case DIFF_COLUMN
                    ValidateDIFF(row_num, col_num, dg_table)
                    Exit Sub
                Case ON_COLUMN, OFF_COLUMN
                    max_val = ON_MAX_VAL
                    If col_num = OFF_COLUMN Then max_val = OFF_MAX_VAL
                    ValidateOnOFF(row_num, col_num, dg_table, max_val)

                    ' An accepted On value is also written straight into the level, ahead of
                    ' UpdateStruct.
                    If col_num = ON_COLUMN Then m_objListAllLevelsData(row_num).LevelOnSeconds = dg_table(row_num, col_num)
                    Exit Sub
            End Select


        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::ValueValidationVer1")
        End Try
    End Sub

    Private Sub ValidateDIFF(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0, max_val As Object = 0, tmp As Object = dg_table(row_num, col_num)

        ' Lower bound of the diff. Without tunnel levels it is the previous row's value, and 0 for
        ' row 0. With tunnel levels it is the highest earlier value in the row's own block, and 0
        ' for row FirstTunnelLevel. For example, with FirstTunnelLevel 5, row 7 needs at least the
        ' larger of rows 5 and 6.
        If m_objProgramSetup.FirstTunnelLevel = 0 Or row_num = 0 Then
            If row_num = 0 Then
                min_val = 0
            Else
                min_val = dg_table(row_num - 1, col_num)
            End If
        Else
            Dim i As Byte
            If row_num < m_objProgramSetup.FirstTunnelLevel - 1 Then
                min_val = dg_table(0, col_num)

                For i = 1 To row_num - 1
                    If min_val < dg_table(i, col_num) Then min_val = dg_table(i, col_num)
                Next
            Else
                If row_num = m_objProgramSetup.FirstTunnelLevel Then
                    min_val = 0
                Else
                    min_val = dg_table(m_objProgramSetup.FirstTunnelLevel, col_num)

                    For i = m_objProgramSetup.FirstTunnelLevel + 1 To row_num - 1
                        If min_val < dg_table(i, col_num) Then min_val = dg_table(i, col_num)
                    Next
                End If
            End If

        End If

        ' Upper bound is 55.5 passed through DiffToView.
        max_val = Me.DiffToView(55.5)
        ' An accepted value is formatted to one decimal and remembered in help_array. A rejected
        ' one shows the allowed range and puts back the last remembered value.
        If CheckMinMaxValue(tmp, min_val, max_val) Then
            dg_table(row_num, col_num) = String.Format("{0:0.0}", tmp)
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        Else
            ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = String.Format("{0:0.0}", help_array(row_num, col_num))
        End If

    End Sub

    Private Sub ValidateOnOFF(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable, ByVal maxVal As Object)
        Dim min_val As Object = 0, tmp As Object = dg_table(row_num, col_num)

        ' Same accept-or-revert rule as the diff, with bounds 0 to maxVal and whole-number format.
        If CheckMinMaxValue(tmp, min_val, maxVal) Then
            dg_table(row_num, col_num) = String.Format("{0:0}", tmp)
            help_array(row_num, col_num) = dg_table(row_num, col_num)
        Else
            ShowMinMaxMsg(Language("PP_Message5"), min_val, maxVal)
            dg_table(row_num, col_num) = String.Format("{0:0}", help_array(row_num, col_num))
        End If

    End Sub
#End Region

#Region "Protected Functions Region"

    Protected Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As datagridDisplay, ByVal NumberOfColumnToAdd As Integer)
        Try
            Dim col As Integer
            ' Adds NumberOfColumnToAdd + 1 columns named from 4 upward, counting each in
            ' m_intTableTotalColumns. An error stops the adding and shows a message.
            For col = 0 To NumberOfColumnToAdd
                dg_display.TheDataGrid.Columns.Add(col + 4, col)
                m_intTableTotalColumns += 1
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
        End Try
    End Sub

    Protected Sub ChangeImages(ByVal GridData As GridProperties)
        Dim row_num As Integer = GridData.EditedCellRow
        Dim col_num As Integer = GridData.EditedCellColumn
        Dim m_enuFanCycleState As FanCycleState
        Dim m_objDeviceID As Integer
        Dim level_data_removed As Boolean = False
        Try
            ' Cleared first so that a click outside the fan columns leaves nothing to update.
            If Not m_objTableGridEventListObject(0).ActionColumns Is Nothing Then m_objTableGridEventListObject(0).ActionColumns.Clear()
            If Not m_objTableGridEventListObject(0).ActionRows Is Nothing Then m_objTableGridEventListObject(0).ActionRows.Clear()
            If Not m_objTableGridEventListObject(0).ActionData Is Nothing Then m_objTableGridEventListObject(0).ActionData.Clear()

            If col_num < START_EXH_COL Then Exit Sub

            ' Row is the level index and column maps to a device through
            ' m_listDevicesColumnsNumber.
            m_objDeviceID = m_listDevicesColumnsNumber(col_num)
            m_structLevelCompleteInfo = m_objListAllLevelsData(row_num)
            m_objListAllLevelsData.RemoveAt(row_num)
            level_data_removed = True
            m_enuFanCycleState = m_structLevelCompleteInfo.DeviceCycleState(m_objDeviceID)

            ' Steps the mode: None, Continues, Cycle, Rotate. Rotate (3) plus 1 gives 4, which
            ' wraps to None.
            m_enuFanCycleState += 1
            If m_enuFanCycleState > FanCycleState.Rotate Then m_enuFanCycleState = FanCycleState.None
            m_structLevelCompleteInfo.DeviceCycleState(m_objDeviceID) = m_enuFanCycleState
            ' The level's capacity and chill range depend on the modes, so they are recomputed
            ' with this level as the working level.
            SetLevelDevicesData()
            m_objListAllLevelsData.Insert(row_num, m_structLevelCompleteInfo)

            ' The three index-aligned lists name the cells to refresh in the clicked row: fan
            ' icon, capacity and chill range.
            m_objTableGridEventListObject(0).ActionColumns.AddRange(New Integer() {col_num, AIR_CAPACITY_COLUMN, WIND_CHILL_COLUMN})
            m_objTableGridEventListObject(0).ActionRows.AddRange(New Integer() {row_num, row_num, row_num})
            m_objTableGridEventListObject(0).ActionData.AddRange(New Object() {PutImages(m_enuFanCycleState), m_structLevelCompleteInfo.LevelTotalCapacity, (m_structLevelCompleteInfo.LevelChillRangeMin.ToString & "-" & m_structLevelCompleteInfo.LevelChillRangeMax.ToString)})
        Catch ex As Exception
            ' Puts the level back if it was removed before the error, so the list keeps one entry
            ' per row.
            If level_data_removed Then m_objListAllLevelsData.Insert(row_num, m_structLevelCompleteInfo)
            WriteErrorToFile("LevelOfVentilation", "ChangeImages", 0, m_intTableCommandID, "RowIndex:" & row_num.ToString & ", ColumnIndex:" & col_num.ToString & vbCrLf & ex.ToString)
        End Try
    End Sub

    Protected Function PutImages(ByVal FanMode As Byte) As DataGridViewImageCell
        Dim MyImageList As New ImageList
        Dim CELL As New System.Windows.Forms.DataGridViewImageCell
        ' FanMode is the FanCycleState value used directly as the image index.
        CELL.Value = FanModeImages.Images(FanMode)
        Return CELL
    End Function

    Protected Function UpdateChillrange(ByVal air_cap As Single, ByVal chill As Integer) As Single
        Dim temp_chill As Single
        ' Example: air_cap 2,000,000 and house dimension 1000 give 2000 / 18.29 = 109.35. With
        ' chill 28 this is 109.35 / 22.4 = 4.882, then (4.882 - 3.3333) / 1.8 = 0.86. With chill
        ' 49 it is 2.79 - 3.3333, which is below 0 and so returns 0.
        temp_chill = (((air_cap / m_sngHouseDimention / 18.29 / (chill / 1.25)) - 3.3333) / 1.8)
        If temp_chill < 0 Then temp_chill = 0
        Return temp_chill
    End Function

    Protected Overrides Sub SetVentPanelProperties()
        ' One helper string per mode, with keys built from the enum names, such as
        ' PP_FanWorkingMode_Rotate.
        For i As FanCycleState = FanCycleState.None To FanCycleState.Rotate
            m_structVentPanelProperties.CycleHelperStrings.Add(Language("PP_FanWorkingMode_" & i.ToString))
        Next
        m_structVentPanelProperties.TunnelHelperString = Language("PP_TunnelLevel")
        m_structVentPanelProperties.CapacityHelperString = Language("PP_CapacityUnit") & ": "
        If CapacityUnit = CapcityUnits.M3 Then
            m_structVentPanelProperties.CapacityHelperString += "(M3/h)"
        Else
            m_structVentPanelProperties.CapacityHelperString += "(CFM)"
        End If
    End Sub

    Protected Sub SetLevelDevicesData()
        Dim DeviceRotateCapacity As Single
        Dim DeviceCapacity As Single
        Dim DeviceCycleState As FanCycleState
        Dim DeviceID As Integer
        Dim DeviceName As String
        Dim DeviceNumber As Short
        Dim DeviceNewCapacity As UInteger
        Dim TotalRotatesCapWork As Single
        TotalRotatesCapWork = 0
        ' Totals are reset first because a level object is recomputed after every mode change.
        With m_structLevelCompleteInfo
            .LevelContainsDevicesInRotateMode = False
            .LevelTotalRotatesCapacity = 0
            .LevelTotalCapacity = 0
            .LevelTotalDeviceInRotateMode = 0

            CheckRotate = 0

            For level_fan As Integer = 0 To m_listIntDevicesID.Count - 1
                DeviceID = m_listIntDevicesID(level_fan)
                DeviceName = m_objDevicesGroupsManager.GroupKeyName(DeviceID)
                DeviceNumber = m_objDevicesGroupsManager.DeviceNumber(DeviceID)
                ' Each fan's capacity comes from CalculateDeviceAirCapacity, which reads
                ' m_structLevelCompleteInfo. A Rotate fan is counted only when its capacity is
                ' above 0.
                DeviceCycleState = m_structLevelCompleteInfo.DeviceCycleState(DeviceID)

                Select Case DeviceCycleState
                    Case FanCycleState.Rotate
                        DeviceCapacity = CalculateDeviceAirCapacity(DeviceID)
                        If DeviceCapacity > 0 Then m_structLevelCompleteInfo.LevelTotalDeviceInRotateMode += 1
                    Case FanCycleState.None
                        DeviceCapacity = 0
                    Case Else
                        DeviceCapacity = CalculateDeviceAirCapacity(DeviceID)
                End Select

                ' True converts to -1, whose bits are all set, so the And gives the rounded
                ' capacity itself. The test passes only for a Rotate fan whose capacity rounds to
                ' nonzero, for example -1 And 1500 = 1500, while False gives 0.
                If (CInt(DeviceCycleState = FanCycleState.Rotate) And CLng(DeviceCapacity)) Then
                    .LevelContainsDevicesInRotateMode = True

                    TotalRotatesCapWork += DeviceCapacity
                Else
                    .LevelTotalCapacity += DeviceCapacity
                End If
            Next

            ' Rotating fans add only their average: Rotate fans of 1000 and 2000 add Fix(3000 / 2)
            ' = 1500 to the level total.
            If TotalRotatesCapWork > 0 Then
                TotalRotatesCapWork = Fix(TotalRotatesCapWork / .LevelTotalDeviceInRotateMode)
                .LevelTotalCapacity = .LevelTotalCapacity + TotalRotatesCapWork
            End If
            ' Only tunnel levels get a chill range. Non-tunnel levels keep whatever range they
            ' already hold.
            If m_structLevelCompleteInfo.IsTunnelLevel Then
                .LevelChillRangeMin = Me.DiffToView(UpdateChillrange(CapacityToTransmit(.LevelTotalCapacity), MIN_CHILL))
                .LevelChillRangeMax = Me.DiffToView(UpdateChillrange(CapacityToTransmit(.LevelTotalCapacity), MAX_CHILL))
            End If

        End With

    End Sub

    ''' <summary>
    ''' Starts from the setup capacity. JalberaDrive fans use the drive profile for this level's
    ''' pressure code and the level's VarPercentage. MatafLP fans are scaled by VarPercentage / 100.
    ''' Both then get on-time scaling by mode.
    ''' </summary>
    Protected Function CalculateDeviceAirCapacity(ByVal DeviceID As Integer) As Integer
        Dim TotalCapacity As Integer
        Dim DeviceCardType As CARD_KIND
        Dim capacityCalc As JalberaDriveFanAirCapCalc
        Dim DevNo As Integer
        Dim FanType As Short
        Dim DeviceMDTPresn As Integer
        Dim fanLevels As Object, fanCodes As Object
        Dim fanCodeStr As String
        Dim fanPress As FAN_PRESSURE
        Dim pressureValue As Single
        DeviceCardType = m_objDevicesGroupsManager.GetDeviceCardType(DeviceID)
        ' The setup capacity is the starting value, and card kinds other than the two below keep
        ' it.
        TotalCapacity = m_objProgramSetup.FanCapacity(DeviceID)
        If DeviceCardType = CARD_KIND.JalberaDrive Then
            ' Through the default property this is the fan's VarPercentage for the working level.
            DeviceMDTPresn = m_structLevelCompleteInfo(DeviceID)
            capacityCalc = New JalberaDriveFanAirCapCalc
            ' FanType comes from the last drive entry whose FanDev matches. With no match it stays
            ' 0.
            For i As Integer = 0 To m_objJalberaDrive.JalberaDriveList.Count - 1

                If (DeviceID = m_objJalberaDrive.JalberaDriveList(i).FanDev) Then
                    FanType = m_objJalberaDrive.JalberaDriveList(i).FanType
                End If
            Next

            fanLevels = m_objSpeedFanLevels.PressureList
            fanCodes = m_objSpeedFanLevels.FansCodeList

            ' Level n uses entry n-1 of the pressure list. Characters 2 and 3 of its text,
            ' prefixed with "e0_", are parsed as a FAN_PRESSURE member name. Enum.Parse throws for
            ' a name that is not a member.
            fanCodeStr = "e0_" & fanLevels(m_structLevelCompleteInfo.LevelNumber - 1).ToString.Substring(2, 2)

            fanPress = System.Enum.Parse(GetType(FAN_PRESSURE), fanCodeStr)
            TotalCapacity = capacityCalc.GetFanProfile_CFM(FanType, fanPress, DeviceMDTPresn, m_objProgramSetup.CapacityUnit)
        End If

        If DeviceCardType = CARD_KIND.MatafLP Then
            TotalCapacity = m_objProgramSetup.FanCapacity(DeviceID)
            Dim DeviceDevPresn As Integer = m_structLevelCompleteInfo(DeviceID)
            ' The product is rounded back to Integer. Setup capacity 2500 at 80 percent gives
            ' 2000.
            TotalCapacity *= (DeviceDevPresn / 100)
        End If


        ' Cycle and Rotate scale by on-time. With cycle time 0 the share is on / (on + off), for
        ' example 60 on and 240 off turn 10000 into 2000. Otherwise it is on / cycle time, for
        ' example 120 of 300 gives 40 percent. On plus off of 0 gives 0.
        Select Case m_structLevelCompleteInfo.DeviceCycleState(DeviceID)
            Case FanCycleState.None
                TotalCapacity = 0
            Case FanCycleState.Rotate
                If m_intCycleTime = 0 Then
                    If (m_structLevelCompleteInfo.LevelOnSeconds + m_structLevelCompleteInfo.LevelOffSeconds) = 0 Then
                        TotalCapacity = 0
                    Else
                        TotalCapacity *= m_structLevelCompleteInfo.LevelOnSeconds / (m_structLevelCompleteInfo.LevelOnSeconds + m_structLevelCompleteInfo.LevelOffSeconds)
                    End If
                Else
                    TotalCapacity *= m_structLevelCompleteInfo.LevelOnSeconds / m_intCycleTime
                End If
            Case FanCycleState.Continues
                ' Continues returns the capacity with no time scaling.
                Return TotalCapacity
            Case FanCycleState.Cycle
                If m_intCycleTime = 0 Then
                    If (m_structLevelCompleteInfo.LevelOnSeconds + m_structLevelCompleteInfo.LevelOffSeconds) = 0 Then
                        TotalCapacity = 0
                    Else
                        TotalCapacity *= m_structLevelCompleteInfo.LevelOnSeconds / (m_structLevelCompleteInfo.LevelOnSeconds + m_structLevelCompleteInfo.LevelOffSeconds)
                    End If
                Else
                    TotalCapacity *= m_structLevelCompleteInfo.LevelOnSeconds / m_intCycleTime
                End If
        End Select
        Return TotalCapacity
    End Function
#End Region

#Region "Private Functions Region"
    Private Function ByWeight() As Boolean
        ' By-weight level control hides the On and Off columns in the layout and the grid.
        Return m_objProgramSetup.LevelControl = DalnoMex.LevelControl.ByWeight
    End Function

    Private Function DeviceIS(ByVal Column As Short) As Short
        ' Columns without a fan give -1. Otherwise a device in the TunnelFan group gives TUNNEL
        ' and every other device gives EXHAUST.
        If Not m_listDevicesColumnsNumber.ContainsKey(Column) Then Return DEVICe_NOT_EXIST
        Dim DeviceID As Integer = m_listDevicesColumnsNumber.Item(Column)

        If m_objDevicesGroupsManager.GroupKeyName(DeviceID) = "TunnelFan" Then
            Return TUNNEL
        Else
            Return EXHAUST
        End If
    End Function

    Private Sub PaintDevicesColumns(ByRef dg_display As datagridDisplay)
        Try
            ' Colors each fan column header by fan type. Only mapped columns are visited, so
            ' DeviceIS returns 0 or 1 here.
            For i As Integer = 0 To m_listDevicesColumnsNumber.Count - 1
                Dim ColumnNumber As Short = m_listDevicesColumnsNumber.Keys(i)
                Dim DeviceID As Integer = m_listDevicesColumnsNumber.Item(ColumnNumber)
                Dim DeviceType As Short = Me.DeviceIS(ColumnNumber)
                dg_display.TheDataGrid.Columns(ColumnNumber).HeaderCell.Style.BackColor = DEVICE_COLUMN_COLOR(DeviceType)
            Next
        Catch ex As Exception
            WriteErrorToFile("LevelsOfVentilationNew", "PaintDevicesColumns", m_intControllerID, m_intTableCommandID, "While Showing Tunnel Tunnels" & vbCrLf & ex.ToString)
        End Try

    End Sub
#End Region

End Class
