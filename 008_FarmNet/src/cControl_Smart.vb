' Drives one Smart-type controller through the communication layer: it reads the controller's
' one-time configuration, shows its live status on the main screen, and opens its setting, test
' and history tables. ReceiveOnce fills the shared tables configurator and the device group lists.
' InitControlerSpecailMembers and InitiateTablePreferences then build on those, and every table
' object is initialized with that same configurator. ReadAndDisplayMainScreenData reads the main
' screen table and adopts its device manager. It then pushes alarm, sensor, status and relay
' values into the parameters manager before loading the grid. Table requests are routed by menu
' name and key to classes in the Smart namespace, and history tables have their own entry points.
Imports DalnoMex
Imports SolnoLio
Imports DeviceManager
Imports Smart
Imports Communication

#Region "Class cControl_Smart"
''' <summary>
''' Smart-specific controller built on cController; it overrides the table, main screen and collect
''' hooks of the base class and leaves several other overrides with empty bodies.
''' </summary>
Public Class cControl_Smart
    Inherits cController

#Region "Smart Properties Type"
#Region "Class SmartTablesPreferencesInitiatorObj"
    ''' <summary>
    ''' Configurator passed to every Smart table's InitializeTable, so tables read controller
    ''' settings, sensor readings for calibration and version numbers from these fields.
    ''' ReceiveOnce, UpdateVariables, InitiateTablePreferences and the main screen sensor update
    ''' write them.
    ''' </summary>
    Public Class SmartTablesPreferencesInitiatorObj
        Inherits SolnoLio.TablesPreferencesInitiator

        Public SmartType, SmartTypeOriginal As DalnoMex.SmartType
        Public SmartCurve As enumSmartCurve
        Public SmartVentMode As enumSmartVentMode
        Public TemperatureSensor3Function As Smart.TemperatureSensor3Function
        Public AllowNatural As YES_NO
        ''' <summary>
        ''' Written from the latest main screen read in ShowSensorsParametersValuesInMainScreen, so
        ''' they hold whatever was read last, not a stored calibration.
        ''' </summary>
        Public CalibSensor1, CalibSensor2, CalibSensor3, CalibSensor4 As String
        Public CalibSensor5 As Integer
        Public EmptyHouse As Byte
        Public ControllerVersionMajor, ControllerVersionMinor, ControllerVersionRevision As Integer
        Public IsHumEnable As YES_NO
        ''' <summary>
        ''' Taken as-is from the ReceiveOnce table and keyed by Smart type.
        ''' </summary>
        Public NOFRelayForType As SortedList(Of DalnoMex.SmartType, Short)
        ''' <summary>
        ''' Selects which main screen values fill the TRIAC and Variable_Fan1 slots in
        ''' ShowRelaysParametersValuesInMainScreen.
        ''' </summary>
        Public IsTriac As Boolean
        Public Temp_Unit As TempUnits
        Public VarFanBy As VAR_FAN_BY
        Public Sub New(_objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub
    End Class
#End Region

    Private m_enumIsHumEnable As YES_NO
    Private m_enumSmartVentMode As enumSmartVentMode

#End Region

    Private Const ALARM_MAINSCREEN_INDEX As Byte = 0
    Private Main_Screen As MainScreen
    ''' <summary>
    ''' These three lists are private and assigned only after a successful ReceiveOnce read.
    ''' InitControlerSpecailMembers copies them into new lists, and building a List from a Nothing
    ''' source throws ArgumentNullException, so ReceiveOnce must succeed before that call.
    ''' </summary>
    Private m_intListTotalDevicesInGroup As Generic.List(Of Integer)
    Private m_enumListDevicesGroupIOType As Generic.List(Of enumIOType)
    Private m_intListRelaysDevicesID As Generic.List(Of Integer)
    ''' <summary>
    ''' The constructor replaces the configurator the base class created with the Smart subclass, so
    ''' the Smart fields above exist on it. The old one is disposed first so it is not left holding
    ''' resources.
    ''' </summary>
    Public Sub New(_objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
        Me.m_objDeviceManager = New clsDeviceManager(4, language("COMMON_off_on0"), language("COMMON_off_on1"))
        ' GetDeviceGroupName looks names up in m_listStrDevicesGroupString, which is only filled
        ' in InitControlerSpecailMembers, so translations work only after that has run.
        m_objDeviceManager.DevicesGroupIDsTranslator = AddressOf GetDeviceGroupName
        DalnoMex.Utilities.DisposeObject(Me.m_objTablesConfigurator)
        m_objTablesConfigurator = New SmartTablesPreferencesInitiatorObj(_objCommincationMessageAssembly)


    End Sub

    ''' <summary>
    ''' Rebuilds the group-name dictionary on every call, so the Add calls below never meet an
    ''' existing key. Ids 3 and 4 both show the fan text and ids 5 and 6 both show the curtain text.
    ''' </summary>
    Public Overrides Sub InitControlerSpecailMembers()
        m_listStrDevicesGroupString = New Generic.SortedDictionary(Of Byte, String)
        m_listStrDevicesGroupString.Add(0, m_objLanguageControl("SM_None"))
        m_listStrDevicesGroupString.Add(3, m_objLanguageControl("SM_Fan"))
        m_listStrDevicesGroupString.Add(1, m_objLanguageControl("SM_FloorHeat"))
        m_listStrDevicesGroupString.Add(2, m_objLanguageControl("SM_RoomHeat"))
        m_listStrDevicesGroupString.Add(10, m_objLanguageControl("SM_Timer"))
        m_listStrDevicesGroupString.Add(7, m_objLanguageControl("SM_Light"))
        m_listStrDevicesGroupString.Add(9, m_objLanguageControl("SM_Cool"))
        m_listStrDevicesGroupString.Add(4, m_objLanguageControl("SM_Fan"))
        m_listStrDevicesGroupString.Add(8, m_objLanguageControl("SM_Alarm"))
        m_listStrDevicesGroupString.Add(5, m_objLanguageControl("SM_Curtain"))
        m_listStrDevicesGroupString.Add(6, m_objLanguageControl("SM_Curtain"))

        ' Creates one device group for each DevicesGroups enum value, using the per-group device
        ' counts and IO types read by ReceiveOnce. It then maps relay device ids to IOs; copies
        ' are passed so the device manager cannot alter this class's lists.
        m_objDeviceManager.CreateDevicesDB(New List(Of Byte)(System.Enum.GetValues(GetType(DevicesGroups))), New Generic.List(Of Integer)(m_intListTotalDevicesInGroup), m_enumListDevicesGroupIOType)
        m_objDeviceManager.ConnectDevicesToIOs(New Generic.List(Of Integer)(m_intListRelaysDevicesID))

    End Sub
    ''' <summary>
    ''' The result is untyped. When GetStringValue is True it is the enum member name, for example
    ''' "SmartType.ToString"; otherwise it is the enum value itself.
    ''' </summary>
    Public ReadOnly Property SmartType(Optional GetStringValue As Boolean = False)
        Get
            If GetStringValue Then Return m_objTablesConfigurator.SmartType.ToString
            Return m_objTablesConfigurator.SmartType

        End Get
    End Property
    ''' <summary>
    ''' Same pattern as SmartType, for the type value that ReceiveOnce reads as SmartTypeOriginal.
    ''' </summary>
    Public ReadOnly Property SmartTypeOriginal(Optional GetStringValue As Boolean = False)
        Get
            If GetStringValue Then
                Return m_objTablesConfigurator.SmartTypeOriginal.ToString
            Else
                Return m_objTablesConfigurator.SmartTypeOriginal
            End If

        End Get
    End Property


    Public Overrides Sub CreateMainScreenObject()
        Me.m_objMainScreen = New MainScreen()
    End Sub
    ''' <summary>
    ''' The two Try blocks tell failures apart. A failed or throwing read returns READ_TABLE_FAILED.
    ''' An exception while filling or loading the grid returns READ_TABLE_PROCESS_FAILED.
    ''' </summary>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        Try
            If Not ReadMainScreenTable() Then
                Return MainScreenTableReadProcessStates.READ_TABLE_FAILED
            End If
        Catch ex As Exception
            WriteErrorToFile("cControl-Smart", "ReadMainScreen", ControlNumber, 0, ex.ToString)
            Return MainScreenTableReadProcessStates.READ_TABLE_FAILED
        End Try

        Try
            ' Clears all values for this controller first, so any key that the Show methods skip
            ' (for example Variable_Fan1 on older non-triac units) does not keep a stale value.
            m_objMainScreenParametersManager.ResetAllParametersValues(Me.m_intControllerNumber)

            ShowAlarmStatusInMainScreen()
            ShowSensorsParametersValuesInMainScreen()
            ShowStatusParametersValuesInMainScreen()
            ShowRelaysParametersValuesInMainScreen()

            ' Runs only after all four Show methods have updated values, so the grid gets one
            ' consistent snapshot.
            LoadMainScreenParametersToGrid()

            Return MainScreenTableReadProcessStates.READ_TABLE_SUCCEEDED
        Catch ex As Exception
            WriteErrorToFile("cControl-Smart", "ReadMainScreen", ControlNumber, 0, ex.ToString)
            Return MainScreenTableReadProcessStates.READ_TABLE_PROCESS_FAILED
        End Try
    End Function
    ''' <summary>
    ''' Returns False when the protocol read reports any error; the main screen object's data is
    ''' then left uncopied and the device manager is not replaced.
    ''' </summary>
    Protected Function ReadMainScreenTable() As Boolean
        Dim _MainScreenCopyProcessSucceeded As Boolean
        _MainScreenCopyProcessSucceeded = True
        If m_objMainScreen.ReadMainScreen(m_intControllerNumber, config_set.comm_set.ReloadProtocolConfig) <> Communication.ProtocolError.NO_ERROR Then
            _MainScreenCopyProcessSucceeded = False
        End If
        ' The reload request is consumed by this single read whether or not it succeeded, so the
        ' protocol configuration is reloaded at most once per request.
        If config_set.comm_set.ReloadProtocolConfig Then
            config_set.comm_set.ReloadProtocolConfig = False
        End If
        If Not _MainScreenCopyProcessSucceeded Then
            Return False
        End If
        m_objMainScreen.CopyData(DataDirection.READ_DATA_TO_OBJECT)
        ' After the first successful read, the device manager created in the constructor is
        ' replaced by the one the main screen table built. The NumberOFActiveDevicesString calls
        ' later in this class read from it.
        m_objDeviceManager = m_objMainScreen.DeviceManager
        Return True
    End Function

    Private Sub ShowStatusParametersValuesInMainScreen()
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.GROWTH_DAY, m_objMainScreen.Growth_Day, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Time, m_objMainScreen.Time, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MODE, m_objMainScreen.VentMode, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Humidity_Treatment, m_objMainScreen.HumidityTreatment, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CYCLE, m_objMainScreen.Cycle, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cycle_On_Time, m_objMainScreen.CycleOn, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cycle_Off_Time, m_objMainScreen.CycleOff, m_intControllerNumber)
    End Sub
    ''' <summary>
    ''' Besides feeding the display, this copies the raw readings into the configurator's
    ''' CalibSensor fields so tables initialized later see the latest values.
    ''' </summary>
    Private Sub ShowSensorsParametersValuesInMainScreen()
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Average_Temperature, m_objMainScreen.AverageTemperature, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Set_Temperature, m_objMainScreen.TargetTemperature, m_intControllerNumber)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Temperature_Sensor_1, m_objMainScreen.TemperatureSensor(TemeratureSensors.TemeratureSensor1), m_intControllerNumber)
        m_objTablesConfigurator.CalibSensor1 = m_objMainScreen.TemperatureSensor(TemeratureSensors.TemeratureSensor1)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Temperature_Sensor_2, m_objMainScreen.TemperatureSensor(TemeratureSensors.TemeratureSensor2), m_intControllerNumber)
        m_objTablesConfigurator.CalibSensor2 = m_objMainScreen.TemperatureSensor(TemeratureSensors.TemeratureSensor2)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Temperature_Sensor_3, m_objMainScreen.TemperatureSensor(TemeratureSensors.TemeratureSensor3), m_intControllerNumber)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Outside_Temperature, m_objMainScreen.OutsideTemperatureRead, m_intControllerNumber)
        ' Uses the overload with True as its second argument, so the value stored for calibration
        ' can differ from the sensor 3 value displayed above.
        m_objTablesConfigurator.CalibSensor3 = m_objMainScreen.TemperatureSensor(TemeratureSensors.TemeratureSensor3, True)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inside_Humidity, m_objMainScreen.Humidity, m_intControllerNumber)
        m_objTablesConfigurator.CalibSensor4 = m_objMainScreen.Humidity

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Target_Humidity, m_objMainScreen.Target_Humidity, m_intControllerNumber)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Wind_Direction, m_objMainScreen.WindDirection, m_intControllerNumber)
        m_objTablesConfigurator.CalibSensor5 = m_objMainScreen.WindDirection
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Wind_Speed, m_objMainScreen.WindSpeed, m_intControllerNumber)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WIND_CHILL, m_objMainScreen.Water, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HEAT_CHILL, m_objMainScreen.Feed, m_intControllerNumber)

    End Sub
    ''' <summary>
    ''' Analog outputs come from the main screen object, and relay group counts come as strings from
    ''' the device manager adopted in ReadMainScreenTable.
    ''' </summary>
    Private Sub ShowRelaysParametersValuesInMainScreen()
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Variable_Heat, m_objMainScreen.VariableHeat, m_intControllerNumber)
        ' With a triac, the TRIAC slot shows the triac value and Variable_Fan1 shows fan 1.
        ' Without one, TRIAC shows fan 1, and Variable_Fan1 shows fan 2 only from minor version 6.
        ' For example, a non-triac unit at minor version 5 updates only the TRIAC slot, and
        ' Variable_Fan1 keeps its reset value.
        If m_objTablesConfigurator.IsTriac = True Then
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TRIAC, m_objMainScreen.Triac, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Variable_Fan1, m_objMainScreen.VariableFan1, m_intControllerNumber)
        Else
            If m_intControllerVerMinor < 6 Then
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TRIAC, m_objMainScreen.VariableFan1, m_intControllerNumber)
            Else
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TRIAC, m_objMainScreen.VariableFan1, m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Variable_Fan1, m_objMainScreen.VariableFan2, m_intControllerNumber)
            End If
        End If

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet_Position, m_objMainScreen.Inlet, m_intControllerNumber)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_1_Position, m_objMainScreen.Curtain_Pos1, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_2_Position, m_objMainScreen.Curtain_Pos2, m_intControllerNumber)

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Floor_Heater, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.FLOOR_HEAT), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Room_Heater, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.ROOM_HEAT), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cooling, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.COOL), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FAN2, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.VAR_SPEED_FAN), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ON_OFF_Fan, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.ON_OFF_FAN), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_Open, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.CURTAIN_OPEN), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_Close, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.CURTAIN_CLOSE), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Timers, m_objDeviceManager.NumberOFActiveDevicesString(DevicesGroups.TIMER), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Light_1, m_objMainScreen.Light, m_intControllerNumber)
    End Sub

    ''' <summary>
    ''' Reads the one-time configuration table with a fresh ReceiveOnce object. Only on success does
    ''' it copy settings into the configurator and into this class's device group lists. Any
    ''' exception is logged and marks the load as failed. The main screen layout is initialized
    ''' afterwards in every case.
    ''' </summary>
    Public Overrides Sub ReceiveOnce()
        Try

            WriteLoggerFile("SMART", "receive_Once", 0, 0, " Get Receive Once Table ")
            Dim tempReceiveOnce As ReceiveOnce = New ReceiveOnce()
            ' The table is initialized with the current configurator before reading, so its read
            ' can depend on settings already held there.
            tempReceiveOnce.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = tempReceiveOnce.ReadData(m_intControllerNumber, 0)

            If m_boolLoadConfigProcessSucceded Then
                tempReceiveOnce.CopyData(DataDirection.READ_DATA_TO_OBJECT)

                m_objTablesConfigurator.SmartType = tempReceiveOnce.SmartType
                m_objTablesConfigurator.SmartTypeOriginal = tempReceiveOnce.SmartTypeOriginal
                m_objTablesConfigurator.SmartCurve = tempReceiveOnce.SmartCurve
                m_enumSmartVentMode = tempReceiveOnce.VentMode
                m_objTablesConfigurator.TemperatureSensor3Function = tempReceiveOnce.TemperatureSensor3Function
                m_objTablesConfigurator.AllowNatural = tempReceiveOnce.AllowNatural
                m_enumEmptyHouse = tempReceiveOnce.EmptyHouse
                m_objTablesConfigurator.NOFRelayForType = tempReceiveOnce.NOFRelayForType
                m_objTablesConfigurator.TemperatureUnit = tempReceiveOnce.TempUnitSetup
                m_objTablesConfigurator.Temperatureunit = tempReceiveOnce.TempUnitSetup
                m_objTablesConfigurator.VarFanBy = tempReceiveOnce.VarFanBy
                m_objTablesConfigurator.IsTriac = tempReceiveOnce.IsTriac

                'copy the analog output functions into the list passed to the TablePreferencesInitiator
                Dim i As Integer
                ' Analog output functions are appended item by item to the shared list, and the
                ' configurator then gets an array snapshot of it.
                For i = 0 To tempReceiveOnce.AnalogOutputsFunctions.Count - 1
                    m_arrayObjAnalogOutput.Add(tempReceiveOnce.AnalogOutputsFunctions(i))

                Next
                m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
                ' These three lists feed CreateDevicesDB and ConnectDevicesToIOs in
                ' InitControlerSpecailMembers.
                m_intListTotalDevicesInGroup = tempReceiveOnce.TotalDevicesInGroup
                m_enumListDevicesGroupIOType = tempReceiveOnce.DevicesGroupIOType
                m_intListRelaysDevicesID = tempReceiveOnce.RelaysDevicesID

            End If
            Dim tempKey As Object = m_objDeviceManager.DeviceMap(enumIOType.DO)
            Dim tempValue As Object = m_objDeviceManager.IOMap(enumIOType.DO)


        Catch ex As Exception
            WriteErrorToFile("SMART", "ReceiveOnce", m_intControllerNumber, 0, ex.ToString)
            m_boolLoadConfigProcessSucceded = False
        End Try

        ' Runs even when the read failed or threw, so the main screen is set up from whatever
        ' configuration the fields currently hold.
        InitMainScreenTableData()

    End Sub

    ''' <summary>
    ''' The base preferences are set first, then the Smart-specific fields are layered on top,
    ''' including the current device manager and the controller version numbers. An exception is
    ''' logged and not rethrown, so the caller cannot tell that the configurator may be only partly
    ''' set.
    ''' </summary>
    Public Overrides Sub InitiateTablePreferences()
        Try
            MyBase.InitiateTablePreferences()
            m_objTablesConfigurator.DeviceManager = m_objDeviceManager
            m_objTablesConfigurator.EmptyHouse = m_enumEmptyHouse
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            m_objTablesConfigurator.IsHumEnable = m_enumIsHumEnable
            m_objTablesConfigurator.ControllerVersionMajor = m_intControllerVerMajor
            m_objTablesConfigurator.ControllerVersionMinor = m_intControllerVerMinor
            m_objTablesConfigurator.ControllerVersionRevision = m_intControllerVerRevision


        Catch ex As Exception
            WriteErrorToFile("cControl_Smart", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Opens a table for a menu entry. It first detaches the previous table's handlers and clears
    ''' related objects, then routes by menu name, compared in upper case. For MAIN and TEST, an
    ''' unmatched key leaves TableObj as Nothing, so InitializeTable throws and the exception is
    ''' only logged.
    ''' </summary>
    Public Overrides Sub SetReferenceToRequestedControllerTable(MenuName As String, RequestedTableKey As String, RequestedTableLangaugeName As String, ByRef GridEventsRequest As List(Of DalnoMex.TableGridEventsHandlerDefinition))

        Try
            If TableObj IsNot Nothing Then
                Call TableObj.Remove_Handler()
                TableObj = Nothing
            End If

            ClearTableRelatedObjectsList()

            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName

            Select Case MenuName.ToUpper()

                Case "MAIN"
                    ControlMenuTables(RequestedTableKey)

                Case "TEST"
                    TestMenuTables(RequestedTableKey)

                Case "HISTORY"
                    ' The history path wires the configurator's save callback to the history
                    ' database manager. It then returns early, skipping InitiateRelatedTable,
                    ' initialization and the read process below.
                    CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB
                    m_objHistoryDBManager.GetTable(RequestedTableKey, m_strRequestedTableMultiLanguageName)
                    Exit Sub
            End Select

            InitiateRelatedTable()
            m_objTablesConfigurator.TableCaption = RequestedTableLangaugeName
            TableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            ' The graph button state follows the newly created table.
            g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph

            ' The table is prepared for display before its read process starts.
            PrepareToShowTable()
            StartReadTableProcess()


        Catch ex As Exception
            WriteErrorToFile("cControl_Smart", "Set_Reference", m_intControllerNumber, 0, ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Overridable so a derived controller can change the key-to-table mapping. A key that matches
    ''' no case leaves TableObj unchanged.
    ''' </summary>
    Protected Overridable Sub ControlMenuTables(RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Target Temp"
                TableObj = New Smart.ControlTargetTemp
            Case "Target Humidity"
                TableObj = New Smart.ControlTargetHumidity
            Case "Minimum Ventilation"
                TableObj = New Smart.ControlMinVent()
            Case "Settings"
                TableObj = New Smart.Settings()
            Case "Alarm"
                TableObj = New Smart.ControlAlarm
            Case "Growth Day"
                TableObj = New Smart.ControlGrowthDay
            Case "System"
                TableObj = New Smart.SystemParameters
            Case "Calibration"
                TableObj = New Smart.Calibration


        End Select

    End Sub


    ''' <summary>
    ''' Test menu counterpart of ControlMenuTables; unmatched keys likewise assign nothing.
    ''' </summary>
    Protected Overridable Sub TestMenuTables(RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Temperature"
                TableObj = New Smart.TestTemperature()
            Case "Humidity"
                TableObj = New Smart.TestHumidity()
            Case "Relays"
                TableObj = New Smart.TestRelays()
            Case "Inputs/Outputs"
                TableObj = New Smart.TestInputOutput()
            Case "Version"
                TableObj = New Smart.TestDisplayVersion()


        End Select

    End Sub

    ''' <summary>
    ''' Net effect of the two checks: the stored key always ends up equal to RequestedTableKey, and
    ''' the method exits when that key is Nothing. Only "History" creates a new table object; any
    ''' other key initializes whatever object the caller passed in.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)

        If IsNothing(m_strHistoryTableRequestedKey) Then
            m_strHistoryTableRequestedKey = RequestedTableKey
        End If
        If IsNothing(m_strHistoryTableRequestedKey) Then
            Exit Sub
        Else
            m_strHistoryTableRequestedKey = RequestedTableKey
        End If

        Select Case RequestedTableKey
            Case "History"
                _TableObj = New Smart.HistoryIndexes()

        End Select
        _TableObj.InitializeTable(m_objTablesConfigurator, Nothing)

    End Sub

    ''' <summary>
    ''' The history index and log flag are set before StartReadProcess so the read uses them. The
    ''' cast to cHistoryTable throws if the object passed in for a key other than "History" is not a
    ''' history table.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "History"
                _TableObj = New Smart.HistorySensors()

        End Select


        CType(_TableObj, cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        CType(_TableObj, cHistoryTable).LogReadHistory = m_boolLogReadHistory
        CType(_TableObj, cHistoryTable).StartReadProcess()


        ' The table is initialized and prepared for display only after its read process has been
        ' started.
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
        PrepareToShowTable()

    End Sub

    ''' <summary>
    ''' For SystemParameters, the table fills TempColl by position. Index 0 is the curve, 1 empty
    ''' house, 2 allow natural, 3 the analog output list, 4 the sensor 3 function, 5 the temperature
    ''' unit and 6 var fan by. Reordering either side breaks this mapping.
    ''' </summary>
    Public Overrides Sub UpdateVariables()
        Dim TempColl As New Generic.List(Of Object)
        If TypeOf TableObj Is SystemParameters Then
            CType(TableObj, SystemParameters).UpdateVariables(TempColl)
            m_objTablesConfigurator.SmartCurve = TempColl(0)
            m_enumEmptyHouse = TempColl(1)
            m_objTablesConfigurator.AllowNatural = TempColl(2)
            ' Unlike ReceiveOnce, this path clears the shared analog output list first, so it
            ' holds exactly the table's current outputs.
            m_arrayObjAnalogOutput.Clear()
            Dim x As Short
            For x = 0 To TempColl(3).Count - 1
                m_arrayObjAnalogOutput.Add(TempColl(3)(x))
            Next
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            m_objTablesConfigurator.TemperatureSensor3Function = TempColl(4)
            m_objTablesConfigurator.Temperatureunit = TempColl(5)
            m_objTablesConfigurator.VarFanBy = TempColl(6)

            ' The main screen layout is rebuilt because the values just changed can alter which
            ' parameters it shows.
            InitMainScreenTableData()


        End If

        ' For a ReceiveOnce table, the values it places in TempColl are not copied anywhere.
        If TypeOf TableObj Is ReceiveOnce Then
            DirectCast(TableObj, ReceiveOnce).UpdateVariables(TempColl)
        End If


    End Sub


    ''' <summary>
    ''' Only the History table can be added, and only when it is selected for collection. Each
    ''' collected table gets a fresh set of related objects and its own TableName in the
    ''' configurator before being initialized. Any exception is rethrown as a plain Exception whose
    ''' message is the original ex.ToString text.
    ''' </summary>
    Public Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object))
        Try
            ClearTableRelatedObjectsList()
            m_objListCollectTables.Clear()

            Dim CollectHistoryTables As Boolean = IsTableSelectForCollect("History")

            If CollectHistoryTables Then
                AddCollectTableToCollectList(ListCollectTables, "History", New Smart.HistorySensors())
            End If


            Dim x As Integer
            For x = 0 To ListCollectTables.Count - 1
                InitiateRelatedTable()
                m_objTablesConfigurator.TableName = ListCollectTables(x).TableName
                ListCollectTables(x).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Next
            ' The related objects list is cleared after the last table is initialized, so no
            ' references carry over into the next table request.
            If _TableRelatedObjectList IsNot Nothing Then _TableRelatedObjectList.Clear()

        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try

    End Sub
    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Dim object_list As New List(Of Object)
        Collect_CreateTablesObjects(object_list)

        GetCollectHistoryTablesList = object_list
    End Function

    ''' <summary>
    ''' Always returns an empty list, so no non-history tables are collected for this controller.
    ''' </summary>
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)
        Dim object_list As New List(Of Object)
        GetCollectNoneHistoryTablesList = object_list
    End Function
    Public Overrides Sub UpdateRelays(Optional WithCurrentSense As Boolean = False)
    End Sub

    ''' <summary>
    ''' VB returns the type's default from a function body with no Return, so this yields the zero
    ''' SendToAllOptions value. EnableDisableTablesSetpointBtn and RemoveHotKeyTable likewise return
    ''' False, and CreateHotKey returns Nothing.
    ''' </summary>
    Public Overrides Function ValidTOTransmitTableToOtherController(table As cTable) As SendToAllOptions

    End Function

    Public Overrides Sub Set_Refernce(table_caption As String)

    End Sub
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional SetPointTableName As String = "") As Boolean

    End Function
    Public Overrides Function CreateHotKey(HotKeyNumber As Byte, HotKeyReadCompleteOK As Action(Of Integer()), HotKeyReadCompleteFailed As Action(Of Integer()), HotKeyRemoved As Action(Of Integer())) As Object

    End Function

    Public Overrides Function RemoveHotKeyTable(HotKeyTableName As String, HouseID As Integer, HotKeyNumber As Byte) As Boolean

    End Function

    ''' <summary>
    ''' A one-element list holding "SMART", used as this controller's save and load filter.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Dim WhereClause As New List(Of String)(New String() {"SMART"})
        SaveAndLoadWhereClauseQuery = WhereClause
    End Function

    ''' <summary>
    ''' Matches the Smart namespace from which all the table classes here are created.
    ''' </summary>
    Public Overrides Function TablesAssemblyName() As String
        TablesAssemblyName = "Smart"
    End Function

    Public Overrides Sub UpdateVision()

    End Sub
    ''' <summary>
    ''' An empty house takes priority over the alarm status text. Otherwise the language key is
    ''' built by appending the status number, so status 2 looks up "COMMON_Alarm_Status2".
    ''' CheckAlarm runs on the net alarm in both cases.
    ''' </summary>
    Protected Sub ShowAlarmStatusInMainScreen()
        If m_enumEmptyHouse = YES_NO.Yes Then
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Alarm, language("COMMON_Empty_House"), m_intControllerNumber)
        Else
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Alarm, language("COMMON_Alarm_Status" & m_objMainScreen.Global_Alarm_Status), m_intControllerNumber)
        End If
        CheckAlarm(m_objMainScreen.Net_Alarm)

    End Sub

    Public Overrides Sub LoadRelayTest(load_tab As Boolean, show_relay_extension As Boolean)

    End Sub

    ''' <summary>
    ''' Looks the id up directly in the SortedDictionary filled by InitControlerSpecailMembers,
    ''' which holds ids 0 through 10. Any other id makes the indexer throw KeyNotFoundException.
    ''' </summary>
    Public Overrides Function GetDeviceGroupName(GroupId As Byte) As String
        Select Case GroupId
            Case Else
                Return m_listStrDevicesGroupString(GroupId)

        End Select
    End Function

End Class
#End Region
