' Drives the main screen, menus, set-point dialogs, hot keys, history reads, save-and-load lists
' and relay test for one 4.03 controller, built on cControl2_23. At communication start
' ReceiveOnce_Lite reads a one-time table and fills the shared configurator, the 80-slot relay
' layout and the eight analog outputs, and most other methods read that state. Menu methods turn a
' requested key into TableObj plus related tables, then pass the key on to the base class.
' UpdateVariables copies values edited in a table back into fields and the configurator.
' VentAndCurtainsLevelBL then recomputes whether the vent and curtain table may open.
Imports Controller_403_Tables.modConsts
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Everything here overrides or extends cControl2_23. Shared state such as _RelaysLayout,
''' m_objTablesConfigurator, TableObj, SetTableObj and _TableRelatedObjectList is not declared in
''' this class.
''' </summary>
Public Class cControl_403
    Inherits cControl2_23
    ''' <summary>
    ''' Switch-card types per relay card. The list is loaded from the PCI info in ReceiveOnce_Lite
    ''' and replaced when the relay layout table is applied in UpdateVariables.
    ''' InitiateTablePreferences hands this list object to the configurator, so after the field is
    ''' given a new list, the configurator keeps the earlier one until InitiateTablePreferences runs
    ''' again.
    ''' </summary>
    Protected m_enumListRelaySwitchCardType As New List(Of DalnoMex.SWITCHED_CARD_TYPE)




    ''' <summary>
    ''' Builds the 4.03 object from a controller that has already been identified, copying its
    ''' message assembly, type, number, versions, protocol and byte order. The argument must really
    ''' be a cControl2_23, because it is cast to that type for the message assembly and the ARM
    ''' flag; any other cController throws here.
    ''' </summary>
    Public Sub New(ByVal control As cController)
        MyBase.New(CType(control, cControl2_23).MessageAssembly)
        Me.ControlType = control.ControlType
        Me.ControlNumber = control.ControlNumber
        Me.CtrlVerMajor = control.CtrlVerMajor
        m_objTablesConfigurator.ArmControllerType = CType(control, cControl2_23).IsArmType
        Me.CtrlVerMinor = control.CtrlVerMinor
        Me.CtrlVerRevision = control.CtrlVerRevision
        Me.CtrlMemoryVersion = control.CtrlMemoryVersion
        _ProtocolVersion = control.ProtocolVersion
        _IsBigEndian = control.IsBigEndian
        ' Both arrays have 81 slots, 0 to 80. RelaysTable and ReceiveOnce_Lite use positions 1 to
        ' 80 only, so they never read or write slot 0.
        _RelaysLayout = New Object(80) {}
        _RelaysStatus = New DalnoMex.RelayStatus(80) {}
        m_boolControllerVersion301AndUp = True
        ' Hot key 6 is always offered. Hot key 7 is added or removed later, depending on the level
        ' control mode.
        m_listStrHotHeysCaptionKeys.Add(6, "HK_WaterAndFeed")

        ' Maps each main-screen light key to its relay code, 146 to 149.
        ' SetLightsDisplayStatusesOnMainScreen depends on the same numbering for LIGHT1 to LIGHT4.
        m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of MainScreenParametersKeys, Short)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.light1, 146)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.light2, 147)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.light3, 148)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.light4, 149)
    End Sub

    ''' <summary>
    ''' Sets the base preferences first, then the 4.03-specific ones over them. The relay-language
    ''' callback lets tables turn relay codes into text through GetRelayLanguageString. Relay card
    ''' info is taken only once _PCI exists, which is after a successful ReceiveOnce_Lite. Before
    ''' that, the configurator keeps whatever card info it already had. Any exception is written to
    ''' the error file and not rethrown.
    ''' </summary>
    Public Overrides Sub InitiateTablePreferences()
        Try

            MyBase.InitiateTablePreferences()
            m_objTablesConfigurator.AlarmLangCollection = New Dictionary(Of Integer, String)
            ' ToArray makes a separate array, so later changes to m_arrayObjAnalogOutput reach the
            ' configurator only when they are copied again, as ReceiveOnce_Lite and
            ' UpdateVariables do.
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray()
            m_objTablesConfigurator.PlatinumVersion301AndUp = True
            m_objTablesConfigurator.SetForm = g_frmMainForm
            m_objTablesConfigurator.TableCaption = New List(Of List(Of String))
            CType(m_objTablesConfigurator, TablesPreferencesInitiator).SetRelayLanguageGetStringFunction = AddressOf GetRelayLanguageString
            If CBool(m_objTablesConfigurator.PlatinumVersion301AndUp And Not _PCI Is Nothing) Then
                m_objTablesConfigurator.RelaysCardInfo = _PCI.GetRelayCardsInfoList
            End If
            m_objTablesConfigurator.ListRelaySwitchCardType = m_enumListRelaySwitchCardType

        Catch ex As Exception
            WriteErrorToFile("Controller", "InitiateTablePreferences", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Collects, in slot order, the layout slots 1 to 80 whose code is not zero, growing the array
    ''' by one element for each kept slot. A slot holding Nothing reads as 0, because
    ''' CShort(Nothing) is 0. So before the layout is loaded, the array is never created and Nothing
    ''' is returned. Example: slots 1 = 5, 2 = 0 and 3 = 12 give {5, 12}.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable() As Object()
        Get
            Dim relays_table() As Object
            Dim relays_table_index As Integer = 0
            Dim layout_index As Integer
            For layout_index = 1 To _RelaysLayout.Length - 1
                If CShort(_RelaysLayout(layout_index)) <> 0 Then
                    ReDim Preserve relays_table(relays_table_index)
                    relays_table(increase(relays_table_index)) = _RelaysLayout(layout_index)
                End If
            Next
            Return relays_table
        End Get
    End Property

    ''' <summary>
    ''' When the flag is set, only slots whose code is below INLET_OP are kept. As with the
    ''' plain property, Nothing is returned when no slot matches.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable(ByVal temperature_relayted_relays_only As Boolean) As Object()
        Get
            ' The filtered branch keeps the same non-zero test and also requires
            ' IsTemperatureRelaytedRelay to be True for the slot.
            If temperature_relayted_relays_only Then
                Dim relays_table() As Object
                Dim relays_table_index As Integer = 0
                Dim layout_index As Integer
                For layout_index = 1 To _RelaysLayout.Length - 1
                    If CShort(_RelaysLayout(layout_index)) <> 0 And IsTemperatureRelaytedRelay(layout_index) Then
                        ReDim Preserve relays_table(relays_table_index)
                        relays_table(increase(relays_table_index)) = _RelaysLayout(layout_index)
                    End If
                Next
                Return relays_table
            Else
                ' Calls the parameterless property, so the unfiltered result is exactly what
                ' RelaysTable gives.
                Return RelaysTable
            End If
        End Get
    End Property

    ''' <summary>
    ''' A code below INLET_OP counts as temperature-related. Any exception while reading
    ''' the slot gives False.
    ''' </summary>
    Protected Overrides Function IsTemperatureRelaytedRelay(index As Integer) As Boolean
        ' With Option Strict off, the Object slot is converted for the comparison. Within the
        ' filtered RelaysTable, only non-zero slots ever reach this test.
        Try
            If _RelaysLayout(index) < Relays.INLET_OP Then
                IsTemperatureRelaytedRelay = True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Both cycle properties read the object made by CreateMainScreenObject, so that object must
    ''' exist before either property is read.
    ''' </summary>
    Public Overrides ReadOnly Property CycleStatus() As String
        Get
            Return m_objMainScreen.CycleStatus
        End Get
    End Property

    Public Overrides ReadOnly Property CycleTime() As String
        Get
            Return m_objMainScreen.CycleTime
        End Get
    End Property

    Public Overrides Sub CreateMainScreenObject()
        ' This object supplies the CO2, curtain position, light level, CO2 treatment and
        ' relay-status values that the main-screen methods below read.
        m_objMainScreen = New Controller_403_Tables.MainScreen
    End Sub

    Protected Overrides Sub ShowSensorsParametersValuesInMainScreen()
        MyBase.ShowSensorsParametersValuesInMainScreen()
        ' The base sensors are shown first; this class then adds only the CO2 reading under its
        ' own key.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2, m_objMainScreen.CO2, m_intControllerNumber)

    End Sub

    Protected Overrides Sub ShowRelaysParametersValuesInMainScreen()
        ' Fills each relay group's main-screen cell from count_active_relays. Depending on the
        ' group, the cell shows a count of active relays, the on/off text, or "- - -" when no
        ' relay of the range is in the layout. Ranges are relay codes, not layout slots. A step of
        ' 3 samples every third code: 18 to 63 step 3 visits 18, 21 and so on up to 63, which is
        ' sixteen codes. An exception skips the remaining cells and is logged.
        Try
            Dim dummy_relay_code As Relays
            dummy_relay_code = Relays.HEAT16
            'CULINGfanText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CULINGfan, count_active_relays(1, dummy_relay_code, 1), m_intControllerNumber)

            'mixingfanText
            dummy_relay_code = Relays.RADIANT16LOW
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MixingFan, count_active_relays(17, dummy_relay_code, 3), m_intControllerNumber)

            'HeaterText
            dummy_relay_code = Relays.RADIANT16HIGH
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Heaters, count_active_relays(18, 63, 3), m_intControllerNumber)

            'VentText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Vent1, count_active_relays(65, 84, 1), m_intControllerNumber)
            ' Vent1 takes codes 65 to 84 and Vent2 codes 85 to 94. The inlet, tunnel, curtain and
            ' outlet ranges that follow are also separate, so no code is counted in two of these
            ' cells.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Vent2, count_active_relays(85, 94, 1), m_intControllerNumber)

            'InletText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet1, count_active_relays(95, 109, 1), m_intControllerNumber)

            'tunnelText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Tunnel1, count_active_relays(110, 113, 1), m_intControllerNumber)

            'CurtainText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain1, count_active_relays(114, 117, 1), m_intControllerNumber)

            'OutletText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Outlet1, count_active_relays(118, 121, 1), m_intControllerNumber)

            'CurtainLevelText
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain1Level, m_objMainScreen.CurtainPosition(0), m_intControllerNumber)
            ' The curtain and inlet cells read CurtainPosition entries 0 to 7: entries 0 to 3 are
            ' the four curtain levels and entries 4 to 7 are inlet levels 2 to 5.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain2Level, m_objMainScreen.CurtainPosition(1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain3Level, m_objMainScreen.CurtainPosition(2), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain4Level, m_objMainScreen.CurtainPosition(3), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet2Level, m_objMainScreen.CurtainPosition(4), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet3Level, m_objMainScreen.CurtainPosition(5), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet4Level, m_objMainScreen.CurtainPosition(6), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet5Level, m_objMainScreen.CurtainPosition(7), m_intControllerNumber)

            'CO2 treatment
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2_Extraction_Fans, count_active_relays(130, 130, , True), m_intControllerNumber)
            ' Each CO2 device is a single code with the default step. The True flag asks for
            ' on/off text instead of a count, so the cell shows the off text, the on text, or "- -
            ' -" when that relay is not in the layout.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2_Heater, count_active_relays(131, 131, , True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2_Injection_Fan, count_active_relays(132, 132, , True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2_By_Pass_Damper, count_active_relays(133, 133, , True), m_intControllerNumber)

            ' Lights are handled separately because their cell may also carry a dimmer percentage.
            SetLightsDisplayStatusesOnMainScreen()

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FeedingLine1, count_active_relays(140, 143, 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FeedingLine2, count_active_relays(144, 145, 1), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DrinkingLine1, count_active_relays(150, 151, 1), m_intControllerNumber)

            ' EVAP1 and EVAP2 each watch one code shown as on/off text. EVAP3 counts the active
            ' relays over codes 161 to 170.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EVAP1, count_active_relays(159, 159, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EVAP2, count_active_relays(160, 160, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EVAP3, count_active_relays(161, 170, 1), m_intControllerNumber)


        Catch ex As Exception
            WriteErrorToFile("Platinum 4.03", "ShowRelaysParametersValuesInMainScreen", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' After the base parsing, the CO2 progress cell is blanked in Normal vent mode and filled from
    ''' the CO2 treatment value in any other mode. m_enumVentMode is set in ReceiveOnce_Lite.
    ''' </summary>
    Protected Overrides Sub ParseMainScreenStatusFlags()
        MyBase.ParseMainScreenStatusFlags()
        If m_enumVentMode = VentMode.Normal Then
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2SProgress, "", m_intControllerNumber)
        Else
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2SProgress, m_objMainScreen.CO2Treatment, m_intControllerNumber)
        End If

    End Sub

    Protected Overrides Sub SetLightsDisplayStatusesOnMainScreen()
        ' Walks LIGHT1 to LIGHT4 while the screen key and number_of_current_light advance in step,
        ' which keeps each light's relay state, dimmer level and screen cell paired.
        ' number_of_current_light selects the LightStatus entry, 0 for LIGHT1.
        Dim number_of_current_light As Short = 0
        Try
            Dim light_dt_text As String
            Dim light_relay_code As Relays
            Dim main_screen_key As MainScreenParametersKeys
            Dim current_num_of_active_relays As String
            main_screen_key = MainScreenParametersKeys.light1
            Dim dimmer_device_code() As Ralsator.modConsts.Analog_Outputs = {Ralsator.modConsts.Analog_Outputs.light1, Ralsator.modConsts.Analog_Outputs.light2, Ralsator.modConsts.Analog_Outputs.light3, Ralsator.modConsts.Analog_Outputs.light4}
            For light_relay_code = Relays.LIGHT1 To Relays.LIGHT4
                light_dt_text = ""
                ' The dimmer index is the relay code minus 146, so Relays.LIGHT1 to LIGHT4 must
                ' stay 146 to 149 (the same IDs as in the constructor's light map). For example,
                ' LIGHT3 (148) gives index 2, which is Analog_Outputs.light3. The test is True
                ' only when the configured analog outputs include that light's dimmer.
                If m_arrayObjAnalogOutput.FirstOrDefault(Function(x) x = dimmer_device_code(light_relay_code - 146)) Then
                    light_dt_text = "  " & m_objMainScreen.LightStatus(number_of_current_light) & "%"
                End If
                ' The light is asked for as on/off text, so the result is the off text, the on
                ' text, or "- - -" for a light that is not in the layout.
                current_num_of_active_relays = count_active_relays(light_relay_code, light_relay_code, 1, True)
                ' The level is added only to an on or off text, and only when that light's dimmer
                ' output is configured, so "- - -" is always shown alone. Example: LIGHT2 is on,
                ' its dimmer is configured and LightStatus(1) is 60; the cell shows the on text,
                ' two spaces and "60%". Both sides are upper-cased before comparing.
                If (((current_num_of_active_relays.ToUpper = Language("COMMON_off_on0").ToString.ToUpper) Or (current_num_of_active_relays.ToUpper = Language("COMMON_off_on1").ToString.ToUpper)) And (light_dt_text <> "")) Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(main_screen_key, current_num_of_active_relays & light_dt_text, m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(main_screen_key, current_num_of_active_relays, m_intControllerNumber)
                End If
                ' Moving to the next screen key by adding 1 relies on light1 to light4 being
                ' consecutive values in MainScreenParametersKeys, in the same order as LIGHT1 to
                ' LIGHT4.
                main_screen_key += 1
                number_of_current_light += 1
            Next
        Catch ex As Exception
            WriteErrorToFile("Platinum 4.03", "set_main_screen_lights_display", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Takes relay codes from from_relay to to_relay by index_step and counts those that are in the
    ''' layout and whose main-screen status is on. Utilities.RelayIndex gives a slot index, and any
    ''' value above -1 counts as present. With no code present the result is "- - -". With codes
    ''' present but none on, it is the off text. Otherwise it is the on text when
    ''' return_on_off_string is True, or else the count as a string. Example: 65 to 84 with 65 and
    ''' 70 present and only 70 on gives "1".
    ''' </summary>
    Protected Overrides Function count_active_relays(ByVal from_relay As Short, ByVal to_relay As Short, Optional ByVal index_step As Short = 1, Optional ByVal return_on_off_string As Boolean = False) As String
        Dim relay_curr As Relays
        Dim current_relay_layout_index As Integer
        Dim total_on As Short = 0
        Dim there_are_relays As Boolean = False
        ' index_step must be positive. A zero step never ends the loop, and a negative step skips
        ' a rising range such as 18 to 63 entirely.
        For relay_curr = from_relay To to_relay Step index_step
            current_relay_layout_index = Utilities.RelayIndex(_RelaysLayout, relay_curr)
            If current_relay_layout_index > -1 Then
                there_are_relays = True
                If m_objMainScreen.is_relay_status_on(current_relay_layout_index) Then
                    total_on += 1
                End If
            End If
        Next
        If total_on = 0 Then
            If there_are_relays Then
                Return Language("COMMON_off_on0")
            Else
                Return "- - -"
            End If
        Else
            If return_on_off_string Then
                Return Language("COMMON_off_on1")
            Else
                Return total_on.ToString
            End If
        End If
    End Function

    ''' <summary>
    ''' Each matched key builds TableObj, adds its related tables, and clears RequestedTableKey
    ''' before the base call. "CO2 Treatment" builds its table but leaves the key set, so the base
    ''' method still receives that key after TableObj is assigned. Unmatched keys reach the base
    ''' unchanged.
    ''' </summary>
    Protected Overrides Sub ControlMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temp And Timer Settings"
                TableObj = New Controller_403_Tables.TempTimerSettings
                ' The related list is appended to and not reset here, so anything already in it
                ' stays ahead of these entries.
                _TableRelatedObjectList.Add(New Ralsator.STD)
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""

            Case "Min/Max Level"
                TableObj = New Controller_403_Tables.MinMaxLevel
                _TableRelatedObjectList.Add(New Controller_403_Tables.MinMaxLevelDay)
                _TableRelatedObjectList.Add(New Controller_403_Tables.MinMaxLevelByTime)
                _TableRelatedObjectList.Add(New Controller_403_Tables.MinMaxLevelWeight)
                RequestedTableKey = ""

            Case "CO2 Treatment"
                TableObj = New Controller_403_Tables.CO2Treatment

            Case "Control Mode"
                TableObj = New Controller_403_Tables.ControlMode
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""

            Case "System Parameters"
                TableObj = New Controller_403_Tables.SystemParameters
                ' The System Parameters related tables are added in a fixed order.
                ' CreateSettingsTypeTable registers the same set for saving, with
                ' FeedQuantityUpdate placed further down.
                _TableRelatedObjectList.AddRange(New Object() {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_Temp_Curve, New Controller_403_Tables.Sys_RadiantHeaters,
                                                            New Controller_403_Tables.Sys_VentilationLevels, New Controller_403_Tables.Sys_StirFan, New Controller_403_Tables.Sys_StaticPressure, New Controller_403_Tables.Sys_CoolPad,
                                                            New Controller_403_Tables.Sys_Foggers, New Controller_403_Tables.Sys_Humidity, New Controller_403_Tables.Sys_SoftMinMaxLevel, New Controller_403_Tables.Sys_VentAndCurtainLevels,
                                                            New Controller_403_Tables.Sys_Light, New Controller_403_Tables.Sys_EmergencySet, New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer, New Controller_403_Tables.Sys_CO2, New Controller_403_Tables.Sys_WaterAndFeed})
                RequestedTableKey = ""
        End Select
        MyBase.ControlMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Same pattern as ControlMenuTables. Several device tables open only when the matching relays,
    ''' cards or settings exist; otherwise a message is shown instead.
    ''' </summary>
    Protected Overrides Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temp And Timer Settings"
                TableObj = New Controller_403_Tables.TempTimerSettings
                _TableRelatedObjectList.Add(New Ralsator.STD)
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""

            Case "Levels Of Ventilation"
                ' The table can open only when the layout holds a fan from TUN_FAN1 to EXH_FAN10,
                ' or when a vent or curtains controller analog output is configured (see
                ' CheckRelayGroupExisiting).
                If CheckRelayGroupExisiting(RelayGruop.LevelsOfVentilation) = RelayGroupExistingStatus.RelayGroupExist Then

                    ' On a controller below minor version 4 nothing is built here and the key
                    ' stays set, so the base DeviceMenuTables gets it. The by-weight min/max table
                    ' is added only when level control is by weight.
                    If ControllerInfo.ControllerVersionMinor >= 4 Then  'version 3.4 and up
                        _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
                        _TableRelatedObjectList.Add(New Ralsator.FanAirCapacity)
                        _TableRelatedObjectList.Add(New Ralsator.HouseDimensions)
                        If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_weight Then
                            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_ByWeightMinMaxLevel)
                        End If
                        TableObj = New Controller_403_Tables.LevelsOfVentilation
                        RequestedTableKey = ""
                    End If
                Else
                    ' The three message parts are joined with carriage returns. The key is cleared
                    ' here as well, so the base call receives an empty key.
                    MessageBox.Show(m_objLanguageControl("PP_Massage_Levels1") & Chr(13) & m_objLanguageControl("PP_Massage_Levels2") & Chr(13) & m_objLanguageControl("PP_Massage_Levels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    RequestedTableKey = ""
                End If

            Case "Light"
                TableObj = New Controller_403_Tables.LightForFeedDays

                ' With feed cycles in use, the user picks the table: Yes keeps the feed-days
                ' table, No swaps in the no-feed-days table, and No is the default button. Without
                ' feed cycles, the feed-days table is used without asking.
                If m_objTablesConfigurator.FeedCycleInCycle Then
                    If MessageBox.Show("Please Select Light Table For Feed / No  Feed Days" & vbCrLf & "Click YES for Feed, NO for No Feed.", My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        TableObj = New Controller_403_Tables.LightForNoFeedDays
                    End If
                End If
                RequestedTableKey = ""

            Case "Water And Feed"
                If CheckRelayGroupExisiting(RelayGruop.WaterAndFeed) = RelayGroupExistingStatus.RelayGroupExist Then
                    TableObj = New Controller_403_Tables.WaterAndFeed
                Else
                    ' The language text uses "~" to mark a line break. The key is cleared after
                    ' either branch.
                    MessageBox.Show(m_objLanguageControl("PP_Massage_WaterAndFeed").ToString.Replace("~", vbCrLf), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
                RequestedTableKey = ""

            Case "Vent And Curtain Levels"
                RequestedTableKey = ""
                ' The flag and m_strVentAndCurtainsMsg are both set by VentAndCurtainsLevelBL.
                ' This choice is current only if that method has run since the last change to the
                ' layout or the ventilation settings.
                If m_boolVentAndCurtainTableCanOpen Then
                    TableObj = New Controller_403_Tables.VentAndCurtainLevels
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_StaticPressure)
                Else
                    MessageBox.Show(Language(m_strVentAndCurtainsMsg), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Case "Emergency Setting"
                RequestedTableKey = ""
                ' EmergencyCardSlotLocation comes from the receive-once table. A count of zero
                ' means no emergency card slot was reported, so only the message is shown.
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then
                    TableObj = New Controller_403_Tables.EmergencySetting_PCI
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_EmergencySet)
                Else
                    MessageBox.Show(m_objLanguageControl("Emergency_Card_Not_Exist"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

        End Select
        MyBase.DeviceMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ManageMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            ' The feed inventory table gets the week of flock, the active silo and a new
            ' main-screen table as its related tables.
            Case "Feed Inventory"
                RequestedTableKey = ""
                TableObj = New Ralsator.FeedInventory
                _TableRelatedObjectList.Add(New Ralsator.WeekOfFlock)
                _TableRelatedObjectList.Add(New Ralsator.ActiveSilo)
                _TableRelatedObjectList.Add(New Controller_403_Tables.MainScreen)

            Case "Bird Inventory"
                RequestedTableKey = ""
                TableObj = New Controller_403_Tables.BirdInventory
                _TableRelatedObjectList.Add(New SolnoLio.cEmptyTable)
                ' Sets the bird-inventory command on item 0. That item is the empty table just
                ' added only if the list was empty on entry.
                _TableRelatedObjectList(0).TableCmd = Commands.BirdInventoryData
        End Select
        MyBase.ManageMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub TestMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Hardware Checklist"
                RequestedTableKey = ""
                ' The hardware checklist opens a new PCI info table, separate from the _PCI object
                ' kept from ReceiveOnce_Lite.
                TableObj = New Controller_403_Tables.PCI_Info
        End Select
        MyBase.TestMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ServiceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feeders And Drinkers"
                RequestedTableKey = ""
                ' The feeders-and-drinkers group has no case of its own in
                ' CheckRelayGroupExisiting. So it counts as present only when a vent or curtains
                ' controller analog output is configured. Otherwise the message is shown, with "$"
                ' turned into line breaks.
                If CheckRelayGroupExisiting(RelayGruop.feeders_and_drinkers) = RelayGroupExistingStatus.RelayGroupExist Then
                    TableObj = New Controller_403_Tables.FeederAndDrinkers
                Else
                    MessageBox.Show(m_objLanguageControl("Feeder_Drinker_Relay_Define_Msg").ToString.Replace("$", vbCrLf).Trim, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Water Calibration"
                TableObj = New Controller_403_Tables.WaterCalibration
                RequestedTableKey = ""
        End Select
        MyBase.ServiceMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Each installation key maps to one table with no related tables, and the key is cleared
    ''' before the base call.
    ''' </summary>
    Protected Overrides Sub InstallMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Setup"
                TableObj = New Controller_403_Tables.Setup
                RequestedTableKey = ""

            Case "Relay Layout"
                TableObj = New Controller_403_Tables.RelayLayout_PCI
                RequestedTableKey = ""

            Case "Analog Sensors"
                TableObj = New Controller_403_Tables.AnalogSensors
                RequestedTableKey = ""

            Case "Digital Sensors"
                TableObj = New Controller_403_Tables.DigitalSensors
                RequestedTableKey = ""

            Case "Temp Definition"
                TableObj = New Controller_403_Tables.TempDefinition
                RequestedTableKey = ""
        End Select
        MyBase.InstallMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ScaleMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "General Settings"
                TableObj = New Controller_403_Tables.GlobalSetting
                RequestedTableKey = ""

            Case "Bird Curve"
                TableObj = New Ralsator.BirdCurve
                _TableRelatedObjectList.Add(New Ralsator.ReferenceWeight)
                _TableRelatedObjectList.Add(New Controller_403_Tables.GlobalSetting)
                _TableRelatedObjectList.Add(New Ralsator.Time)
                RequestedTableKey = ""

            Case "Bird Scale Setting"
                ' An ARM controller always gets BirdScaleSetting. A non-ARM controller gets it
                ' only with major version 3 and minor 6 or higher: 3.5 gets BirdScaleSettingXA,
                ' 3.6 gets BirdScaleSetting, and any major version other than 3 gets the XA table.
                ' Every branch adds ReferenceWeight as the related table.
                If IsArmType Then
                    TableObj = New Controller_403_Tables.BirdScaleSetting
                    _TableRelatedObjectList.Add(New Ralsator.ReferenceWeight)
                Else
                    If CtrlVerMajor = 3 And CtrlVerMinor >= 6 Then
                        TableObj = New Controller_403_Tables.BirdScaleSetting
                        _TableRelatedObjectList.Add(New Ralsator.ReferenceWeight)
                    Else
                        TableObj = New Controller_403_Tables.BirdScaleSettingXA
                        _TableRelatedObjectList.Add(New Ralsator.ReferenceWeight)
                    End If
                End If
                RequestedTableKey = ""
        End Select
        MyBase.ScaleMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Codes below AS_RELAY_1, and codes above 254, use the enum name as the key. A code with
    ''' no enum member gives its number, because Enum.ToString returns the number in that case.
    ''' Codes from AS_RELAY_1 to 254 are numbered from 1, so AS_RELAY_1 + 4 gives
    ''' "RelayCode_AS_RELAY_5".
    ''' </summary>
    Protected Overrides Function GetRelayLanguageString(RelayCode As Integer) As String
        Dim relay_name As Relays
        If RelayCode < Relays.AS_RELAY_1 Then
            relay_name = CType(RelayCode, Relays)
            Return CStr(m_objRelaysLanguage("RelayCode_" & CType(relay_name, Relays).ToString))
        ElseIf RelayCode <= 254 Then
            Return CStr(m_objRelaysLanguage("RelayCode_AS_RELAY_" & (RelayCode - Relays.AS_RELAY_1 + 1)))
        ElseIf RelayCode > 254 Then
            relay_name = CType(RelayCode, Relays)
            Return CStr(m_objRelaysLanguage("RelayCode_" & CType(relay_name, Relays).ToString))
        End If
    End Function

    ''' <summary>
    ''' Builds the same language keys as GetRelayLanguageString, for every relay code.
    ''' </summary>
    Private Function GetRelayLanguageStringForTestForm(RelayCode As Integer) As String
        Dim relay_name As Relays
        If RelayCode < Relays.AS_RELAY_1 Then
            relay_name = CType(RelayCode, Relays)
            Return CStr(m_objRelaysLanguage("RelayCode_" & CType(relay_name, Relays).ToString))
        ElseIf RelayCode <= 254 Then
            Return CStr(m_objRelaysLanguage("RelayCode_AS_RELAY_" & (RelayCode - Relays.AS_RELAY_1 + 1)))
        ElseIf RelayCode > 254 Then
            relay_name = CType(RelayCode, Relays)
            Return CStr(m_objRelaysLanguage("RelayCode_" & CType(relay_name, Relays).ToString))
        End If
    End Function

    ''' <summary>
    ''' Returns a new two-item list on each call, so a caller may change it without affecting later
    ''' calls.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Return New List(Of String)(New String() {"PP", "403"})
    End Function

    Public Overrides Function TablesAssemblyName() As String
        Return "4.03 Tables"
    End Function

#Region "Save & Load Setting "

#Region "Add Tables To Tables List For Save Or Load Setting"

    Protected Overrides Sub CreateCalibrationTypeTable()
        ' HumidityCalibration's related tables are registered only when the humidity factor table
        ' was accepted into the list. The base calibration tables are handled after that.
        If AddTableToControllerSettingTablesList(New Ralsator.HumidityFactor) Then
            AddRelatedTableForSavedTable("HumidityCalibration", New Controller_403_Tables.AnalogSensors, New Ralsator.HumidityReading)
        End If
        MyBase.CreateCalibrationTypeTable()
    End Sub


    Protected Overrides Sub CreateSettingsTypeTable()

        ' Related-table entries are reset first, so rebuilding the list starts from no registered
        ' related tables.
        _TableRelatedObjectListForSaveSetting.RemoveAll()


        ' Every entry follows one pattern. The table is offered to the save list, and its related
        ' tables are registered under the given name only when
        ' AddTableToControllerSettingTablesList returns True.
        If AddTableToControllerSettingTablesList(New Controller_403_Tables.TempTimerSettings) Then
            AddRelatedTableForSavedTable("TempTimerSettings", New Ralsator.STD, New Controller_403_Tables.Setup)
        End If

        AddTableToControllerSettingTablesList(New Controller_403_Tables.WaterAndFeed)

        If AddTableToControllerSettingTablesList(New Ralsator.ControlMode) Then
            AddRelatedTableForSavedTable("ControlMode", New Controller_403_Tables.Setup)
        End If

        If AddTableToControllerSettingTablesList(New Ralsator.BirdCurve) Then
            AddRelatedTableForSavedTable("BirdCurve", New Ralsator.ReferenceWeight, New Controller_403_Tables.GlobalSetting, New Ralsator.Time)
        End If

        If AddTableToControllerSettingTablesList(New Controller_403_Tables.HistoryViewItemsDefinition) Then
            AddRelatedTableForSavedTable("HistorySetup", New SolnoLio.HistoryViewIndex)
        End If

        If AddTableToControllerSettingTablesList(New Ralsator.LevelsOfVentilation) Then
            AddRelatedTableForSavedTable("LevelsOfVentilation", New Controller_403_Tables.Sys_VentilationLevels, New Ralsator.FanAirCapacity, New Ralsator.HouseDimensions)
        End If

        AddTableToControllerSettingTablesList(New Controller_403_Tables.Setup)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.RelayLayout_PCI)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.AnalogSensors)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.DigitalSensors)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.TempDefinition)

        AddTableToControllerSettingTablesList(New Ralsator.CurtainSetup)

        If AddTableToControllerSettingTablesList(New Controller_403_Tables.VentAndCurtainLevels) Then
            AddRelatedTableForSavedTable("VentAndCurtainLevels", New Controller_403_Tables.Sys_StaticPressure, New Controller_403_Tables.Setup)
        End If

        If AddTableToControllerSettingTablesList(New Controller_403_Tables.SystemParameters) Then
            AddRelatedTableForSavedTable("SystemParameters", New Ralsator.ActiveSilo, New Controller_403_Tables.Sys_Temp_Curve, New Controller_403_Tables.Sys_RadiantHeaters,
                                   New Controller_403_Tables.Sys_VentilationLevels, New Controller_403_Tables.Sys_StirFan, New Controller_403_Tables.Sys_StaticPressure, New Controller_403_Tables.Sys_CoolPad,
                                   New Controller_403_Tables.Sys_Foggers, New Controller_403_Tables.Sys_Humidity, New Controller_403_Tables.Sys_SoftMinMaxLevel, New Controller_403_Tables.Sys_VentAndCurtainLevels,
                                   New Controller_403_Tables.Sys_Light, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_EmergencySet, New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer, New Controller_403_Tables.Sys_CO2, New Controller_403_Tables.Sys_WaterAndFeed)
        End If


        If AddTableToControllerSettingTablesList(New Ralsator.AlarmSetting) Then
            AddRelatedTableForSavedTable("AlarmSetting", New Ralsator.Sys_Alarm_Setting)
        End If

        If AddTableToControllerSettingTablesList(New Controller_403_Tables.EmergencySetting_PCI) Then
            AddRelatedTableForSavedTable("EmergencySetting", New Controller_403_Tables.Sys_EmergencySet)
        End If

        AddTableToControllerSettingTablesList(New Controller_403_Tables.Sys_RelayLayout)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.GlobalSetting)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.FeederAndDrinkers)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.Sys_FeedersAndDrinkers)
        AddTableToControllerSettingTablesList(New Controller_403_Tables.Sys_NippleFlushing)

        ' The base method runs only after every 4.03 table has been offered.
        MyBase.CreateSettingsTypeTable()

    End Sub

#End Region

#End Region

#Region "History Table Declaretion"

    ''' <summary>
    ''' The first key that is not Nothing is kept in m_strHistoryTableRequestedKey, and later calls
    ''' do not replace it. If both the stored key and the passed key are Nothing, the method returns
    ''' without touching _TableObj. The table type still comes from the passed key: Alarms and Silo
    ''' Events share the alarm property table, and any other key gets the daily history table.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        If IsNothing(m_strHistoryTableRequestedKey) Then
            m_strHistoryTableRequestedKey = RequestedTableKey
        End If
        If IsNothing(m_strHistoryTableRequestedKey) Then
            Exit Sub
        End If
        Select Case RequestedTableKey
            Case "Alarms", "Silo Events"
                _TableObj = New Controller_403_Tables.AlarmHistoryPropertyTable

            Case "Table Of Events"
                _TableObj = New Controller_403_Tables.EventHistoryPropertyTable

            Case "History View"
                _TableObj = New Controller_403_Tables.HistoryViewHistoryPropertyTable

            Case Else
                _TableObj = New Controller_403_Tables.DailyHistoryPropertyTable

        End Select
        ' The chosen table must be a cSignature, because the cast throws otherwise. It gets the
        ' read-history log flag before it is initialized.
        CType(_TableObj, SolnoLio.cSignature).Log = m_boolLogReadHistory
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)

    End Sub


    ''' <summary>
    ''' Picks the history table for the key and disables the main form's Set button. It then sets
    ''' the table index and log flag, starts the read, and only after that initializes and shows the
    ''' table. An unmatched key leaves _TableObj as passed in, which then must already be a
    ''' cHistoryTable. "Table Of System Events" and "Communicator iChip Log" both open the
    ''' temperature history table.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature"
                _TableObj = New Controller_403_Tables.HistoryTemperature
            Case "Humidity"
                _TableObj = New Controller_403_Tables.HistoryHumidity
            Case "CO2"
                _TableObj = New Controller_403_Tables.HistoryCO2
            Case "Water"
                _TableObj = New Controller_403_Tables.HistoryWater
            Case "Feed"
                _TableObj = New Controller_403_Tables.HistoryFeed
            Case "Mortality"
                _TableObj = New Controller_403_Tables.HistoryMortality
            Case "Heaters"
                _TableObj = New Controller_403_Tables.HistoryHeaters
            Case "Radiant Heaters"
                _TableObj = New Controller_403_Tables.HistoryRadiantHeaters
            Case "Scale History"
                _TableObj = New Controller_403_Tables.HistoryScales
            Case "Alarms"
                _TableObj = New Controller_403_Tables.HistoryAlarms
            Case "Table Of Events"
                _TableObj = New Controller_403_Tables.HistoryEvents
            Case "History View"
                _TableObj = New Controller_403_Tables.HistoryView
                ' History View is the only history table given a related table: its items
                ' definition.
                _TableRelatedObjectList.Add(New Controller_403_Tables.HistoryViewItemsDefinition)
            Case "History Setup"
                _TableObj = New Controller_403_Tables.HistoryViewItemsDefinition
            Case "Table Of System Events"
                _TableObj = New Controller_403_Tables.HistoryTemperature
            Case "Communicator iChip Log"
                _TableObj = New Controller_403_Tables.HistoryTemperature
            Case "Feed Conversion"
                _TableObj = New Controller_403_Tables.FeedConversion
        End Select
        g_frmMainForm.btnSet.Enabled = False
        CType(_TableObj, SolnoLio.cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        CType(_TableObj, SolnoLio.cHistoryTable).LogReadHistory = m_boolLogReadHistory
        CType(_TableObj, SolnoLio.cHistoryTable).StartReadProcess()
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
        PrepareToShowTable()
    End Sub
#End Region


#Region "Collect"

    ''' <summary>
    ''' Adds the history tables chosen for collection in a fixed order, then initializes each one
    ''' with the shared configurator. For each table the configurator's TableName is set first. When
    ''' related tables are recorded for that name, they are passed to InitializeTable too. Any
    ''' exception is rethrown as a plain Exception whose message is the original ToString text, so
    ''' the original exception type does not reach the caller.
    ''' </summary>
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal clearRelayted As Boolean)
        Try
            Dim countTableIndex As Integer
            Dim boolAddTable As Boolean = IsTableSelectForCollect("Temperature")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Temperature", New Controller_403_Tables.HistoryTemperature)
            boolAddTable = IsTableSelectForCollect("Humidity")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Humidity", New Controller_403_Tables.HistoryHumidity)
            boolAddTable = IsTableSelectForCollect("CO2")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "CO2", New Controller_403_Tables.HistoryCO2)
            boolAddTable = IsTableSelectForCollect("Water")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Water", New Controller_403_Tables.HistoryWater)
            boolAddTable = IsTableSelectForCollect("Feed")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Feed", New Controller_403_Tables.HistoryFeed)
            boolAddTable = IsTableSelectForCollect("Mortality")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Mortality", New Controller_403_Tables.HistoryMortality)
            boolAddTable = IsTableSelectForCollect("Heaters")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Heaters", New Controller_403_Tables.HistoryHeaters)
            boolAddTable = IsTableSelectForCollect("Radiant Heaters")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Radiant Heaters", New Controller_403_Tables.HistoryRadiantHeaters)
            boolAddTable = IsTableSelectForCollect("Scale History")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Scale History", New Controller_403_Tables.HistoryScales)
            boolAddTable = IsTableSelectForCollect("Alarms")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Alarms", New Controller_403_Tables.HistoryAlarms)
            boolAddTable = IsTableSelectForCollect("Table Of Events")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "Table Of Events", New Controller_403_Tables.HistoryEvents)
            boolAddTable = IsTableSelectForCollect("History View")
            If boolAddTable Then AddCollectTableToCollectList(ListCollectTables, "History View", New Controller_403_Tables.HistoryView)
            For countTableIndex = 0 To ListCollectTables.Count - 1
                Dim tableName As String = ListCollectTables(countTableIndex).TableName
                If clearRelayted Then Utilities.DisposeObject(_TableRelatedObjectList)
                ' The flag is reset for each table, so InitiateRelatedTableForCollect runs only
                ' for a table that has just had related tables added. Of the tables here, only
                ' History View gets them.
                m_boolRelaytedTableAdded = False
                Select Case tableName
                    Case "History View"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(countTableIndex).TableName,
                                                             "HistoryViewItemsDefinition", New Controller_403_Tables.HistoryViewItemsDefinition)
                End Select
                If m_boolRelaytedTableAdded Then
                    InitiateRelatedTableForCollect()
                End If
                m_objTablesConfigurator.TableName = tableName
                ' The related-tables map is keyed by table name. A table with no entry is
                ' initialized with the configurator alone.
                If m_listRelaytedTablesForCollectedTable.Keys.Contains(ListCollectTables(countTableIndex).TableName) Then
                    ListCollectTables(countTableIndex).InitializeTable(m_objTablesConfigurator, m_listRelaytedTablesForCollectedTable(ListCollectTables(countTableIndex).TableName))
                Else
                    ListCollectTables(countTableIndex).InitializeTable(m_objTablesConfigurator)
                End If
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Sub

    Protected Overridable Sub Collect_CreateNoneHistoryTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal clearRelayted As Boolean)

    End Sub


    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Dim list As New List(Of Object)
        ' The history list is built with clearRelayted set, so the related list is passed to
        ' Utilities.DisposeObject before each table. The non-history list below is always empty.
        Collect_CreateTablesObjects(list, True)
        Return list
    End Function
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)
        Return New List(Of Object)
    End Function

#End Region


#Region "Receive At Communication Start"

    Protected Overrides Sub ReceiveOnce_Lite()
        ' Reads the receive-once table (command 144). Only on a successful read does it copy
        ' units, ventilation modes, feed-cycle and scale settings, the PCI card info, the 80 relay
        ' codes and the eight analog outputs into the configurator and fields.
        ' m_boolLoadConfigProcessSucceded records the outcome, and any exception sets it to False
        ' after logging. InitMainScreenTableData runs afterwards whether or not the read
        ' succeeded.
        Try
            WriteLoggerFile("Platinum 4.03", "receive_Once", 0, , " Get Receive Once Table (command 144) ", , False)
            Dim i As Integer
            Dim table_obj As New Controller_403_Tables.ReciveOnce
            table_obj.InitializeTable(m_objTablesConfigurator)
            m_boolLoadConfigProcessSucceded = table_obj.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                table_obj.CopyData(DataDirection.ControllerToVariables)
                m_objTablesConfigurator.TemperatureUnit = table_obj.TempUnitSetup
                m_objTablesConfigurator.WeightUnit = table_obj.WeightUnitSetup
                m_objTablesConfigurator.CapacityUnit = table_obj.CapacityUnitSetup
                m_objTablesConfigurator.LengthUnit = table_obj.LengthUnitSetup

                m_objTablesConfigurator.VentMode = table_obj.VentMode
                ' The vent mode is stored both in the configurator and in m_enumVentMode. The
                ' main-screen flag parsing and the curtain set-point choice read m_enumVentMode.
                m_enumVentMode = table_obj.VentMode
                m_objTablesConfigurator.GrowingZone = table_obj.GrowingZones
                m_objTablesConfigurator.NaturalVentilation = table_obj.NaturalVent
                m_objTablesConfigurator.TunnelVentilation = table_obj.Tunnel
                m_objTablesConfigurator.MinimumVentilation = table_obj.MinimumVent
                m_objTablesConfigurator.PressureUnit = table_obj.PressUnitSetup

                m_objTablesConfigurator.FeedCycleInCycle = table_obj.FeedCycleInCycle

                m_objTablesConfigurator.CurveSelector = table_obj.CurveSelector
                m_objTablesConfigurator.ScaleMode = table_obj.ScaleMode
                m_objTablesConfigurator.LevelControl = table_obj.LevelControl
                ' LevelControl must be copied before this check. The ContainsKey check keeps a
                ' repeated load from adding hot key 7 twice.
                If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_weight AndAlso Not m_listStrHotHeysCaptionKeys.ContainsKey(7) Then m_listStrHotHeysCaptionKeys.Add(7, "HK_AirStatus")

                ' PCI errors are rethrown with a prefix, so the outer handler logs them and marks
                ' the load as failed. The relay layout and analog outputs below are then not read.
                Try
                    _PCI = New Controller_403_Tables.PCI_Info(table_obj.PCI)
                    _PCI.InitializeTable(m_objTablesConfigurator)
                    _RelayExtensionExist = _PCI.CardExist(Ralsator.modConsts.CARDS_NAMES.Relay_Card)
                    'Must put this command here and not in cPlatinum class because it forces to add text to list
                    m_objTablesConfigurator.NofAnalogInputCards = _PCI.NumberOfAnalogInputCards
                    m_objTablesConfigurator.EmergencyCardSlotLocation = table_obj.EmergencyCardSlotLocation
                    m_enumListRelaySwitchCardType = _PCI.ListRelaySwitchCardType
                Catch ex As Exception
                    Throw New Exception("While getting PCI_Info:" & ex.ToString)
                End Try

                ' Relay positions 1 to 80 are copied from the table.
                For i = 1 To 80
                    _RelaysLayout(i) = table_obj.Relay(i)
                Next

                'Create Analog Output Currnet Array For Next Use
                ' Cleared first so a repeated read does not add a second set of eight outputs.
                m_arrayObjAnalogOutput.Clear()
                For i = 0 To 7
                    m_arrayObjAnalogOutput.Add(table_obj.AnalogOut(i))
                Next
                ' Update Analog Output Array in Table Configuration For Next Use
                m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray()

                m_enumEmptyHouse = table_obj.EmptyHouseMode
                m_objTablesConfigurator.ZeroPressure = table_obj.Zero_Pressure
                m_floatTemperatueReminderChange = table_obj.Reminder
                m_intControllerReferenceSetTemperature = table_obj.Temp
                ' GetSideVentSelection sends its own read (command 65) to set
                ' m_enumSideVentSelection, which VentAndCurtainsLevelBL depends on.
                ReadScaleLayout()
                GetSideVentSelection()
            End If
        Catch ex As Exception
            WriteErrorToFile("Platinum 4.03", "ReceiveOnce_Lite", m_intControllerNumber, , ex.ToString)
            m_boolLoadConfigProcessSucceded = False
        End Try
        ' Runs on success, on a failed read and after an exception, so the main-screen table data
        ' is always prepared.
        InitMainScreenTableData()
    End Sub
#End Region


    ''' <summary>
    ''' Without a name, the open TableObj's type name is used, so TableObj must be set in that case.
    ''' A table must appear in m_listStrTablesWithSetPoint. MinMaxLevel is enabled only for CO2 or
    ''' by-weight level control, the two modes for which ControlMenuTablesSetPointReference builds a
    ''' set table. WaterAndFeed is always enabled, and any other listed table is decided by the
    ''' base.
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        If SetPointTableName = "" Then
            SetPointTableName = TableObj.GetType().Name
        End If
        If m_listStrTablesWithSetPoint.Contains(SetPointTableName) Then
            If SetPointTableName = "MinMaxLevel" Then
                If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_CO2 Then
                    Return True
                ElseIf m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_weight Then
                    Return True
                Else
                    Return False
                End If

            ElseIf SetPointTableName = "WaterAndFeed" Then
                Return True
            Else
                Return MyBase.EnableDisableTablesSetpointBtn(SetPointTableName)
            End If
        Else
            Return False
        End If
    End Function

#Region "Set_Refernce For Setpoint Collection"
    ''' <summary>
    ''' Picks a set-point table for the open TableObj. The related list is cleared first,
    ''' CO2Treatment is mapped before the menu dispatch, and a menu method may replace that choice.
    ''' With a set table, the related tables are prepared and the table is initialized and shown.
    ''' With none, the base class handles the request. m_strSelectedMenu must hold one of the six
    ''' upper-case menu names for a menu method to run.
    ''' </summary>
    Public Overrides Sub Set_Refernce(ByVal table_caption As String)
        If TableObj Is Nothing Then
            MessageBox.Show("No Set Point!    ", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        SetTableObj = Nothing
        If _TableRelatedObjectList IsNot Nothing Then _TableRelatedObjectList.Clear()
        If TypeOf TableObj Is Controller_403_Tables.CO2Treatment Then
            SetTableObj = New Controller_403_Tables.Sys_CO2
        End If

        Select Case m_strSelectedMenu

            Case "CONTROL"
                ControlMenuTablesSetPointReference()
            Case "DEVICE"
                DeviceMenuTablesSetPointReference()
            Case "MANAGEMENT"
                ManagementMenuTablesSetPointReference()
            Case "SCALE"
                ScaleMenuTablesSetPointReference()
            Case "SERVICE"
                ServiceMenuTablesSetPointReference()
            Case "INSTALLATION"
                InstallMenuTablesSetPointReference()
        End Select

        If Not SetTableObj Is Nothing Then
            InitiateRelatedTable()
            SetTableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Show_Set()
        Else
            MyBase.Set_Refernce(table_caption)
        End If
    End Sub

    ''' <summary>
    ''' MinMaxLevel with a level control other than CO2 or by weight leaves SetTableObj as it was,
    ''' normally Nothing, so Set_Refernce falls back to the base. Both static pressure table
    ''' variants share one set table.
    ''' </summary>
    Protected Overrides Sub ControlMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "TemperatureCurve") Then
            SetTableObj = New Controller_403_Tables.Sys_Temp_Curve
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_RadiantHeaters)
        ElseIf CheckTableObjName(TableObj, "HumidityTreatment") Then
            SetTableObj = New Controller_403_Tables.Sys_Humidity
        ElseIf CheckTableObjName(TableObj, "StaticPressure_Precision") OrElse CheckTableObjName(TableObj, "StaticPressure_Standatd") Then
            SetTableObj = New Controller_403_Tables.Sys_StaticPressure
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
        ElseIf CheckTableObjName(TableObj, "MinMaxLevel") Then
            If m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_CO2 Then
                SetTableObj = New Controller_403_Tables.Sys_SoftMinMaxLevel
            ElseIf m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_weight Then
                SetTableObj = New Controller_403_Tables.Sys_ByWeightMinMaxLevel
            End If
        ElseIf CheckTableObjName(TableObj, "MinimumVentTimer") Then
            SetTableObj = New Controller_403_Tables.Sys_MinimumVentTimer
        End If
    End Sub

    ''' <summary>
    ''' Both light tables share Sys_Light, and both emergency table names share Sys_EmergencySet.
    ''' The temperature-and-timer set table gets four related tables.
    ''' </summary>
    Protected Overrides Sub DeviceMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "LevelsOfVentilation") Then
            SetTableObj = New Controller_403_Tables.Sys_VentilationLevels
        ElseIf CheckTableObjName(TableObj, "TempTimerSettings") Then
            SetTableObj = New Controller_403_Tables.Sys_TempAndTimerSetting
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_RadiantHeaters)
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_StirFan)
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_Temp_Curve)
        ElseIf CheckTableObjName(TableObj, "CoolPad") Then
            SetTableObj = New Controller_403_Tables.Sys_CoolPad
        ElseIf CheckTableObjName(TableObj, "Foggers") Then
            SetTableObj = New Controller_403_Tables.Sys_Foggers
        ElseIf CheckTableObjName(TableObj, "LightForFeedDays") Or CheckTableObjName(TableObj, "LightForNoFeedDays") Then
            SetTableObj = New Controller_403_Tables.Sys_Light
        ElseIf CheckTableObjName(TableObj, "StirFanProgram") Then
            SetTableObj = New Controller_403_Tables.Sys_StirFanProgram
        ElseIf CheckTableObjName(TableObj, "WaterAndFeed") Then
            SetTableObj = New Controller_403_Tables.Sys_WaterAndFeed
        ElseIf CheckTableObjName(TableObj, "VentAndCurtainLevels") Then
            SetTableObj = New Controller_403_Tables.Sys_VentAndCurtainLevels
        ElseIf CheckTableObjName(TableObj, "EmergencySetting") Or CheckTableObjName(TableObj, "EmergencySetting_PCI") Then
            SetTableObj = New Controller_403_Tables.Sys_EmergencySet
        End If
    End Sub

    ''' <summary>
    ''' A table not named here leaves SetTableObj unchanged, so a value set earlier in Set_Refernce
    ''' stays.
    ''' </summary>
    Protected Overrides Sub ServiceMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "NippleFlush") Then
            SetTableObj = New Controller_403_Tables.Sys_NippleFlushing
        ElseIf CheckTableObjName(TableObj, "FeederAndDrinkers") Then
            SetTableObj = New Controller_403_Tables.Sys_FeedersAndDrinkers
        End If
    End Sub

    ''' <summary>
    ''' CurtainSetup gets a set table only in Normal vent mode. In any other mode the base decides.
    ''' </summary>
    Protected Overrides Sub InstallMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "RelayLayout") Then
            SetTableObj = New Controller_403_Tables.Sys_RelayLayout
        ElseIf CheckTableObjName(TableObj, "CurtainSetup") And m_enumVentMode = VentMode.Normal Then
            SetTableObj = New Controller_403_Tables.Sys_VentAndCurtainLevels
        End If
    End Sub

    ''' <summary>
    ''' GlobalSetting is the only scale table given a set table here.
    ''' </summary>
    Protected Overrides Sub ScaleMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "GlobalSetting") Then
            SetTableObj = New Controller_403_Tables.Sys_BirdCurve
        End If
    End Sub

#End Region

    ''' <summary>
    ''' When no table is passed in, the related list is cleared and the hot key number picks the
    ''' table. A passed-in table skips that choice and keeps hot_key as given. Every choice except
    ''' the ARM light table sets hot_key to &amp;HFF, so the size step after initialization is
    ''' skipped. An unknown key shows a message and returns without logging. Initialization errors
    ''' are logged, and the table is still used.
    ''' </summary>
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)
        Try
            If HotKeyTable Is Nothing Then
                ClearTableRelatedObjectsList()
                Select Case hot_key
                    Case 0
                        HotKeyTable = New Controller_403_Tables.HK_TempAndHumidity
                        hot_key = &HFF  ' Disable light hk process
                    Case 1
                        HotKeyTable = New Controller_403_Tables.HK_Curve
                        hot_key = &HFF  ' Disable light hk process
                    Case 2
                        HotKeyTable = New Controller_403_Tables.HK_Curtains
                        hot_key = &HFF  ' Disable light hk process
                    Case 3
                        HotKeyTable = New Controller_403_Tables.HK_Scales
                        hot_key = &HFF  ' Disable light hk process
                    Case 4
                        If m_objTablesConfigurator.ArmControllerType Then
                            HotKeyTable = New Controller_403_Tables.HK_Light
                        Else
                            HotKeyTable = New Controller_403_Tables.HK_Light_XA
                            hot_key = &HFF  ' Disable light hk process
                        End If
                    Case 5
                        HotKeyTable = New Controller_403_Tables.HK_AnalogOutoput
                        hot_key = &HFF  ' Disable light hk process
                    Case 6
                        HotKeyTable = New Controller_403_Tables.HK_WaterAndFeed
                        hot_key = &HFF  ' Disable light hk process
                    Case 7
                        HotKeyTable = New Controller_403_Tables.HK_AirStatus
                        hot_key = &HFF  ' Disable light hk process
                    Case Else
                        MessageBox.Show("No Hot Key!   ", g_frmMainForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                End Select
            End If
            If Not HotKeyTable Is Nothing Then
                m_objTablesConfigurator.LangCollection = m_objLanguageControl
                m_objTablesConfigurator.tablecaption = HotKeyTable.ToString
                Try
                    HotKeyTable.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
                    ' Only the ARM light table (key 4) reaches this branch; it gets a table size
                    ' of 15. hot_key is passed ByVal, so the &HFF marks affect only this method.
                    If CBool(hot_key = 4 And CBool(m_objTablesConfigurator.ArmControllerType = True)) Then
                        HotKeyTable.TableSize = 15
                        hot_key = &HFF  ' Disable light hk process
                    End If
                Catch ex As Exception
                    WriteErrorToFile("Platinum 4.03", "CreateRequestedHotKey", m_intControllerNumber, ,
                                     "Failed to initialize object. problem may occur later on table display. (the error:" & vbCrLf &
                                     ex.ToString & vbCrLf & ")")
                End Try
            End If
            ' HotKeyTable is set on every path that reaches this line: each selected case assigns
            ' it, and the unknown-key case has already returned.
            WriteLoggerFile("Platinum 4.03", "CreateRequestedHotKey", ControlNumber, , "Create Hot Key:" & HotKeyTable.ToString.Replace("Ralsator", ""), , True)
        Catch ex As Exception
            WriteErrorToFile("Platinum 4.03", "CreateRequestedHotKey", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' A failed read leaves m_enumSideVentSelection at its earlier value.
    ''' </summary>
    Protected Overrides Sub GetSideVentSelection()
        WriteLoggerFile("Platinum 4.03", "receive_Once", 0, , " Get minimum vent use mode (command 65) ", , False)
        Dim minimum_vent_use_mode_table As New Controller_403_Tables.Sys_StaticPressure
        minimum_vent_use_mode_table.InitializeTable(m_objTablesConfigurator)
        If Not minimum_vent_use_mode_table.ReadData(m_intControllerNumber) Then
            Exit Sub
        End If
        minimum_vent_use_mode_table.CopyData(DataDirection.ControllerToVariables)
        m_enumSideVentSelection = minimum_vent_use_mode_table.SideVent
    End Sub

    ''' <summary>
    ''' Adds hot key 7 when level control is by weight and removes it otherwise, then refreshes the
    ''' captions. A second call with the same level control changes nothing in the key list.
    ''' </summary>
    Protected Sub UpdateHotKeysLayout()
        If CBool(m_objTablesConfigurator.LevelControl <> Controller_403_Tables.modConsts.LevelControl.by_weight And m_listStrHotHeysCaptionKeys.Keys.Contains(7)) Then
            m_listStrHotHeysCaptionKeys.Remove(7)
        ElseIf CBool(m_objTablesConfigurator.LevelControl = Controller_403_Tables.modConsts.LevelControl.by_weight And Not m_listStrHotHeysCaptionKeys.Keys.Contains(7)) Then
            m_listStrHotHeysCaptionKeys.Add(7, "HK_AirStatus")
        End If
        SetHotKeysCaption()
    End Sub

#Region "Update Table Data"
    ''' <summary>
    ''' Copies values changed in the open TableObj and SetTableObj into fields and the configurator.
    ''' Each block checks the table by name and reads from a list filled by the table's
    ''' UpdateVariables. The positions in that list are fixed per table, so changing what a table
    ''' puts there means changing the indexes here. Several blocks end with VentAndCurtainsLevelBL,
    ''' so the vent-and-curtain menu state follows layout and ventilation changes.
    ''' </summary>
    Public Overrides Sub UpdateVariables()
        Dim counter_index As Integer
        If CheckTableObjName(TableObj, "RelayLayout_PCI") Then
            ' The layout is updated before VentAndCurtainsLevelBL, which checks relay codes in it.
            TableObj.UpdateRelayArray(_RelaysLayout)
            m_enumListRelaySwitchCardType = CType(TableObj, Controller_403_Tables.RelayLayout_PCI).ListRelaySwitchCardType
            VentAndCurtainsLevelBL()
        End If

        If TypeOf TableObj Is Ralsator.AnalogOutput Then
            CType(TableObj, Ralsator.AnalogOutput).UpdateAnalogOutputArray(m_arrayObjAnalogOutput)
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray()
        End If

        If CheckTableObjName(TableObj, "ControlMode") Then
            m_objUpdateVariablesList.Clear()
            TableObj.UpdateVariables(m_objUpdateVariablesList)
            ' Position 0 holds the empty-house mode and position 1 the level control. The hot keys
            ' are then brought in line with the new level control.
            m_enumEmptyHouse = CByte(m_objUpdateVariablesList(0))
            m_objTablesConfigurator.LevelControl = m_objUpdateVariablesList(1)
            UpdateHotKeysLayout()
        End If

        If CheckTableObjName(TableObj, "SystemParameters") Then
            m_objUpdateVariablesList.Clear()
            TableObj.UpdateVariables(m_objUpdateVariablesList)
            ' The list holds the feed inventory values, then the side-vent selection, with the
            ' feed-cycle flag last. If it has no more entries than the inventory, only position 0
            ' is used, as the side vent. Otherwise positions 0 to count − 1 go to FeedInventory. A
            ' finished For loop leaves counter_index one past lastIndex, so the next position is
            ' the side vent. Example: 4 inventory entries and 6 values give inventory 0–3, side
            ' vent 4 and flag 5.
            If m_objUpdateVariablesList.Count <= m_objTablesConfigurator.FeedInventory.count Then
                m_enumSideVentSelection = CInt(m_objUpdateVariablesList(0))
            Else
                Dim lastIndex As Integer = CInt(m_objTablesConfigurator.FeedInventory.count - 1)
                For counter_index = 0 To lastIndex
                    m_objTablesConfigurator.FeedInventory(counter_index) = m_objUpdateVariablesList(counter_index)
                Next
                m_enumSideVentSelection = CInt(m_objUpdateVariablesList(counter_index))
            End If
            VentAndCurtainsLevelBL()
            ' Any non-zero last entry turns feed cycles on. FeedCycleInCycle decides whether the
            ' Light menu asks for feed or no-feed days.
            If Not m_objUpdateVariablesList(m_objUpdateVariablesList.Count - 1) = 0 Then
                m_objTablesConfigurator.FeedCycleInCycle = True
            Else
                m_objTablesConfigurator.FeedCycleInCycle = False
            End If
        End If

        If CheckTableObjName(TableObj, "Setup", New List(Of String)({"Curtain"})) Then
            m_objUpdateVariablesList.Clear()
            TableObj.UpdateVariables(m_objUpdateVariablesList)
            ' Positions: 0 temperature, 1 weight, 2 pressure, 3 capacity, 4 length, 5 growing
            ' zone, 6 minimum and 7 natural ventilation. Tunnel (8) is read only when the list has
            ' at least nine entries; otherwise the earlier value stays.
            m_objTablesConfigurator.TemperatureUnit = m_objUpdateVariablesList(0)
            m_objTablesConfigurator.WeightUnit = m_objUpdateVariablesList(1)
            m_objTablesConfigurator.PressureUnit = m_objUpdateVariablesList(2)
            m_objTablesConfigurator.CapacityUnit = m_objUpdateVariablesList(3)
            m_objTablesConfigurator.LengthUnit = m_objUpdateVariablesList(4)
            m_objTablesConfigurator.GrowingZone = m_objUpdateVariablesList(5)
            m_objTablesConfigurator.MinimumVentilation = m_objUpdateVariablesList(6)
            m_objTablesConfigurator.NaturalVentilation = m_objUpdateVariablesList(7)
            If m_objUpdateVariablesList.Count >= 9 Then
                m_objTablesConfigurator.TunnelVentilation = m_objUpdateVariablesList(8)
            End If

            ' Each stored feed inventory value goes through Convert_KG_LB, with the table set to
            ' the current WeightUnit, and is written back. So the stored values are rewritten
            ' every time a Setup table is applied.
            For inputIndex As Integer = 0 To m_objTablesConfigurator.FeedInventory.count - 1
                CType(TableObj, SolnoLio.cUnits).WeightUnit = Me.WeightUnit
                m_objTablesConfigurator.FeedInventory(inputIndex) = CType(TableObj, SolnoLio.cUnits).Convert_KG_LB(m_objTablesConfigurator.FeedInventory(inputIndex))
            Next
            VentAndCurtainsLevelBL()
            ' The main-screen data is rebuilt once the units and ventilation settings have
            ' changed.
            InitMainScreenTableData()
        End If

        If IsScaleSettingTableInclude(TableObj) Then
            m_objUpdateVariablesList.Clear()
            TableObj.UpdateVariables(m_objUpdateVariablesList)
            ' Scale-setting tables place the scale mode at position 0.
            m_objTablesConfigurator.ScaleMode = m_objUpdateVariablesList(0)
        End If

        If CheckTableObjName(TableObj, "GrowthDay") Then
            m_objUpdateVariablesList.Clear()
            TableObj.UpdateVariables(m_objUpdateVariablesList)
            m_intGrowthDay = m_objUpdateVariablesList(0)
        End If

        If CheckTableObjName(TableObj, "ScaleLayout") Then
            m_objUpdateVariablesList.Clear()
            TableObj.UpdateVariables(m_objUpdateVariablesList)
            m_objTablesConfigurator.SiloSelected = m_objUpdateVariablesList(0)
        End If

        If Not SetTableObj Is Nothing Then
            If CheckTableObjName(SetTableObj, "Sys_Temp_Curve") Then
                ' The reminder-change value is passed straight to the set table's UpdateVariables.
                SetTableObj.UpdateVariables(m_floatTemperatueReminderChange)
            End If
            If CheckTableObjName(SetTableObj, "Sys_WaterAndFeed") Then
                Dim feed_cycle As Byte
                ' feed_cycle starts at 0. Any value other than 1 left in it turns feed cycles on,
                ' and exactly 1 turns them off.
                SetTableObj.UpdateVariables(feed_cycle)
                If feed_cycle <> 1 Then
                    m_objTablesConfigurator.FeedCycleInCycle = True
                Else
                    m_objTablesConfigurator.FeedCycleInCycle = False
                End If
            End If

            ' One inventory entry is written per list value, starting at index 0, so the list must
            ' not be longer than the inventory.
            If CheckTableObjName(SetTableObj, "Sys_FeedInventory") Then
                m_objUpdateVariablesList.Clear()

                SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                For counter_index = 0 To m_objUpdateVariablesList.Count - 1
                    m_objTablesConfigurator.FeedInventory(counter_index) = m_objUpdateVariablesList(counter_index)
                Next
            ElseIf CheckTableObjName(SetTableObj, "Sys_StaticPressure") Then
                m_objUpdateVariablesList.Clear()
                SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                m_enumSideVentSelection = CInt(m_objUpdateVariablesList(0))
                VentAndCurtainsLevelBL()
            End If
        End If
    End Sub


    ''' <summary>
    ''' The table's ToString text, with either namespace prefix removed, must exactly match a listed
    ''' name. For example, "Controller_403_Tables.GlobalSetting" becomes "GlobalSetting" and
    ''' matches. A name under any other namespace keeps its prefix and does not match.
    ''' </summary>
    Protected Overrides Function IsScaleSettingTableInclude(table As Object) As Boolean
        Dim table_list_that_include_scale_setting_items As New List(Of String)({"GlobalSetting", "ScaleHistory", "BirdCurve", "GlobalSetting", "Last100Weights"})
        Dim dummy_table_name As String = table.ToString.Replace("Ralsator.", "").Replace("Controller_403_Tables.", "")
        If table_list_that_include_scale_setting_items.Contains(dummy_table_name) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Decides from the relay layout whether a group is present. The by-weight setup needs both the
    ''' min and max relay of at least one of three pairs, and otherwise returns NonExist at once.
    ''' Levels of ventilation counts fans from TUN_FAN1 to EXH_FAN10. Recirculation and
    ''' water-and-feed return on the first relay found. Groups without a case rely only on the
    ''' analog-output test below. Example: ByWaight_Min1 with ByWaight_Max2 alone gives NonExist.
    ''' </summary>
    Protected Overrides Function CheckRelayGroupExisiting(ByVal Relay_Group As DalnoMex.RelayGruop) As DalnoMex.RelayGroupExistingStatus
        Dim found As Integer = 0
        Select Case Relay_Group
            Case RelayGruop.ByWaight_minmax_Setup
                Dim ByWaightArray(,) As Relays = {{Relays.ByWaight_Min1, Relays.ByWaight_Max1}, {Relays.ByWaight_Min2, Relays.ByWaight_Max2}, {Relays.ByWaight_Min3, Relays.ByWaight_Max3}}
                For AW_Group As Integer = 0 To 2
                    found = 0
                    For index As Integer = 0 To 1
                        If RelayExist(_RelaysLayout, ByWaightArray(AW_Group, index)) Then
                            found += 1
                        End If
                    Next
                    If found = 2 Then
                        Return RelayGroupExistingStatus.RelayGroupExist
                    End If
                Next
                Return RelayGroupExistingStatus.RelayGroupNonExist

            Case RelayGruop.LevelsOfVentilation
                ' The loop steps through every enum value between the two ends, so any code lying
                ' between the named fans is tested as well.
                For currrlay As Relays = Relays.TUN_FAN1 To Relays.EXH_FAN10
                    If RelayExist(_RelaysLayout, currrlay) Then
                        found += 1
                    End If
                Next

            Case RelayGruop.Recirculation
                For currrlay As Relays = Relays.STIRFAN1 To Relays.STIRFAN15
                    If RelayExist(_RelaysLayout, currrlay) Then
                        Return RelayGroupExistingStatus.RelayGroupExist
                    End If
                Next

            Case RelayGruop.WaterAndFeed
                For currrlay As Relays = Relays.WATER1 To Relays.AUGER2
                    If RelayExist(_RelaysLayout, currrlay) Then
                        Return RelayGroupExistingStatus.RelayGroupExist
                    End If
                Next
        End Select
        ' Falls through from every case that did not return. If a vent or curtains controller
        ' analog output is configured, any group other than water-and-feed or recirculation,
        ' including one with no matching relays, is reported as existing.
        If Relay_Group <> RelayGruop.WaterAndFeed AndAlso Relay_Group <> RelayGruop.Recirculation AndAlso (AnalogOutputExist(New Ralsator.modConsts.Analog_Outputs() {Ralsator.modConsts.Analog_Outputs.Vent_Controller_AO}) Or AnalogOutputExist(New Ralsator.modConsts.Analog_Outputs() {Ralsator.modConsts.Analog_Outputs.Curtains_Controller_AO})) Then
            found += 1
        End If
        If found > 0 Then
            Return RelayGroupExistingStatus.RelayGroupExist
        End If

        Return RelayGroupExistingStatus.RelayGroupNonExist
    End Function


#End Region

#Region "Relay Tests"

    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
        ' The flag is set before the extension check, so it keeps the requested value even when
        ' the method exits early. Without a relay card reported by the PCI info, the extension
        ' view shows a message and loads nothing. Otherwise the test table is initialized, any
        ' open test form is closed, and a new one is created and titled before the timer starts.
        read_relay_extension = show_relay_extension
        If show_relay_extension Then
            If Not _RelayExtensionExist Then
                MessageBox.Show(m_objLanguageControl("PP_Extension_Msg0") & vbCrLf & m_objLanguageControl("PP_Extension_Msg1"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        ClearTableRelatedObjectsList()
        ' The relay test table is made for this house on every load (the 4.05 hands its own in): one
        ' left by another house reads that house's table.
        If Not TypeOf Me Is cControl_405 Then
            g_objRelaysTest = New Controller_403_Tables.RelaysTest
        End If
        InitiateRelatedTable()
        g_objRelaysTest.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
        CloseRelayTestForm()
        m_frmRelaysTestLayout = New frmRelays
        If show_relay_extension Then
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form1")
        Else
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form0")
        End If
        m_frmRelaysTestLayout.load_tabs = load_tab
        g_frmMainForm.ShowCommunicationInfoForm(DataDirection.Receive)
        ' The timer's first tick reads the table (READ_TABLE, the 2.23's WaitForReply and the
        ' 4.06's Read); relay_test_idle is IDLE, on which the timer only waits.
        _RelayTestStatus = RelayTestStaus.READ_TABLE
        ApplicationTimersClassObj.relaysTableTimer.Start()
    End Sub

    Protected Overrides Sub UpdateVisionRelaysParameters()
        ' The three weather statuses are zeroed on each refresh, before the relay groups are
        ' written.
        g_objVision.Status(VISION_ITEMS.mini_air_temperature) = 0
        g_objVision.Status(VISION_ITEMS.max_air_temperature) = 0
        g_objVision.Status(VISION_ITEMS.snow) = 0
        Dim ActiveFanEnd As Relays = CType(8, Relays)
        ' With two analog input cards, the active-fan range ends at
        ' HEAT16; otherwise it ends at code 8.
        If m_objTablesConfigurator.NofAnalogInputCards = 2 Then
            ActiveFanEnd = Relays.HEAT16
        End If
        UpdateVisionRelaysStatus(VISION_ITEMS.Active_Fan, Ralsator.modConsts.Relays.HEAT1, ActiveFanEnd)
        UpdateVisionRelaysStatus(VISION_ITEMS.Heaters, CType(17, Relays), Relays.RADIANT16LOW)
        UpdateVisionRelaysStatus(VISION_ITEMS.Inlet, Relays.TUN_FAN1, CType(84, Relays))
        UpdateVisionRelaysStatus(CType(20, VISION_ITEMS), CType(85, Relays), Relays.EXH_FAN10)
        UpdateVisionRelaysStatus(CType(40, VISION_ITEMS), Relays.STIRFAN1, Relays.STIRFAN15)
        UpdateVisionRelaysStatus(VISION_ITEMS.Outlet, CType(110, Relays), CType(113, Relays))
        UpdateVisionRelaysStatus(VISION_ITEMS.Outlet, Relays.FOGGER1, Relays.FOGGER4)
        UpdateVisionRelaysStatus(VISION_ITEMS.Tunnel, CType(114, Relays), CType(115, Relays))
        UpdateVisionRelaysStatus(VISION_ITEMS.Tunnel, CType(116, Relays), CType(117, Relays))
        update_vision_lights()
    End Sub

    Protected Overrides Sub update_vision_lights()
        ' For each of the four lights, the vision status is first set to "off". A light that is in
        ' the layout and on gets its LightStatus level; if its dimmer output is not configured,
        ' the status is then replaced with the plain on code. The vision entries are Light1 plus
        ' the loop index, so the four light items must be consecutive. Any exception ends the loop
        ' quietly, keeping the lights already updated.
        Try
            Dim light_relay_code() As Relays = {Relays.LIGHT1, Relays.LIGHT2, Relays.LIGHT3, Relays.LIGHT4}
            Dim dimmer_device_code() As Ralsator.modConsts.Analog_Outputs = {Ralsator.modConsts.Analog_Outputs.light1, Ralsator.modConsts.Analog_Outputs.light2, Ralsator.modConsts.Analog_Outputs.light3, Ralsator.modConsts.Analog_Outputs.light4}
            Dim vision_index As VISION_ITEMS = VISION_ITEMS.Light1
            Dim current_relay_index As Integer
            For loop_index As Integer = 0 To light_relay_code.Length - 1
                g_objVision.Status(CInt(vision_index) + loop_index) = "off"
                current_relay_index = Utilities.RelayIndex(_RelaysLayout, light_relay_code(loop_index))
                If current_relay_index > -1 Then
                    If m_objMainScreen.is_relay_status_on(current_relay_index) Then
                        g_objVision(CInt(vision_index) + loop_index) = m_objMainScreen.LightStatus(loop_index)
                        If Not m_arrayObjAnalogOutput.Contains(dimmer_device_code(loop_index)) Then
                            g_objVision.Status(CInt(vision_index) + loop_index) = VisionRelayStatusCode.on
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

    Protected Overrides Sub VentAndCurtainsLevelBL()
        ' Lets the vent-and-curtain table open only if at least one relay used by an enabled vent
        ' mode is in the layout, and otherwise picks the message key that names what is missing.
        ' Candidates are the inlet and attic relays for minimum ventilation, the four curtain
        ' relays for natural ventilation, and TUNNEL_OP for tunnel ventilation or a Tunnel_Inlet
        ' side vent. The open flag is reset to False on every call.
        m_boolVentAndCurtainTableCanOpen = False
        Dim relayListForTest As New List(Of Relays)
        If m_objTablesConfigurator.MinimumVentilation = DalnoMex.YES_NO.yes Then
            relayListForTest.AddRange(New Relays() {Relays.INLET_OP, Relays.INLET_OP_2, Relays.ATTIC_OP})
        End If
        If m_objTablesConfigurator.NaturalVentilation = DalnoMex.YES_NO.yes Then
            relayListForTest.AddRange(New Relays() {Relays.CURT1_Op, Relays.CURT2_Op, Relays.CURT3_Op, Relays.CURT4_OP})
        End If
        If m_objTablesConfigurator.TunnelVentilation = DalnoMex.YES_NO.yes Then
            relayListForTest.AddRange(New Relays() {Relays.TUNNEL_OP})
        End If
        ' A Tunnel_Inlet side vent needs the tunnel relay even when tunnel ventilation is off. The
        ' Contains check stops TUNNEL_OP from being added twice, which would change the list-size
        ' messages below.
        If m_enumSideVentSelection = SIDE_VENT.Tunnel_Inlet And Not relayListForTest.Contains(Relays.TUNNEL_OP) Then
            relayListForTest.AddRange(New Relays() {Relays.TUNNEL_OP})
        End If
        ' With no candidates, the message changes only for the no-vent side selection. Any other
        ' selection keeps the key set by an earlier call.
        If relayListForTest.Count = 0 Then
            If m_enumSideVentSelection = SIDE_VENT.noVent Then
                m_strVentAndCurtainsMsg = "COMMON_NoVentModeDefine"
            End If
        Else
            For Each relay_code As Relays In relayListForTest
                If RelayExist(_RelaysLayout, relay_code) Then
                    m_boolVentAndCurtainTableCanOpen = True
                    Exit For
                End If
            Next
            ' The general key is set even when a relay was found, but it is shown only when the
            ' table cannot open.
            m_strVentAndCurtainsMsg = "COMMON_NoCurtainDeviceDefine"
            If m_boolVentAndCurtainTableCanOpen = False Then
                ' The size of the candidate list shows which vent modes added relays. 1 means only
                ' the tunnel relay. 3 means only minimum ventilation. 4 with TUNNEL_OP means
                ' minimum ventilation plus the tunnel. 4 without TUNNEL_OP means only natural
                ' ventilation. Every other size keeps the general "no curtain device" message.
                Select Case CShort(relayListForTest.Count)
                    Case 1
                        m_strVentAndCurtainsMsg = "COMMON_NoTunnelDefine"
                    Case 3
                        m_strVentAndCurtainsMsg = "COMMON_NoInletDefine"
                    Case 4
                        If relayListForTest.Contains(Relays.TUNNEL_OP) Then
                            m_strVentAndCurtainsMsg = "COMMON_NoTunnelInletDefine"
                        Else
                            m_strVentAndCurtainsMsg = "COMMON_NoCurtainsDefine"
                        End If
                End Select
            End If
        End If
    End Sub
    Protected Overrides Function GetRelaysNames() As List(Of String)
        ' Enum.GetNames returns the names in order of their values, not in the order they are
        ' declared.
        Return New List(Of String)([Enum].GetNames(GetType(Controller_403_Tables.modConsts.Relays)))
    End Function

    Protected Overrides Function GetAnalogSensorsCodes() As List(Of String)
        Return New List(Of String)([Enum].GetNames(GetType(Ralsator.modConsts.AnalogSensorsCodes)))
    End Function

    Protected Overrides Sub UpdateMortalityForBITest()
        ' Reads the bird inventory, puts four random mortality values from 1 to 198 into it
        ' (Random.Next leaves out its upper bound), and sends the table back to the controller.
        ' The related list is replaced by a single empty table that carries the bird-inventory
        ' command, the same setup the Bird Inventory menu uses.
        Dim g_RandomGenerator As New Random
        Dim mortality_table As New Controller_403_Tables.BirdInventory
        If _TableRelatedObjectList Is Nothing Then _TableRelatedObjectList = New List(Of Object)
        _TableRelatedObjectList.Clear()
        _TableRelatedObjectList.Add(New cEmptyTable)
        _TableRelatedObjectList(0).TableCmd = Commands.BirdInventoryData

        InitializeRequestedTableObject(mortality_table, "Mortality")

        mortality_table.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
        mortality_table.ReadData(m_intControllerNumber)
        mortality_table.CopyData(DataDirection.ControllerToVariables)
        mortality_table.UpdateMortality(g_RandomGenerator.Next(1, 199), g_RandomGenerator.Next(1, 199), g_RandomGenerator.Next(1, 199), g_RandomGenerator.Next(1, 199)) 'forTEST
        mortality_table.CopyData(DataDirection.VariablesToController)
        mortality_table.TransmitData(m_intControllerNumber)
        Utilities.DisposeObject(mortality_table)
        Utilities.DisposeObject(g_RandomGenerator)

    End Sub

End Class
