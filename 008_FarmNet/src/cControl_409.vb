Public Class cControl_409
    Inherits cControl_408
    ''' <summary>
    ''' Feed scale mode. It is read from the controller in ReceiveOnce_Lite, can be replaced when a
    ''' ScaleLayout table is updated, and is pushed to the configurator in InitiateTablePreferences.
    ''' </summary>
    Private m_enumFeedScale As DalnoMex.FeedScale
    Protected m_snlArrayFeedInventory As Single()
    Private VariablesList As List(Of Object)

    Public Sub New(ByVal control As cController)
        MyBase.New(control)
        ' Registers "FeedingPlan" as a table that has a set-point counterpart;
        ' DeviceMenuTablesSetPointReference pairs FeedingPlan with Sys_FeedPlan.
        m_listStrTablesWithSetPoint.Add("FeedingPlan")
        ' The four main-screen light keys are mapped to fixed device IDs;
        ' SetLightsDisplayStatusesOnMainScreen goes through the same four keys in the same order.
        Me.m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of DalnoMex.MainScreenParametersKeys, Short)

        Me.m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.pp_light1, 148)
        Me.m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.pp_light2, 149)
        Me.m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.pp_light3, 150)
        Me.m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.pp_light4, 151)
        ' The new 4.09 configurator is built from the CommunicationMessageAssembly of the
        ' configurator it replaces, so the base constructor must already have assigned
        ' m_objTablesConfigurator, or this line throws.
        m_objTablesConfigurator = New PP4_09TablesPreferencesInitiatorObj(m_objTablesConfigurator.CommunicationMessageAssembly)
    End Sub

    ''' <summary>
    ''' Initialize the main screen obj PP_08. 
    ''' </summary>
    Public Overrides Sub CreateMainScreenObject()
        ' Uses the 4.08 main-screen table, so main-screen readings such as EggRoomHumidity,
        ' CurtainPosition and LightStatus come from that type.
        m_objMainScreen = New Controller_408_Tables.MainScreen()
    End Sub

    Protected Overrides Sub ShowSensorsParametersValuesInMainScreen()
        ' The base values are filled in first; the 4.09 additions (humidity sensor status, egg
        ' room readings and four feed inventories) follow.
        MyBase.ShowSensorsParametersValuesInMainScreen()
        m_objTablesConfigurator.HumiditySensorsStatus = m_objMainScreen.HumiditySensorStatus
        m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_egg_room_humidity, m_objMainScreen.EggRoomHumidity, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_egg_room_temp, m_objMainScreen.EggRoomTemperature, m_intControllerNumber)
        ' FeedInventory must hold at least four entries here; UpdateVariables writes these same
        ' entries when a Sys_FeedInventory set point is saved.
        m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_feed_inventory1, m_objTablesConfigurator.FeedInventory(0), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_feed_inventory2, m_objTablesConfigurator.FeedInventory(1), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_feed_inventory3, m_objTablesConfigurator.FeedInventory(2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_feed_inventory4, m_objTablesConfigurator.FeedInventory(3), m_intControllerNumber)
    End Sub

    Protected Overrides Sub ShowRelaysParametersValuesInMainScreen()
        Try
            ' Each line below writes one main-screen key with the string from count_active_relays
            ' for a relay code range. It is a number of active relays, an on/off word, or "- - -"
            ' when no relay in the range is in the layout. Any exception skips all later keys and
            ' is only logged.
            Dim LastRelay As Controller_409_Tables.modConsts.Relays = CType(16, Controller_409_Tables.modConsts.Relays)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_number_fans, count_active_relays(Controller_409_Tables.modConsts.Relays.HEAT1, LastRelay, 1), m_intControllerNumber)
            LastRelay = CType(62, Controller_409_Tables.modConsts.Relays)
            ' Step 3 visits every third code from RADIANT1LOW up to 62.
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_stir_fans_investigated, count_active_relays(Controller_409_Tables.modConsts.Relays.RADIANT1LOW, LastRelay, index_step:=3), m_intControllerNumber)
            LastRelay = Controller_409_Tables.modConsts.Relays.RADIANT16HIGH
            ' Same every-third-code walk as the previous line, starting at RADIANT1HIGH and
            ' stopping once the code passes RADIANT16HIGH.
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_stir_fans_working, count_active_relays(Controller_409_Tables.modConsts.Relays.RADIANT1HIGH, Controller_409_Tables.modConsts.Relays.RADIANT16HIGH, index_step:=3), m_intControllerNumber)
            ' The range starts at raw code 65, not a named relay, and runs to TUN_FAN20.
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_fogger_pumps_limit, count_active_relays(65, Controller_409_Tables.modConsts.Relays.TUN_FAN20, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_vent_exhaust, count_active_relays(Controller_409_Tables.modConsts.Relays.EXH_FAN1, Controller_409_Tables.modConsts.Relays.EXH_FAN10, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_ventex_fans_tunnel, count_active_relays(Controller_409_Tables.modConsts.Relays.STIRFAN1, Controller_409_Tables.modConsts.Relays.STIRFAN15, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_tunnel_tempering_level, count_active_relays(Controller_409_Tables.modConsts.Relays.COOL1, Controller_409_Tables.modConsts.Relays.COOL4, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_cooling_pressure_pumps_limit, count_active_relays(Controller_409_Tables.modConsts.Relays.COOL_PAD1, Controller_409_Tables.modConsts.Relays.COOL_PAD4, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_adiabatic_fogging_speed, count_active_relays(Controller_409_Tables.modConsts.Relays.FOGGER1, Controller_409_Tables.modConsts.Relays.FOGGER4, 1), m_intControllerNumber)
            ' Curtain positions 1 to 8 come straight from the main-screen table (indexes 0 to 7),
            ' not from relay states.
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain1_position, m_objMainScreen.CurtainPosition(0), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain2_position, m_objMainScreen.CurtainPosition(1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain3_position, m_objMainScreen.CurtainPosition(2), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain4_position, m_objMainScreen.CurtainPosition(3), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain5_position, m_objMainScreen.CurtainPosition(4), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain6_position, m_objMainScreen.CurtainPosition(5), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain7_position, m_objMainScreen.CurtainPosition(6), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_curtain8_position, m_objMainScreen.CurtainPosition(7), m_intControllerNumber)
            ' Single-code ranges with return_on_off_string set to True give the on or off word
            ' instead of a count of 1.
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_light_timer_after_dark, count_active_relays(Controller_409_Tables.modConsts.Relays.EXT_SYS1, Controller_409_Tables.modConsts.Relays.EXT_SYS1, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_light_timer_halogen, count_active_relays(Controller_409_Tables.modConsts.Relays.EXT_SYS2, Controller_409_Tables.modConsts.Relays.EXT_SYS2, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_light_timer_incandescent, count_active_relays(Controller_409_Tables.modConsts.Relays.EXT_SYS3, Controller_409_Tables.modConsts.Relays.EXT_SYS3, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_light_timer_blue, count_active_relays(Controller_409_Tables.modConsts.Relays.EXT_SYS4, Controller_409_Tables.modConsts.Relays.EXT_SYS4, 1, True), m_intControllerNumber)
            ' Light keys need the analog output percentage as well as the relay state, so a
            ' separate method writes them.
            SetLightsDisplayStatusesOnMainScreen()
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_emitter_status1, count_active_relays(Controller_409_Tables.modConsts.Relays.WATER1, Controller_409_Tables.modConsts.Relays.WATER4, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_emitter_status2, count_active_relays(Controller_409_Tables.modConsts.Relays.FEED1, Controller_409_Tables.modConsts.Relays.FEED4, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(DalnoMex.MainScreenParametersKeys.pp_h_emitter_status1, count_active_relays(Controller_409_Tables.modConsts.Relays.AUGER1, Controller_409_Tables.modConsts.Relays.AUGER4, 1), m_intControllerNumber)
            ' These keys are cast from raw numbers and use raw relay codes. Each range is walked
            ' the same way as the named ranges above.
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(189, DalnoMex.MainScreenParametersKeys), count_active_relays(188, 188, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(185, DalnoMex.MainScreenParametersKeys), count_active_relays(163, 163, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(186, DalnoMex.MainScreenParametersKeys), count_active_relays(164, 164, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(187, DalnoMex.MainScreenParametersKeys), count_active_relays(165, 174, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(203, DalnoMex.MainScreenParametersKeys), count_active_relays(183, 183, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(204, DalnoMex.MainScreenParametersKeys), count_active_relays(184, 185, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(205, DalnoMex.MainScreenParametersKeys), count_active_relays(186, 186, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(206, DalnoMex.MainScreenParametersKeys), count_active_relays(187, 187, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(CType(188, DalnoMex.MainScreenParametersKeys), count_active_relays(179, 182, 1), m_intControllerNumber)

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("Platinum 4.09", "ShowRelaysParametersValuesInMainScreen", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub SetLightsDisplayStatusesOnMainScreen()
        Try
            Dim relay = Controller_409_Tables.modConsts.Relays.LIGHT1
            ' Analog output codes 5 to 8, one per light. The entry for a light is picked by that
            ' light's offset from LIGHT1.
            Dim curr_iw As Controller_409_Tables.modConsts.Analog_Outputs() = {CType(5, Controller_409_Tables.modConsts.Analog_Outputs), CType(6, Controller_409_Tables.modConsts.Analog_Outputs), CType(7, Controller_409_Tables.modConsts.Analog_Outputs), CType(8, Controller_409_Tables.modConsts.Analog_Outputs)}
            ' idx starts at 0 by default and moves up together with relay, so it indexes
            ' LightStatus for the same light.
            Dim idx As Short
            Dim lightStatus As String
            Dim light_on As String
            ' Goes through the four light keys in order, pairing them with relays LIGHT1 to
            ' LIGHT1+3 and with curr_iw(0) to curr_iw(3).
            For Each key As DalnoMex.MainScreenParametersKeys In {DalnoMex.MainScreenParametersKeys.pp_light1, DalnoMex.MainScreenParametersKeys.pp_light2, DalnoMex.MainScreenParametersKeys.pp_light3, DalnoMex.MainScreenParametersKeys.pp_light4}
                ' Reset on every pass so that a percentage found for one light is not carried over
                ' to the next.
                lightStatus = ""
                ' Looks for this light's analog output code among the outputs read in
                ' ReceiveOnce_Lite and uses the lookup result as the condition. When it holds,
                ' lightStatus gets the light's level as a percentage suffix.
                If m_arrayObjAnalogOutput.FirstOrDefault(Function(x)
                                                             ' relay - LIGHT1 runs from 0 to 3 over the
                                                             ' four keys and picks the analog output paired with
                                                             ' that light.
                                                             Return x = curr_iw(relay - Controller_409_Tables.modConsts.Relays.LIGHT1)
                                                         End Function) Then
                    lightStatus = "  " & m_objMainScreen.LightStatus(idx) & "%"
                End If
                ' A single-code range with the on/off flag gives the off word, the on word, or "-
                ' - -" when the light relay is not in the layout.
                light_on = count_active_relays(relay, relay, 1, True)
                ' The percentage is appended only to an on or off word. When the relay is missing
                ' ("- - -") or no analog output matched, the plain relay string is shown. For
                ' example, with the relay on and a level of 40 the key shows the on word followed
                ' by "  40%".
                If (light_on.ToUpper = Language("COMMON_off_on0").ToString.ToUpper Or light_on.ToUpper = Language("COMMON_off_on1").ToString.ToUpper) And lightStatus <> "" Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(key, String.Concat(light_on, lightStatus), m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(key, light_on, m_intControllerNumber)
                End If
                ' The relay code and idx advance together so the next key reads the next light
                ' relay and its own LightStatus entry.
                relay += 1
                idx += 1
            Next
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("Platinum 4.09", "set_main_screen_lights_display", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Walks relay codes from from_relay to to_relay by index_step and maps each code to a slot in
    ''' _RelaysLayout. A result of -1 means the code is not configured and is skipped. It counts
    ''' configured relays whose main-screen status is on. For example, for codes 165 to 174 with
    ''' three of them configured and two of those on, it returns "2", or the on word when
    ''' return_on_off_string is set.
    ''' </summary>
    Protected Overrides Function count_active_relays(ByVal from_relay As Short, ByVal to_relay As Short, Optional index_step As Short = 1, Optional return_on_off_string As Boolean = False) As String
        Dim num_relays_on As Short = 0
        Dim cur_relay As Controller_409_Tables.modConsts.Relays
        Dim index As Integer
        Dim relay_exist As Boolean = False
        ' The loop runs over the enum type with a Step, so a step of 3 visits from, from+3, from+6
        ' and so on, and stops once the code passes to_relay. It does not run at all when
        ' from_relay is greater than to_relay.
        For cur_relay = CType(from_relay, Controller_409_Tables.modConsts.Relays) To CType(to_relay, Controller_409_Tables.modConsts.Relays) Step index_step
            index = DalnoMex.Utilities.RelayIndex(_RelaysLayout, cur_relay)
            If index > -1 Then
                relay_exist = True
                If m_objMainScreen.is_relay_status_on(index) Then
                    num_relays_on = num_relays_on + 1
                End If
            End If
        Next

        ' With no relay on, the result depends on whether any code in the range was configured:
        ' configured gives the off word, and nothing configured gives "- - -".
        If num_relays_on = 0 Then
            If relay_exist Then
                Return Language("COMMON_off_on0")
            End If
            Return "- - -"
        End If
        ' Once at least one relay is on, the on word replaces the count only when the caller asked
        ' for it.
        If return_on_off_string Then
            Return Language("COMMON_off_on1")
        End If
        Return num_relays_on.ToString
    End Function

    ''' <summary>
	''' Receives data from 4.09 controller.
    ''' Used for summary report
	''' </summary>
	Protected Overrides Sub ReceiveOnce_Lite()
        ' Reads the one-time configuration table from the controller. On success it copies units,
        ' modes, card info, relay layout, analog outputs and scale layout into this object and its
        ' configurator. Any failure, including a rethrown card-info error, is logged and sets
        ' m_boolLoadConfigProcessSucceded to False.
        Try

            DalnoMex.Utilities.WriteLoggerFile("Platinum 4.09", "receive_Once", Logger.LoggerLevel.cMostImportand_Error, 0, " Get Receive Once Table (command 144) ")

            Dim index As Integer
            Dim obj_recive_once As Controller_409_Tables.ReceiveOnce
            obj_recive_once = New Controller_409_Tables.ReceiveOnce
            ' The table has to be initialized with the configurator before ReadData, and CopyData
            ' runs before any property is read.
            obj_recive_once.InitializeTable(m_objTablesConfigurator)
            m_boolLoadConfigProcessSucceded = obj_recive_once.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                ' The same object is read through the Controller_403_Tables.ReciveOnce,
                ' SolnoLio.cPlatinumTable and SolnoLio.cTable types to get their properties.
                Dim ReciveOnce As Controller_403_Tables.ReciveOnce = obj_recive_once
                obj_recive_once.CopyData()
                m_objTablesConfigurator.TemperatureUnit = ReciveOnce.TempUnitSetup

                m_objTablesConfigurator.WeightUnit = ReciveOnce.WeightUnitSetup
                m_objTablesConfigurator.CapacityUnit = ReciveOnce.CapacityUnitSetup
                m_objTablesConfigurator.LengthUnit = ReciveOnce.LengthUnitSetup

                Dim platinum As SolnoLio.cPlatinumTable = obj_recive_once
                m_enumVentMode = platinum.VentMode

                m_objTablesConfigurator.GrowingZone = ReciveOnce.GrowingZones
                m_objTablesConfigurator.NaturalVentilation = ReciveOnce.NaturalVent
                m_objTablesConfigurator.TunnelVentilation = ReciveOnce.Tunnel
                m_objTablesConfigurator.MinimumVentilation = ReciveOnce.MinimumVent
                m_objTablesConfigurator.PressureUnit = ReciveOnce.PressUnitSetup
                m_objTablesConfigurator.FeedCycleInCycle = platinum.FeedCycleInCycle
                m_objTablesConfigurator.CurveSelector = platinum.CurveSelector
                m_objTablesConfigurator.ScaleMode = DirectCast(obj_recive_once, SolnoLio.cTable).ScaleMode
                m_objTablesConfigurator.LevelControl = platinum.LevelControl
                m_enumFeedScale = platinum.FeedScale
                ' The production type is set only for breeders; otherwise the configurator keeps
                ' whatever production type it already has.
                If Me.IsBreeder Then
                    m_objTablesConfigurator.ProductionType = DalnoMex.PP_ProductionType.cBreeder
                End If
                ' Hot-key 7 gets the air status caption only under by-weight level control. The
                ' ContainsKey check keeps repeated reads from adding the same key twice.
                If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.cByWeight AndAlso Not m_listStrHotHeysCaptionKeys.ContainsKey(7) Then
                    m_listStrHotHeysCaptionKeys.Add(7, "HK_AirStatus")
                End If
                Try
                    ' Card info is parsed from the PCI data of the same read. Any error inside is
                    ' wrapped and rethrown, which ends the whole method through the outer handler,
                    ' so no relay layout or analog outputs are loaded.
                    _PCI = New Controller_403_Tables.PCI_Info(ReciveOnce.PCI)
                    _PCI.InitializeTable(m_objTablesConfigurator)
                    ' _RelayExtensionExist and m_enumListRelaySwitchCardType are taken from the
                    ' same card list, and InitiateTablePreferences later reads relay card info
                    ' from _PCI.
                    _RelayExtensionExist = _PCI.CardExist(Ralsator.modConsts.CARDS_NAMES.cRelayExtension)
                    m_objTablesConfigurator.NofAnalogInputCards = _PCI.NumberOfAnalogInputCards
                    m_objTablesConfigurator.EmergencyCardSlotLocation = platinum.EmergencyCardSlotLocation

                    m_enumListRelaySwitchCardType = _PCI.ListRelaySwitchCardType
                Catch ex As Exception
                    Throw New Exception("While getting PCI_Info:" & ex.ToString)
                End Try
                ' Relays 1 to 80 are copied into the layout that count_active_relays searches. A
                ' failing index is logged and skipped, so one bad relay does not stop the rest.
                For index = 1 To 80
                    Try
                        _RelaysLayout(index) = obj_recive_once.Relay(index)
                    Catch ex As Exception
                        DalnoMex.Utilities.WriteErrorToFile("", "", m_intControllerNumber, Nothing, "Problem coping relays functions: index=" & index.ToString & " error:" & ex.Message)
                    End Try
                Next index

                ' m_arrayObjAnalogOutput is refilled with eight analog outputs and then pushed to
                ' the configurator as an array.
                m_arrayObjAnalogOutput.Clear()
                For index = 0 To 7
                    m_arrayObjAnalogOutput.Add(ReciveOnce.AnalogOut(index))
                Next index
                ' The configurator gets an array copy of the list; later edits to the list reach
                ' the configurator only when UpdateVariables assigns ToArray again.
                m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
                m_enumEmptyHouse = ReciveOnce.EmptyHouseMode
                m_objTablesConfigurator.ZeroPressure = ReciveOnce.Zero_Pressure
                m_floatTemperatueReminderChange = ReciveOnce.Reminder
                m_intControllerReferenceSetTemperature = ReciveOnce.Temp

                ' The scale layout is a separate read; if it fails, SiloSelected keeps its
                ' previous value and the success flag set above is not changed.
                ReadScaleLayout()
                ' Captions for hot keys 8 and 11 are added on every successful read, without any
                ' mode condition. Key 11 opens HK_FeedScale in CreateRequestedHotKey.
                If Not m_listStrHotHeysCaptionKeys.ContainsKey(8) Then
                    m_listStrHotHeysCaptionKeys.Add(8, "PP_FeedBin")
                End If
                If Not m_listStrHotHeysCaptionKeys.ContainsKey(11) Then
                    m_listStrHotHeysCaptionKeys.Add(11, "PP_FeedScale")
                End If
            End If

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("Platinum 4.09", "ReceiveOnce_Lite", m_intControllerNumber, , ex.ToString)
            m_boolLoadConfigProcessSucceded = False
        End Try
        ' Runs whether the read succeeded or not, so the main-screen table is set up even after a
        ' failed configuration load.
        InitMainScreenTableData()

    End Sub
    ''' <summary>
    ''' Reads the scale layout table from the controller and copies only the selected silo into the
    ''' configurator. It is called from ReceiveOnce_Lite after the configuration read.
    ''' </summary>
    Public Overrides Sub ReadScaleLayout()


        Dim ScaleLayout As New Controller_409_Tables.ScaleLayout
        ScaleLayout.InitializeTable(m_objTablesConfigurator)

        Dim blnRslt As Boolean = True
        ' ReadData returns False on a failed read, and then CopyData and the silo update are
        ' skipped.
        blnRslt = ScaleLayout.ReadData(m_intControllerNumber)

        If blnRslt Then
            ScaleLayout.CopyData()
            m_objTablesConfigurator.SiloSelected = ScaleLayout.SiloSelected
        End If
    End Sub

    Public Overrides Sub InitiateTablePreferences()
        Try
            ' The base preferences are applied first; the 4.09 values below are then set on top of
            ' them.
            MyBase.InitiateTablePreferences()
            m_objTablesConfigurator.MemoryVersion = m_intControllerMemoryVersion
            Dim t As SolnoLio.TablesPreferencesInitiator = m_objTablesConfigurator
            ' The configurator gets this class's relay naming method as a callback, so relay
            ' captions follow the 4.09 code ranges in GetRelayLanguageString.
            t.SetRelayLanguageGetStringFunction = AddressOf GetRelayLanguageString
            ' m_enumFeedScale is the value read in ReceiveOnce_Lite or the one last saved from a
            ' ScaleLayout table in UpdateVariables.
            m_objTablesConfigurator.FeedScale = m_enumFeedScale
            ' _PCI is set only once the card info has been parsed in ReceiveOnce_Lite, so relay
            ' card info is left untouched before then.
            If _PCI IsNot Nothing Then
                m_objTablesConfigurator.RelaysCardInfo = _PCI.GetRelayCardsInfoList()
            End If

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("Controller", "InitiateTablePreferences", m_intControllerNumber, Nothing, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the language key for a relay code in three ranges. Codes below 189 and above 268 use
    ''' the 4.09 Relays enum name. Codes 189 to 268 are numbered from 1 as "RelayCode_AS_RELAY_n",
    ''' so 189 gives n=1, 200 gives n=12 and 268 gives n=80.
    ''' </summary>
    Protected Overrides Function GetRelayLanguageString(ByVal RelayCode As Integer) As String
        Dim strRelayLanguage As String
        Dim en_relayCode As Controller_409_Tables.modConsts.Relays
        If RelayCode < 189 Then
            en_relayCode = CType(RelayCode, Controller_409_Tables.modConsts.Relays)
            ' For a code with no matching enum member, ToString gives the number itself, so the
            ' key becomes "RelayCode_" followed by the digits.
            strRelayLanguage = CStr(Me.m_objRelaysLanguage("RelayCode_" & en_relayCode.ToString))
        ElseIf RelayCode <= 268 Then
            strRelayLanguage = CStr(Me.m_objRelaysLanguage("RelayCode_AS_RELAY_" & (RelayCode - 189 + 1)))
        ElseIf RelayCode > 268 Then
            en_relayCode = CType(RelayCode, Controller_409_Tables.modConsts.Relays)
            strRelayLanguage = CStr(Me.m_objRelaysLanguage("RelayCode_" & en_relayCode.ToString))
        End If
        Return strRelayLanguage
    End Function

    ''' <summary>
    ''' Opens the corresponded Controller Menu table.
    ''' </summary>
    ''' <param name="RequestedTableKey">Requested table key</param>
    Protected Overrides Sub ControlMenuTables(ByRef RequestedTableKey As String)

        ' Each case sets TableObj, adds the related tables it needs, and clears RequestedTableKey.
        ' The emptied key is then passed to the base override.
        Select Case RequestedTableKey

            Case "System Parameters"
                ' Both branches build the same SystemParameters table and related list. The only
                ' difference is the CO2 table: Sys_CO2New at or above cBelow230 memory, Sys_CO2
                ' below it, matching the choice in ControlMenuTablesSetPointReference.
                If m_objTablesConfigurator.MemoryVersion >= DalnoMex.Memory_Version.cBelow230 Then
                    TableObj = New Controller_409_Tables.SystemParameters
                    _TableRelatedObjectList.AddRange(New Object() {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_Temp_Curve, New Controller_403_Tables.Sys_RadiantHeaters, _
                                                    New Controller_403_Tables.Sys_VentilationLevels, New Controller_403_Tables.Sys_StirFan, New Controller_406_Tables.Sys_StaticPressure, New Controller_403_Tables.Sys_CoolPad, _
                                                     New Controller_403_Tables.Sys_Foggers, New Controller_409_Tables.Sys_Humidity, _
                                                      New Controller_403_Tables.Sys_SoftMinMaxLevel, New Controller_406_Tables.Sys_VentAndCurtainLevels, New Controller_406_Tables.Sys_Light, _
                                                      New Controller_403_Tables.Sys_EmergencySet, New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer, New Controller_409_Tables.Sys_CO2New, New Controller_403_Tables.Sys_WaterAndFeed, _
                                                       New Controller_405_Tables.Sys_STDFoggers, New Controller_405_Tables.Sys_STDVar_Speed, New Controller_406_Tables.Sys_VariabletHeaters})

                Else
                    TableObj = New Controller_409_Tables.SystemParameters
                    _TableRelatedObjectList.AddRange(New Object() {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_Temp_Curve, New Controller_403_Tables.Sys_RadiantHeaters, _
                                                    New Controller_403_Tables.Sys_VentilationLevels, New Controller_403_Tables.Sys_StirFan, New Controller_406_Tables.Sys_StaticPressure, New Controller_403_Tables.Sys_CoolPad, _
                                                     New Controller_403_Tables.Sys_Foggers, New Controller_409_Tables.Sys_Humidity, _
                                                      New Controller_403_Tables.Sys_SoftMinMaxLevel, New Controller_406_Tables.Sys_VentAndCurtainLevels, New Controller_406_Tables.Sys_Light, _
                                                      New Controller_403_Tables.Sys_EmergencySet, New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer, New Controller_409_Tables.Sys_CO2, New Controller_403_Tables.Sys_WaterAndFeed, _
                                                       New Controller_405_Tables.Sys_STDFoggers, New Controller_405_Tables.Sys_STDVar_Speed, New Controller_406_Tables.Sys_VariabletHeaters})

                End If
                RequestedTableKey = ""
            Case "Egg Room"
                TableObj = New Controller_408_Tables.EggRoom
                RequestedTableKey = ""

        End Select

        MyBase.ControlMenuTables(RequestedTableKey)

    End Sub

    ''' <summary>
    ''' Opens the corresponded Device Menu table.
    ''' </summary>
    ''' <param name="RequestedTableKey">Requested table key</param>
    Protected Overrides Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        ' Handles four device menu keys. Every handled key is cleared even when no table is
        ' opened, and the key is then passed to the base override.
        Select Case RequestedTableKey

            Case "Emergency Setting"
                RequestedTableKey = ""

                ' Opens the emergency table only when the controller reported at least one
                ' emergency card slot. Otherwise it shows a message and leaves TableObj unchanged.
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then

                    TableObj = New Controller_408_Tables.EmergencySetting_PCI
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_EmergencySet)
                Else
                    MessageBox.Show(CStr(m_objLanguageControl("Emergency_Card_Not_Exist")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Temp And Timer Settings"
                TableObj = New Controller_409_Tables.TempTimerSettings
                _TableRelatedObjectList.Add(New Controller_405_Tables.STD)
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""
            Case "Feeding Plan"
                TableObj = New Controller_409_Tables.FeedingPlan

                RequestedTableKey = ""
            Case "Water And Feed"

                ' The water and feed table opens only when the matching relay group exists.
                ' Otherwise "~" in the language text is turned into line breaks and the text is
                ' shown as a message.
                If Me.CheckRelayGroupExisiting(DalnoMex.RelayGruop.RG_WatAndFeed) = DalnoMex.RelayGroupExistingStatus.grsExisd Then
                    TableObj = New Controller_409_Tables.WaterAndFeed
                Else
                    Dim message As String = m_objLanguageControl("PP_Massage_WaterAndFeed").ToString.Replace("~", vbNewLine)
                    MessageBox.Show(message, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                RequestedTableKey = ""

        End Select
        MyBase.DeviceMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Opens the corresponded Manage Menu table.
    ''' </summary>
    ''' <param name="RequestedTableKey">Requested table key</param>
    Protected Overrides Sub ManageMenuTables(ByRef RequestedTableKey As String)
        ' Feed Inventory opens with week-of-flock, active-silo and main-screen tables as related
        ' objects. ManagementMenuTablesSetPointReference later pairs it with Sys_FeedInventory.
        Select Case RequestedTableKey
            Case "Feed Inventory"
                RequestedTableKey = ""
                TableObj = New Controller_403_Tables.FeedInventory
                _TableRelatedObjectList.Add(New Ralsator.WeekOfFlock)
                _TableRelatedObjectList.Add(New Ralsator.ActiveSilo)
                _TableRelatedObjectList.Add(New Controller_408_Tables.MainScreen)
        End Select
        MyBase.ManageMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Opens the corresponded Scale Menu table.
    ''' </summary>
    ''' <param name="RequestedTableKey">Requested table key</param>
    Protected Overrides Sub ScaleMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey

            Case "Scale Layout"
                TableObj = New Controller_409_Tables.ScaleLayout
                RequestedTableKey = ""


            ' The scale test and calibration tables both take a ScaleLayout table as a related
            ' object.
            Case "Scale Test"
                TableObj = New Controller_409_Tables.ScaleTest
                _TableRelatedObjectList.Add(New Controller_409_Tables.ScaleLayout)
                RequestedTableKey = ""

            Case "Scale Calibration"
                TableObj = New Controller_409_Tables.ScaleCalibration
                _TableRelatedObjectList.Add(New Controller_409_Tables.ScaleLayout)
                RequestedTableKey = ""

        End Select
        MyBase.ScaleMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Opens the corresponded Install Menu table.
    ''' </summary>
    ''' <param name="RequestedTableKey">Requested table key</param>
    Protected Overrides Sub InstallMenuTables(ByRef RequestedTableKey As String)
        ' Install menu keys map to 4.08 analog sensors and to 4.09 digital sensors, analog output
        ' and temperature definition tables. When an AnalogOutput table is saved, UpdateVariables
        ' copies its values into m_arrayObjAnalogOutput.
        Select Case RequestedTableKey
            Case "Analog Sensors"

                TableObj = New Controller_408_Tables.AnalogSensors
                RequestedTableKey = ""

            Case "Digital Sensors"
                TableObj = New Controller_409_Tables.DigitalSensors
                RequestedTableKey = ""

            Case "Analog Output"
                TableObj = New Controller_409_Tables.AnalogOutput
                RequestedTableKey = ""
                RequestedTableKey = ""

            Case "Temp Definition"
                TableObj = New Controller_409_Tables.TempDefinition
                RequestedTableKey = ""

        End Select
        MyBase.InstallMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Opens the corresponded Service Menu table.
    ''' </summary>
    ''' <param name="RequestedTableKey">Requested table key</param>
    Protected Overrides Sub ServiceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            ' Humidity calibration opens the 4.08 humidity factor table with a humidity reading
            ' table as its related object.
            Case "Humidity Calibration"
                TableObj = New Controller_408_Tables.HumidityFactor
                _TableRelatedObjectList.Add(New Controller_408_Tables.HumidityReading)
                RequestedTableKey = ""
        End Select
        MyBase.ServiceMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Set the reference to history table according specific requested table 
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        ' Only Egg Room gets a 4.09-level history table; any other key goes to the base override
        ' unchanged.
        Select Case RequestedTableKey
            Case "Egg Room"
                _TableObj = New Controller_408_Tables.HistoryEggRoom
                RequestedTableKey = ""
        End Select
        MyBase.SetReferenceToHistoryCommand(_TableObj, RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Initialize the relevant obj according to hot_key.
    ''' </summary>
    ''' <param name="hot_key">The number of command</param>
    ''' <param name="HotKeyTable">The initialized table obj</param>
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)
        Try

            If hot_key > -1 Then
                ' Clears the related-table list before a new hot-key table is chosen, so no
                ' related objects from an earlier table remain.
                ClearTableRelatedObjectsList()
            End If

            ' Hot keys 10 and 11 create their tables here. hot_key is then set to 255 before the
            ' base call, and any other value reaches the base override as it was.
            Select Case hot_key
                Case 10
                    HotKeyTable = New Controller_408_Tables.HK_EggRoom
                    hot_key = 255
                Case 11
                    HotKeyTable = New Controller_409_Tables.HK_FeedScale
                    hot_key = 255
                Case Else
            End Select
            MyBase.CreateRequestedHotKey(hot_key, HotKeyTable)
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("Platinum 4.09", "CreateRequestedHotKey", m_intControllerNumber, , ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Initialize the relevant set point table object according to the current Controller table object.
    ''' </summary>
    Protected Overrides Sub ControlMenuTablesSetPointReference()
        'In pp 408 the temperature was replaced to Eggroom temp
        If TypeOf TableObj Is Controller_408_Tables.EggRoom Then
            ' Egg Room replaces the temperature screen here, so its set-point table is
            ' EggRoomSetPoint.
            SetTableObj = New Controller_408_Tables.EggRoomSetPoint

        ElseIf TypeOf TableObj Is Controller_405_Tables.HumidityTreatment Then
            SetTableObj = New Controller_409_Tables.Sys_Humidity

        Else
            ' The CO2 set-point table depends on memory version, in the same way as the System
            ' Parameters list. The base override is still called afterwards because the CO2 table
            ' is not a MinMaxLevel.
            If TypeOf TableObj Is Controller_403_Tables.CO2Treatment Then
                If m_objTablesConfigurator.MemoryVersion >= DalnoMex.Memory_Version.cBelow230 Then
                    SetTableObj = New Controller_409_Tables.Sys_CO2New
                Else
                    SetTableObj = New Controller_409_Tables.Sys_CO2
                End If
            End If

            If TypeOf TableObj Is Controller_403_Tables.MinMaxLevel Then
                'In PP4.03 - TableObj is shared between Temp_treatment and CO2_treatment
                'The case is by if its boosting temperature
                If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.cByVentilation Then
                    SetTableObj = New Controller_403_Tables.Sys_SoftMinMaxLevel
                ElseIf m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.cByWeight Then
                    SetTableObj = New Controller_408_Tables.Sys_ByWeightMinMaxLevel
                End If
            Else
                MyBase.ControlMenuTablesSetPointReference()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Initialize the relevant set point table object according to the current Management table object.
    ''' </summary>
    Protected Overrides Sub ManagementMenuTablesSetPointReference()
        ' Feed inventory pairs with the 4.09 Sys_FeedInventory set point, and a 4.09
        ' FeedQuantityUpdate is added as a related object.
        If TypeOf TableObj Is Controller_403_Tables.FeedInventory Then
            SetTableObj = New Controller_409_Tables.Sys_FeedInventory
            _TableRelatedObjectList.Add(New Controller_409_Tables.FeedQuantityUpdate)

        Else
            MyBase.ManagementMenuTablesSetPointReference()
        End If
    End Sub

    ''' <summary>
    ''' Initialize the relevant set point table object according to the current Device table object.
    ''' </summary>
    Protected Overrides Sub DeviceMenuTablesSetPointReference()
        ' Water and feed and feeding plan tables get their set-point tables here; any other table
        ' goes to the base override.
        If TypeOf TableObj Is Controller_409_Tables.WaterAndFeed Then
            SetTableObj = New Controller_408_Tables.Sys_WaterAndFeed

        ElseIf TypeOf TableObj Is Controller_409_Tables.FeedingPlan Then
            SetTableObj = New Controller_409_Tables.Sys_FeedPlan

        Else
            MyBase.DeviceMenuTablesSetPointReference()
        End If
    End Sub

    ''' <summary>
    ''' Assign updated data from the set point table to the configuration table.
    ''' </summary>
    Public Overrides Sub UpdateVariables()
        ' Three separate paths. A Sys_FeedInventory set point updates the feed inventory entries.
        ' An AnalogOutput table updates the analog output list. Anything else goes to the base
        ' update, after a ScaleLayout table has first updated the feed scale and silo. The base
        ' update is called only on that last path.
        If SetTableObj IsNot Nothing AndAlso CheckTableObjName(SetTableObj, "Sys_FeedInventory") Then
            m_objUpdateVariablesList.Clear()
            SetTableObj.UpdateVariables(m_objUpdateVariablesList)

            ' Copies the entries by position. The configurator's FeedInventory must have at least
            ' as many entries as the set-point table returned; an empty list changes nothing.
            For Index As Integer = 0 To m_objUpdateVariablesList.Count - 1
                m_objTablesConfigurator.FeedInventory(Index) = m_objUpdateVariablesList(Index)
            Next

        Else

            If CheckTableObjName(TableObj, "AnalogOutput") Then
                ' The table writes its values into the shared list, and the list is then pushed to
                ' the configurator as a new array so both stay in step.
                CType(TableObj, Controller_409_Tables.AnalogOutput).UpdateAnalogOutputArray(m_arrayObjAnalogOutput)
                m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray()
            Else
                If CheckTableObjName(TableObj, "ScaleLayout") Then
                    m_objUpdateVariablesList.Clear()
                    TableObj.UpdateVariables(m_objUpdateVariablesList)
                    ' For a ScaleLayout table, element 0 is the feed scale and element 1 the
                    ' selected silo, so the list must hold at least two items.
                    m_enumFeedScale = CType(m_objUpdateVariablesList(0), DalnoMex.FeedScale)
                    m_objTablesConfigurator.SiloSelected = m_objUpdateVariablesList(1)

                End If
                MyBase.UpdateVariables()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Only forwards to the 4.08 preferences constructor; it gives the 4.09 configurator its own
    ''' type.
    ''' </summary>
    Public Class PP4_09TablesPreferencesInitiatorObj
        Inherits cControl_408.PP4_08TablesPreferencesInitiatorObj

        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub

    End Class

    ''' <summary>
    ''' Relay names come from the 4.09 Relays enum, the same enum count_active_relays and
    ''' GetRelayLanguageString use.
    ''' </summary>
    Protected Overrides Function GetRelaysNames() As List(Of String)
        Return New List(Of String)(System.Enum.GetNames(GetType(Controller_409_Tables.modConsts.Relays)))
    End Function

    Protected Overrides Function GetAnalogSensorsCodes() As List(Of String)
        ' Analog sensor codes still come from the 4.08 enum, in line with the 4.08 AnalogSensors
        ' table opened from the install menu.
        Return New List(Of String)(System.Enum.GetNames(GetType(Controller_408_Tables.modConsts.AnalogSensorsCodes)))
    End Function

End Class
