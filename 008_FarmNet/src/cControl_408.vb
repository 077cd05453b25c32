' Adapts a shared controller base to one controller model, whose relay, sensor, light and table
' layouts differ from the base. The constructor fills the light-key-to-relay map and a new tables
' configurator. ReceiveOnce_Lite reads the one-time configuration table into that configurator and
' into the relay and analog-output layouts. The main-screen update methods and count_active_relays
' read those layouts to summarise relay states. The menu, hot-key and set-point overrides handle
' this model's own table keys and types, then pass everything else to the base class. The relay
' layout must be filled before relay counts can be anything but "- - -".
Imports DalnoMex

Public Class cControl_408
    Inherits cControl_406

    Sub New(ByVal control As cController)
        MyBase.New(control)
        ' Registers the egg room table as one that has a set-point counterpart;
        ' ControlMenuTablesSetPointReference supplies the matching EggRoomSetPoint object.
        m_listStrTablesWithSetPoint.Add("EggRoom")

        ' Maps each light status key on the main screen to its relay code, 148 to 151. These are
        ' the same four relays that SetLightsDisplayStatusesOnMainScreen walks.
        m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of MainScreenParametersKeys, Short)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_1_Status, 148)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_2_Status, 149)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_3_Status, 150)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_4_Status, 151)

        ' The new configurator is built from the message assembly of the configurator held at this
        ' point, which it then replaces. Every later read and write goes to this replacement.
        m_objTablesConfigurator = New PP4_08TablesPreferencesInitiatorObj(m_objTablesConfigurator.CommunicationMessageAssembly)
    End Sub


    Public Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New Controller_408_Tables.MainScreen
    End Sub

    Protected Overrides Sub ShowSensorsParametersValuesInMainScreen()
        ' The base values are written first, then the sensor status and the two egg room readings
        ' for this model are added.
        MyBase.ShowSensorsParametersValuesInMainScreen()
        m_objTablesConfigurator.HumiditySensorsStatus = m_objMainScreen.HumiditySensorStatus
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EggRoom_Humidity, m_objMainScreen.EggRoomHumidity, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EggRoom_Temperature, m_objMainScreen.EggRoomTemperature, m_intControllerNumber)
    End Sub

    Protected Overrides Sub ShowRelaysParametersValuesInMainScreen()
        Try
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Heats, count_active_relays(1, 16, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Coolers, count_active_relays(17, 62, 3), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Cool_Pads, count_active_relays(18, 63, 3), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Fresh_Vents, count_active_relays(65, 84), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Recirculations, count_active_relays(85, 94), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Drip_Valves, count_active_relays(95, 109), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Mix_Vents, count_active_relays(110, 113), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Tunnel_Vents, count_active_relays(114, 117), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Stir_Fans, count_active_relays(118, 121), m_intControllerNumber)

            ' Curtain positions are read by fixed slot, 0 to 7, in the order of the keys below.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Egg_Room_Curtain_Position, m_objMainScreen.CurtainPosition(0), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Nest_Curtain_Position, m_objMainScreen.CurtainPosition(1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Exhaust_Curtain_Position, m_objMainScreen.CurtainPosition(2), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Wall_Curtain_Position, m_objMainScreen.CurtainPosition(3), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cones_Open_Position, m_objMainScreen.CurtainPosition(4), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cones_Close_Position, m_objMainScreen.CurtainPosition(5), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cooling_Pads_Open_Position, m_objMainScreen.CurtainPosition(6), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cooling_Pads_Close_Position, m_objMainScreen.CurtainPosition(7), m_intControllerNumber)

            ' Here a single relay is checked with return_on_off_string set. The result is the
            ' language "on" or "off" text, or "- - -" if the relay is not in the layout.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.General_Output_1_Status, count_active_relays(130, 130, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.General_Output_2_Status, count_active_relays(131, 131, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.General_Output_3_Status, count_active_relays(132, 132, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.General_Output_4_Status, count_active_relays(133, 133, 1, True), m_intControllerNumber)

            ' Lights are shown by their own method, because each may also show a dimming
            ' percentage next to its on/off text.
            SetLightsDisplayStatusesOnMainScreen()
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Flow_Group_Relief, count_active_relays(140, 143, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Pigs_Nests, count_active_relays(144, 147, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Sprinklers, count_active_relays(152, 155, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Inlets, count_active_relays(163, 163, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Drops, count_active_relays(164, 164, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Number_Of_Chains_Triggered, count_active_relays(165, 174, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Number_Of_Active_Cones, count_active_relays(183, 183, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Number_Of_Active_Fogs, count_active_relays(184, 185, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Heating_Systems, count_active_relays(186, 186, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Heating_System_Alarm, count_active_relays(187, 187, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Number_Of_Watering_Triggered, count_active_relays(179, 182, 1), m_intControllerNumber)

        Catch ex As Exception
            ' All updates share one Try, so an exception in one stops every update after it. The
            ' error is logged and not rethrown.
            Utilities.WriteErrorToFile("Platinum 4.08", "ShowRelaysParametersValuesInMainScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    Protected Overrides Sub SetLightsDisplayStatusesOnMainScreen()
        Try
            Dim strLightDisplay As String
            Dim strCurLight As String

            Dim intCurLightDeviceID As Short
            Dim intMainScreenKey As MainScreenParametersKeys

            ' The key is advanced by one on each pass, so the code relies on Light_1_Status to
            ' Light_4_Status being consecutive enum values.
            intMainScreenKey = MainScreenParametersKeys.Light_1_Status
            ' Position 0 to 3 in this array lines up with relays 148 to 151 through RelayID - 148.
            Dim arrLightOutputs() As Controller_406_Tables.modConsts.Analog_Outputs = {Controller_406_Tables.modConsts.Analog_Outputs.Light_1, Controller_406_Tables.modConsts.Analog_Outputs.Light_2, Controller_406_Tables.modConsts.Analog_Outputs.Light_3, Controller_406_Tables.modConsts.Analog_Outputs.Light_4}

            ' intCurLightDeviceID starts at 0 by default and rises with RelayID, so LightStatus is
            ' read at index 0 to 3.
            For RelayID As Controller_408_Tables.modConsts.Relays = 148 To 151
                strLightDisplay = ""

                ' A percentage is added only when that light's analog output appears in the layout
                ' read by ReceiveOnce_Lite.
                If m_arrayObjAnalogOutput.FirstOrDefault(Function(objOutput) objOutput = arrLightOutputs(CShort(RelayID - 148))) Then
                    Dim strPad As String = "  "
                    strLightDisplay = strPad & m_objMainScreen.LightStatus(intCurLightDeviceID) & "%"
                End If

                ' With return_on_off_string set, the result is "on", "off" or "- - -" when the
                ' relay is not in the layout.
                strCurLight = Me.count_active_relays(RelayID, RelayID, 1, True)

                ' The percentage is appended only to a real on/off text. A light whose relay is
                ' missing from the layout shows just "- - -", even if it has an analog output.
                If (strCurLight.ToUpper = Language("COMMON_off_on0").ToString.ToUpper Or strCurLight.ToUpper = Language("COMMON_off_on1").ToString.ToUpper) And strLightDisplay <> "" Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(intMainScreenKey, strCurLight + strLightDisplay, m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(intMainScreenKey, strCurLight, m_intControllerNumber)
                End If

                intMainScreenKey += 1
                intCurLightDeviceID += 1
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("Platinum 4.08", "set_main_screen_lights_display", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Counts how many of the relays from_relay, from_relay + index_step, …, up to to_relay are on.
    ''' Each relay code is turned into a position in _RelaysLayout, and codes with no position (-1)
    ''' are skipped. Example: (17, 62, 3) checks 16 codes. If 3 of them are in the layout and 2 are
    ''' on, the result is "2".
    ''' </summary>
    Protected Overrides Function count_active_relays(ByVal from_relay As Short, ByVal to_relay As Short, _
                                                     Optional ByVal index_step As Short = 1, Optional ByVal return_on_off_string As Boolean = False) As String
        Dim counter As Short = 0
        Dim RelayIntarnalIndex As Integer
        Dim relayExist As Boolean = False

        For RelayID As Controller_408_Tables.modConsts.Relays = from_relay To to_relay Step index_step
            RelayIntarnalIndex = Utilities.RelayIndex(_RelaysLayout, RelayID)
            If RelayIntarnalIndex > -1 Then
                relayExist = True
                ' The status is read by the relay's position in the layout, not by its relay code.
                If CBool(m_objMainScreen.is_relay_status_on(RelayIntarnalIndex)) Then
                    counter = counter + 1
                End If
            End If
        Next

        ' The result has three forms. "- - -" means no code in the range is in the layout. "Off"
        ' means some are in the layout but none is on. Otherwise the result is the count, or the
        ' "on" text when return_on_off_string is set.
        If counter = 0 Then
            If relayExist Then
                Return Language("COMMON_off_on0")
            Else
                Return "- - -"
            End If
        Else
            If return_on_off_string Then
                Return Language("COMMON_off_on1")
            Else
                Return counter.ToString
            End If
        End If

    End Function

    Protected Overrides Sub ReceiveOnce_Lite()
        Try
            Utilities.WriteLoggerFile("Platinum 4.08", "receive_Once", 0, 0, " Get Receive Once Table (command 144) ", 0, False, True, "", False, False)

            Dim objMyTable As New Controller_408_Tables.ReceiveOnce
            objMyTable.InitializeTable(m_objTablesConfigurator, Nothing)

            ' The success flag is kept in a field. It is also set to False by the outer Catch when
            ' anything after the read throws.
            m_boolLoadConfigProcessSucceded = objMyTable.ReadData(m_intControllerNumber, 0)

            If m_boolLoadConfigProcessSucceded = True Then

                ' The table must copy its data from the controller before any of its properties
                ' below are read.
                objMyTable.CopyData(DataDirection.FromController)
                m_objTablesConfigurator.TemperatureUnit = objMyTable.TempUnitSetup
                m_objTablesConfigurator.WeightUnit = objMyTable.WeightUnitSetup
                m_objTablesConfigurator.CapacityUnit = objMyTable.CapacityUnitSetup
                m_objTablesConfigurator.LengthUnit = objMyTable.LengthUnitSetup
                m_enumVentMode = objMyTable.VentMode
                m_objTablesConfigurator.GrowingZone = objMyTable.GrowingZones
                m_objTablesConfigurator.NaturalVentilation = objMyTable.NaturalVent
                m_objTablesConfigurator.TunnelVentilation = objMyTable.Tunnel
                m_objTablesConfigurator.MinimumVentilation = objMyTable.MinimumVent
                m_objTablesConfigurator.PressureUnit = objMyTable.PressUnitSetup
                m_objTablesConfigurator.FeedCycleInCycle = objMyTable.FeedCycleInCycle
                m_objTablesConfigurator.CurveSelector = objMyTable.CurveSelector
                m_objTablesConfigurator.ScaleMode = objMyTable.ScaleMode
                m_objTablesConfigurator.LevelControl = objMyTable.LevelControl

                ' Breeder controllers switch to the second breeder production type and gain hot
                ' key 10, the egg room. ContainsKey stops a repeated read from adding the key
                ' twice.
                If Me.IsBreeder = True Then
                    m_objTablesConfigurator.ProductionType = PP_ProductionType.PP_Breeder_Production2
                    If Not m_listStrHotHeysCaptionKeys.ContainsKey(10) Then m_listStrHotHeysCaptionKeys.Add(10, "PP_EggRoom")
                End If

                ' Hot key 7 is added only when level control is by weight, and only once.
                If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.By_Weight AndAlso Not m_listStrHotHeysCaptionKeys.ContainsKey(7) Then
                    m_listStrHotHeysCaptionKeys.Add(7, "HK_AirStatus")
                End If

                Try
                    ' The PCI data is wrapped and rethrown on failure. The outer Catch then logs
                    ' it and marks the configuration load as failed, so the relay and analog
                    ' layouts below are not filled.
                    _PCI = New Controller_403_Tables.PCI_Info(objMyTable.PCI)

                    _PCI.InitializeTable(m_objTablesConfigurator)

                    ' Whether a relay extension card is present is kept for later use. The number
                    ' of analog input cards and the emergency card slots go into the configurator.
                    _RelayExtensionExist = _PCI.CardExist(Ralsator.modConsts.CARDS_NAMES.RelayExtetention)

                    m_objTablesConfigurator.NofAnalogInputCards = _PCI.NumberOfAnalogInputCards
                    m_objTablesConfigurator.EmergencyCardSlotLocation = objMyTable.EmergencyCardSlotLocation
                    m_enumListRelaySwitchCardType = _PCI.ListRelaySwitchCardType()

                Catch ex As Exception
                    Throw New Exception("While getting PCI_Info:" + ex.ToString())
                End Try

                'Populate Relay Layout
                For i = 1 To 80
                    ' Each relay slot is copied on its own. A bad index is logged and the loop
                    ' goes on, so one failure leaves only that slot unchanged.
                    Try
                        _RelaysLayout(i) = objMyTable.Relay(i)
                    Catch ex As Exception
                        Utilities.WriteErrorToFile("", "", m_intControllerNumber, 0, "Problem coping relays functions: index=" + i.ToString + " error:" + ex.Message, 0, False, "", False)
                    End Try
                Next

                'Populate Analog Outputs Layout
                ' Cleared first so a repeated read does not add a second set of eight outputs.
                m_arrayObjAnalogOutput.Clear()
                For i = 0 To 7
                    m_arrayObjAnalogOutput.Add(objMyTable.AnalogOut(i))
                Next
                ' The configurator gets an array copy of the eight outputs.
                ' SetLightsDisplayStatusesOnMainScreen reads the list itself.
                m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray()

                m_enumEmptyHouse = objMyTable.EmptyHouseMode

                m_objTablesConfigurator.ZeroPressure = objMyTable.Zero_Pressure
                m_floatTemperatueReminderChange = objMyTable.Reminder
                m_intControllerReferenceSetTemperature = objMyTable.Temp

                ' Scale layout is read last, only after a successful read.
                ReadScaleLayout()

            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("Platinum 4.08", "ReceiveOnce_Lite", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
            m_boolLoadConfigProcessSucceded = False
        End Try
        ' Runs whether the read succeeded or failed, so the main screen data is always set up
        ' after this call.
        InitMainScreenTableData()
    End Sub

    Public Overrides Sub InitiateTablePreferences()
        Try
            ' The base preferences are set first. This model then adds its relay-name lookup, so
            ' relay names go through GetRelayLanguageString.
            MyBase.InitiateTablePreferences()
            CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).SetRelayLanguageGetStringFunction = AddressOf GetRelayLanguageString
            ' _PCI exists only after ReceiveOnce_Lite has reached the PCI step. Before that, relay
            ' card info is left as the base set it.
            If _PCI IsNot Nothing Then
                m_objTablesConfigurator.RelaysCardInfo = _PCI.GetRelayCardsInfoList()
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("Controller", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a relay code into a language key in three ranges. Codes below 188 and above 267 use
    ''' the enum member name; a code with no member gives its number as the name. Codes 188 to 267
    ''' are numbered from 1: 188 gives RelayCode_AS_RELAY_1 and 267 gives RelayCode_AS_RELAY_80.
    ''' </summary>
    Protected Overrides Function GetRelayLanguageString(ByVal RelayCode As Integer) As String
        Dim RelayEnumCode As Controller_408_Tables.modConsts.Relays
        If RelayCode < 188 Then
            RelayEnumCode = RelayCode
            Return m_objRelaysLanguage("RelayCode_" + RelayEnumCode.ToString)
        ElseIf RelayCode <= 267 Then
            Return m_objRelaysLanguage("RelayCode_AS_RELAY_" + CStr(RelayCode - 188 + 1))
        ElseIf RelayCode > 267 Then
            RelayEnumCode = RelayCode
            Return m_objRelaysLanguage("RelayCode_" + RelayEnumCode.ToString)
        End If

    End Function

    ''' <summary>
    ''' Each menu override below handles its own keys in the same way. It creates the table, clears
    ''' the key, and always calls the base, so the base receives an empty key for tables handled
    ''' here.
    ''' </summary>
    Protected Overrides Sub ControlMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Egg Room"
                TableObj = New Controller_408_Tables.EggRoom
                RequestedTableKey = ""
        End Select
        MyBase.ControlMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Emergency Setting"
                ' The key is cleared even when no emergency card exists. In that case only a
                ' message is shown and no table is created.
                RequestedTableKey = ""
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then
                    TableObj = New Controller_408_Tables.EmergencySetting_PCI
                    ' Related tables are added to _TableRelatedObjectList next to the main table,
                    ' for the table's initialisation to use.
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_EmergencySet)
                Else
                    MessageBox.Show(m_objLanguageControl("Emergency_Card_Not_Exist"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Temp And Timer Settings"
                TableObj = New Controller_408_Tables.TempTimerSettings
                _TableRelatedObjectList.Add(New Controller_405_Tables.STD)
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""
        End Select
        MyBase.DeviceMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub InstallMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Analog Sensors"
                TableObj = New Controller_408_Tables.AnalogSensors
                RequestedTableKey = ""
            Case "Temp Definition"
                TableObj = New Controller_408_Tables.TempDefinition
                RequestedTableKey = ""
        End Select

        MyBase.InstallMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ServiceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Humidity Calibration"
                TableObj = New Controller_408_Tables.HumidityFactor
                _TableRelatedObjectList.Add(New Controller_408_Tables.HumidityReading)
                RequestedTableKey = ""
        End Select
        MyBase.ServiceMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Same pattern as the menu overrides, but it sets the table passed by reference, not TableObj.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Egg Room"
                _TableObj = New Controller_408_Tables.HistoryEggRoom
                RequestedTableKey = ""
        End Select
        MyBase.SetReferenceToHistoryCommand(_TableObj, RequestedTableKey)
    End Sub

    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As System.Collections.Generic.List(Of Object), _
                                                        ByVal ClearRelayted As Boolean)
        Try
            ' Related objects from earlier requests are cleared before the collect tables are
            ' initialised against the list.
            ClearTableRelatedObjectsList()
            ' The egg room history is collected only when it is selected and the production type
            ' is breeder. That type is set only in ReceiveOnce_Lite.
            If (IsTableSelectForCollect("Egg Room") And m_objTablesConfigurator.ProductionType = PP_ProductionType.PP_Breeder_Production2) Then
                AddCollectTableToCollectList(ListCollectTables, "Egg Room", New Controller_408_Tables.HistoryEggRoom())
            End If
            ' Every table in the list, including ones added before this call, is initialised here.
            ' The configurator's TableName is set to each table's own name just before its
            ' InitializeTable. The list holds Object, so these calls are late bound.
            For i = 0 To ListCollectTables.Count - 1
                Dim tmpTableName As String = ListCollectTables(i).TableName
                m_objTablesConfigurator.TableName = tmpTableName
                ListCollectTables(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Next
            ' Passes False, so the base is not asked to clear related objects again.
            MyBase.Collect_CreateTablesObjects(ListCollectTables, False)
        Catch ex As Exception
            ' Any failure is rethrown as a new exception carrying the original's text, so the
            ' caller must handle it.
            Throw New Exception(ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)

        Try
            ' hot_key is a Byte and never negative, so the related objects list is always cleared
            ' here.
            If hot_key > -1 Then
                ClearTableRelatedObjectsList()
            End If

            Select Case hot_key
                Case 10
                    HotKeyTable = New Controller_408_Tables.HK_EggRoom
                    ' Setting the key to 255 after a match means the base call receives 255
                    ' instead of the handled key.
                    hot_key = 255
                Case Controller_406_Tables.HotKeysValues.Light
                    ' Which light hot-key table is used depends on the configurator's
                    ' controller-type flag.
                    If m_objTablesConfigurator.ArmControllerType Then
                        HotKeyTable = New Controller_408_Tables.HK_Light
                    Else
                        HotKeyTable = New Controller_408_Tables.HK_Light_XA
                    End If
                    hot_key = 255
            End Select

            MyBase.CreateRequestedHotKey(hot_key, HotKeyTable)
        Catch ex As Exception
            Utilities.WriteErrorToFile("Platinum 4.08", "CreateRequestedHotKey", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    Protected Overrides Sub ControlMenuTablesSetPointReference()
        ' Picks the set-point table matching the current TableObj. For MinMaxLevel with a level
        ' control that is neither soft nor by weight, SetTableObj is left unchanged and the base
        ' is not called.
        If TypeOf (TableObj) Is Controller_408_Tables.EggRoom Then
            SetTableObj = New Controller_408_Tables.EggRoomSetPoint
        ElseIf TypeOf (TableObj) Is Controller_403_Tables.MinMaxLevel Then
            If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.Soft Then
                SetTableObj = New Controller_403_Tables.Sys_SoftMinMaxLevel
            ElseIf m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.By_Weight Then
                SetTableObj = New Controller_408_Tables.Sys_ByWeightMinMaxLevel
            End If
        Else
            MyBase.ControlMenuTablesSetPointReference()
        End If

    End Sub

    Protected Overrides Sub DeviceMenuTablesSetPointReference()
        If TypeOf (TableObj) Is Controller_406_Tables.WaterAndFeed Then
            SetTableObj = New Controller_408_Tables.Sys_WaterAndFeed
        Else
            MyBase.DeviceMenuTablesSetPointReference()
        End If

    End Sub

    Public Overrides Sub UpdateVariables()
        If Not SetTableObj Is Nothing Then
            ' For the feed inventory table, the variables it reports are copied by index into the
            ' configurator's FeedInventory. The base update is then skipped.
            If (CheckTableObjName(SetTableObj, "Sys_FeedInventory", Nothing)) Then
                ' Cleared first so entries from an earlier call are not copied again.
                m_objUpdateVariablesList.Clear()
                SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                For i As Integer = 0 To m_objUpdateVariablesList.Count - 1
                    m_objTablesConfigurator.FeedInventory(i) = m_objUpdateVariablesList(i)
                Next
                Exit Sub
            End If
        End If
        MyBase.UpdateVariables()
    End Sub

    Protected Overrides Function GetRelaysNames() As List(Of String)
        ' The names come from this model's relay enum, ordered by their underlying values.
        Return New List(Of String)([Enum].GetNames(GetType(Controller_408_Tables.modConsts.Relays)))
    End Function

    Protected Overrides Function GetAnalogSensorsCodes() As List(Of String)
        Return New List(Of String)([Enum].GetNames(GetType(Controller_408_Tables.modConsts.AnalogSensorsCodes)))
    End Function

    ''' <summary>
    ''' Passes the message assembly to the base initiator and adds nothing of its own. It gives this
    ''' model its own configurator type, built in the constructor.
    ''' </summary>
    Public Class PP4_08TablesPreferencesInitiatorObj
        Inherits cControl2_23.PP2_23TablesPreferencesInitiatorObj

        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub
    End Class

End Class
