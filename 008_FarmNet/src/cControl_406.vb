' Adapts the cControl_405 controller to the 406 tables: it picks 406-specific table objects for
' menu, history, collect and hot-key requests, and it turns the relay layout plus the main-screen
' object into main-screen and vision values. The menu overrides set TableObj, or SetTableObj, and
' add entries to _TableRelatedObjectList for the keys they know. They clear the key and then
' mostly hand on to the base, which receives either an empty key or an untouched one. Main-screen
' and vision methods share _RelaysLayout, m_objMainScreen and m_arrayObjAnalogOutput, and
' count_active_relays maps relay codes to slots for most of them. After a relay layout edit,
' UpdateVariables reruns VentAndCurtainsLevelBL, whose flag and message DeviceMenuTables later
' reads for the vent and curtain table.
Imports Controller_406_Tables.modConsts
Imports DalnoMex

''' <summary>
''' Most table overrides handle only their own keys and leave every other key untouched, so the base
''' version still sees it.
''' </summary>
Public Class cControl_406
    Inherits cControl_405
    Sub New(ByVal control As cController)

        MyBase.New(control)
        ' The four light-group status keys map, in order, to the numbers 148 to 151. The
        ' dictionary is built for each instance after the base constructor has run.
        m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of DalnoMex.MainScreenParametersKeys, Short)
        m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.LightFirstGroupStatus, 148)
        m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.LightSecondGroupStatus, 149)
        m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.LightThirdGroupStatus, 150)
        m_listLightMainScreenKeyToLightDeviceID.Add(DalnoMex.MainScreenParametersKeys.LightForthGroupStatus, 151)

    End Sub
    ''' <summary>
    ''' index is a slot in _RelaysLayout, not a relay code, and the code stored in that slot decides
    ''' the result. A slot holding 20 returns True and one holding 140 returns False. An empty slot
    ''' holding 0 also returns True. An index outside the array lands in the Catch, whose Nothing
    ''' becomes False for a Boolean.
    ''' </summary>
    Protected Overrides Function IsTemperatureRelaytedRelay(ByVal index As Integer) As Boolean
        Try
            If _RelaysLayout(index) < 136 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return Nothing
        End Try

    End Function
    Public Overrides ReadOnly Property RelaysTable() As Object()
        Get
            Dim returnValue() As Object

            Dim j As Integer = 0
            ' Slot 0 is skipped and slots holding 0 are left out, so the result lists assigned
            ' codes in slot order. For slots {x, 5, 0, 140} the result is {5, 140}. When no slot
            ' is assigned, returnValue is never dimensioned and Nothing is returned.
            For I As Integer = 1 To _RelaysLayout.Length - 1
                If CShort(_RelaysLayout(I)) <> 0 Then
                    ' The array grows by one before each kept code is stored, so its length always
                    ' equals the number of codes kept so far.
                    ReDim Preserve returnValue(j)
                    returnValue(increase(j)) = _RelaysLayout(I)
                End If
            Next
            Return returnValue
        End Get
    End Property
    ''' <summary>
    ''' Uses the same walk as the parameterless RelaysTable but also drops codes of 136 and up,
    ''' through IsTemperatureRelaytedRelay. For slots {x, 5, 0, 140} it gives {5}. With the flag
    ''' False it returns the unfiltered table.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable(ByVal temperature_relayted_relays_only As Boolean) As Object()
        Get
            Dim returnValue() As Object
            If temperature_relayted_relays_only Then
                Dim j As Integer = 0
                For I As Integer = 1 To _RelaysLayout.Length - 1
                    ' "And" does not short-circuit, so IsTemperatureRelaytedRelay runs for empty
                    ' slots too. Its result does not matter there, because the zero test already
                    ' fails.
                    If CShort(_RelaysLayout(I)) <> 0 And IsTemperatureRelaytedRelay(I) Then
                        ReDim Preserve returnValue(j)
                        returnValue(increase(j)) = _RelaysLayout(I)
                    End If
                Next
                Return returnValue
            Else
                Return RelaysTable
            End If

        End Get
    End Property
    Public Overrides Sub CreateMainScreenObject()
        ' The object made here is the source that the Show methods, count_active_relays and
        ' update_vision_lights read relay states, curtain positions and light levels from.
        m_objMainScreen = New Controller_406_Tables.MainScreen
    End Sub
    Protected Overrides Sub ShowSensorsParametersValuesInMainScreen()
        ' The base fills the shared parameters first, and these updates then add the 406 values.
        ' The target pressure is also kept in m_floatTargetPressure.
        MyBase.ShowSensorsParametersValuesInMainScreen()
        m_floatTargetPressure = m_objMainScreen.Target_Pressure
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.TargetPressure, m_objMainScreen.TargetPressureAsString, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.TunnelTemp, m_objMainScreen.TunnelTemperature, m_intControllerNumber)
        ' The static pressure text is built from the pressure-card fail flag, the configured zero
        ' pressure and the localized fail text.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.StaticPressure, m_objMainScreen.StaticPressure(m_objTablesConfigurator.PressureCardFailed = DalnoMex.YES_NO.Yes, m_objTablesConfigurator.ZeroPressure, Language("COMMON_Fail")), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.CircuitBreaker, m_objMainScreen.CircuitBreaker, m_intControllerNumber)
        ' The humidity sensor status is copied into the configurator before the four humidity
        ' readings are posted.
        m_objTablesConfigurator.HumiditySensorsStatus = m_objMainScreen.HumiditySensorStatus
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.humidity1, m_objMainScreen.Humidity1, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.humidity2, m_objMainScreen.Humidity2, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.humidity_avg, m_objMainScreen.Humidity_avg, m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.humidity_out, m_objMainScreen.Humidity_out, m_intControllerNumber)


    End Sub
    Protected Overrides Sub ShowRelaysParametersValuesInMainScreen()
        Try

            '------------------
            '<<Lights>>
            '------------------
            Dim last As Relays
            last = 16
            ' Story lights count codes 1 to 16 one by one. Side lights step by 3 from 17 (17, 20,
            ' ... 62) and tunnel lights step by 3 from 18 (18, 21, ... 63), which is 16 codes
            ' each. Each result is a lit count, the off text, or "- - -" when no code of the range
            ' is in the layout.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.LightStoryRelays, count_active_relays(1, last, 1), m_intControllerNumber)
            last = 62
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.LightSideRelays, count_active_relays(17, last, 3), m_intControllerNumber)
            last = 63
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.LightTunnelRelays, count_active_relays(18, 63, 3), m_intControllerNumber)


            '------------------
            '<<Fans>>
            '------------------
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.FanStoryRelays, count_active_relays(65, 84), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.FanSideRelays, count_active_relays(85, 94), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.FanTunnelRelays, count_active_relays(95, 109), m_intControllerNumber)

            '---------------
            '<<Openers>>
            '---------------
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.OpenerStoryRelays, count_active_relays(110, 113), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.OpenerSideRelays, count_active_relays(114, 117), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.OpenerTunnelRelays, count_active_relays(118, 121), m_intControllerNumber)

            '--------------------
            '<<Curtains>>
            '--------------------

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.CurtainState, m_objMainScreen.CurtainPosition(0), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain2State, m_objMainScreen.CurtainPosition(1), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain3State, m_objMainScreen.CurtainPosition(2), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain4State, m_objMainScreen.CurtainPosition(3), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain5State, m_objMainScreen.CurtainPosition(4), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain6State, m_objMainScreen.CurtainPosition(5), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain7State, m_objMainScreen.CurtainPosition(6), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Curtain8State, m_objMainScreen.CurtainPosition(7), m_intControllerNumber)


            '------------------
            '<<Boolers>>
            '------------------
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Boiler1Relays, count_active_relays(130, 130, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Boiler2Relays, count_active_relays(131, 131, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Boiler3Relays, count_active_relays(132, 132, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.Boiler4Relays, count_active_relays(133, 133, 1, True), m_intControllerNumber)

            '----------------------------
            '<<LIGHTS - DIMMER DISPLAY>>
            '----------------------------
            SetLightsDisplayStatusesOnMainScreen()

            '------------------
            '<<Fong Pump>>
            '------------------
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.FoggingPumpRelays1, count_active_relays(140, 143), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.FoggingPumpRelays2, count_active_relays(144, 147), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.FoggingPumpRelays3, count_active_relays(152, 155), m_intControllerNumber)


            '------------------
            '<<CoolingPad>>
            '------------------
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.CoolingPad1Relays, count_active_relays(163, 163, 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.CoolingPad2Relays, count_active_relays(164, 164, 1, True), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.CoolingPadPadFanRelays, count_active_relays(165, 174), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParameters.CoolingPadSideFansRelays, count_active_relays(179, 182), m_intControllerNumber)

        Catch ex As Exception
            ' A failure stops the remaining updates. The error is logged with the controller
            ' number and is not rethrown.
            WriteErrorToFile("Platinum 4.06", "ShowRelaysParametersValuesInMainScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Walks LIGHT1 to LIGHT4 together with two other counters: the status key, starting at
    ''' LightFirstGroupStatus, and the screen light channel, starting at 0. All three advance once
    ''' per pass. The third pass writes the third group key from LightStatus(2) and LIGHT_BREEDING.
    ''' </summary>
    Protected Overrides Sub SetLightsDisplayStatusesOnMainScreen()
        Dim AnalaogChannelOfLight As Short
        Try

            Dim lightKey As DalnoMex.MainScreenParametersKeys = DalnoMex.MainScreenParametersKeys.LightFirstGroupStatus
            Dim lightAnalogOutputs() As Analog_Outputs = {Analog_Outputs.LIGHT_UP, Analog_Outputs.LIGHT_DOWN, Analog_Outputs.LIGHT_BREEDING, Analog_Outputs.Lignt5}
            ' Each pass moves to the next status key and the next analog channel.
            ' lightAnalogOutputs is indexed by the code's offset from LIGHT1, so this range may
            ' span at most four codes. Any more ends in the Catch.
            For currentLightCode As Relays = Relays.LIGHT1 To Relays.LIGHT4
                Dim analogValue As String = ""
                ' The percentage text is built only when the FirstOrDefault lookup of this light's
                ' output in m_arrayObjAnalogOutput evaluates as True. An absent output yields the
                ' default value.
                If (m_arrayObjAnalogOutput.FirstOrDefault(Function(x) x = lightAnalogOutputs(currentLightCode - Relays.LIGHT1))) Then
                    analogValue = "  " & m_objMainScreen.LightStatus(AnalaogChannelOfLight) & "%"
                End If
                ' With a single code and the on/off flag set, this gives the off text, the on
                ' text, or "- - -" when the light relay is not in the layout.
                Dim relayValue As String = count_active_relays(currentLightCode, currentLightCode, 1, True)
                ' The percentage is added only to an off or on reading, so "- - -" is shown bare
                ' even when a dimmer output exists. For example, LIGHT2 on with 60 in channel 1
                ' shows the on text followed by "  60%".
                If (relayValue.ToUpper = Language("COMMON_off_on0").ToString.ToUpper Or relayValue.ToUpper = Language("COMMON_off_on1").ToString.ToUpper) And analogValue <> "" Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(lightKey, relayValue & analogValue, m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(lightKey, relayValue, m_intControllerNumber)
                End If
                ' Adding 1 moves to the next enum value, so the next pass writes the following
                ' group's key.
                lightKey += 1
                AnalaogChannelOfLight += 1
            Next
        Catch ex As Exception
            WriteErrorToFile("Platinum 4.06", "set_main_screen_lights_display", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Maps each code from from_relay to to_relay, stepping by index_step, to its slot with
    ''' Utilities.RelayIndex, where -1 means not in the layout. Only codes that are present are
    ''' checked on the screen object, and each one that is on is counted. From 140 to 143, with 140
    ''' and 142 present and only 142 on, the result is "1", or the on text when return_on_off_string
    ''' is set.
    ''' </summary>
    Protected Overloads Overrides Function count_active_relays(ByVal from_relay As Short, ByVal to_relay As Short, Optional ByVal index_step As Short = 1, Optional ByVal return_on_off_string As Boolean = False) As String
        'must test if all relays is on or some ...
        'returnStatus merge status byte flag
        Dim _return_on_off_status_byte As Short = 0
        Dim i As Relays
        Dim curr_relay_index As Integer
        Dim is_relay_exist As Boolean = False
        For i = from_relay To to_relay Step index_step
            curr_relay_index = Utilities.RelayIndex(_RelaysLayout, i)
            If curr_relay_index > -1 Then
                is_relay_exist = True
                If m_objMainScreen.is_relay_status_on(curr_relay_index) Then
                    _return_on_off_status_byte += 1
                End If
            End If
        Next
        ' With no lit relay the result is the off text if at least one code was found, and "- - -"
        ' otherwise. The flag changes the result only when some relay is on.
        If _return_on_off_status_byte = 0 Then
            If is_relay_exist Then
                Return Language("COMMON_off_on0")
            Else
                Return "- - -"
            End If

        Else
            If return_on_off_string Then
                Return Language("COMMON_off_on1") 'on
            Else
                Return _return_on_off_status_byte.ToString
            End If

        End If


    End Function
    ''' <summary>
    ''' Codes fall into three bands. Below AS_RELAY_1 the key is the enum name.
    ''' AS_RELAY_1 to 80 are numbered by offset from 1, so AS_RELAY_1 + 4 gives
    ''' "RelayCode_AS_RELAY_5". Above that the enum name is used again, and a code with no name
    ''' becomes its number.
    ''' </summary>
    Protected Overrides Function GetRelayLanguageString(ByVal RelayCode As Integer) As String

        If RelayCode < Relays.AS_RELAY_1 Then
            Dim relay As Relays = RelayCode
            Return m_objRelaysLanguage("RelayCode_" & relay.ToString)
        ElseIf RelayCode <= Relays.AS_RELAY_80 Then
            Return m_objRelaysLanguage("RelayCode_AS_RELAY_" & (RelayCode - Relays.AS_RELAY_1 + 1))
        ElseIf RelayCode > Relays.AS_RELAY_80 Then
            Dim relay As Relays = RelayCode
            Return m_objRelaysLanguage("RelayCode_" & relay.ToString)
        End If


    End Function
    ''' <summary>
    ''' Only "System Parameters" is handled here. TableObj becomes the 406 system table, and the
    ''' related list gains sub-tables drawn from several controller table sets.
    ''' </summary>
    Protected Overrides Sub ControlMenuTables(ByRef RequestedTableKey As String)

        Select Case RequestedTableKey


            Case "System Parameters"
                TableObj = New Controller_406_Tables.SystemParameters
                _TableRelatedObjectList.AddRange(New Object() {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, _
                                                                    New Controller_406_Tables.Sys_Temp_Curve, _
                                                                    New Controller_403_Tables.Sys_RadiantHeaters, New Controller_403_Tables.Sys_VentilationLevels, _
                                                                    New Controller_403_Tables.Sys_StirFan, New Controller_406_Tables.Sys_StaticPressure, _
                                                                    New Controller_403_Tables.Sys_CoolPad, New Controller_403_Tables.Sys_Foggers, New Controller_403_Tables.Sys_Humidity, New Controller_403_Tables.Sys_SoftMinMaxLevel, _
                                                                    New Controller_406_Tables.Sys_VentAndCurtainLevels, New Controller_406_Tables.Sys_Light, New Controller_403_Tables.Sys_EmergencySet, _
                                                                    New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer, New Controller_403_Tables.Sys_CO2,
                                                                    New Controller_403_Tables.Sys_WaterAndFeed, _
                                                                    New Controller_405_Tables.Sys_STDFoggers, _
                                                                    New Controller_405_Tables.Sys_STDVar_Speed, _
                                                                    New Controller_406_Tables.Sys_VariabletHeaters})
                ' Clearing the key means the base call at the end receives an empty key. Every
                ' other key reaches the base unchanged.
                RequestedTableKey = ""


            Case Else
        End Select

        MyBase.ControlMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        ' Each key handled below is cleared whether or not a table opens. After a refusal, the
        ' base gets an empty key and this method has not changed TableObj.
        Dim blnShowCancelMessage As Boolean = False
        Select Case RequestedTableKey

            Case "Light"
                TableObj = New Controller_406_Tables.LightForFeedDays
                ' When the feed cycle runs in cycles, the user picks the table. No swaps in the
                ' no-feed-day table, and Yes keeps the feed-day one. The default button is No.
                If m_objTablesConfigurator.FeedCycleInCycle Then    'Ask if light for feed or no feed days
                    If MessageBox.Show("Please Select Light Table For Feed / No  Feed Days" & vbCrLf & "Click YES for Feed, NO for No Feed.", My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                        TableObj = New Controller_406_Tables.LightForNoFeedDays
                    End If
                End If
                RequestedTableKey = ""
            Case "Water And Feed"
                ' Opens only when at least one water, feed or auger relay is in the layout.
                ' Otherwise the localized message is shown with "~" turned into line breaks.
                If CheckRelayGroupExisiting(DalnoMex.RelayGruop.WaterAndFeed) = DalnoMex.RelayGroupExistingStatus.Exists Then
                    TableObj = New Controller_406_Tables.WaterAndFeed
                Else
                    MessageBox.Show(m_objLanguageControl("PP_Massage_WaterAndFeed").ToString.Replace("~", vbCrLf), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                RequestedTableKey = ""
            Case "Vent And Curtain Levels"
                RequestedTableKey = ""
                ' m_boolVentAndCurtainTableCanOpen and m_strVentAndCurtainsMsg are set by
                ' VentAndCurtainsLevelBL, which UpdateVariables runs after a relay layout edit.
                If m_boolVentAndCurtainTableCanOpen Then
                    TableObj = New Controller_406_Tables.VentAndCurtainLevels
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_StaticPressure)

                Else
                    MessageBox.Show(Language(m_strVentAndCurtainsMsg), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Case "Temp And Timer Settings"
                TableObj = New Controller_406_Tables.TempTimerSettings
                _TableRelatedObjectList.Add(New Controller_405_Tables.STD)
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""
            Case "Stir Fan Levels"
                ' Opens only when CheckRelayGroupExisiting reports the Vent group. Otherwise three
                ' localized lines joined by carriage returns explain why.
                If CheckRelayGroupExisiting(DalnoMex.RelayGruop.Vent) = DalnoMex.RelayGroupExistingStatus.Exists Then
                    TableObj = New Controller_406_Tables.StirFanLevels
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
                Else
                    MessageBox.Show(m_objLanguageControl("PP_Massage_StirLevels1") & vbCr & m_objLanguageControl("PP_Massage_StirLevels2") & vbCr & m_objLanguageControl("PP_Massage_StirLevels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                RequestedTableKey = ""
            Case "Water On Demand"
                TableObj = New Controller_406_Tables.WaterOnDemand
                RequestedTableKey = ""

            Case "Emergency Setting"
                RequestedTableKey = ""
                ' The emergency table opens only when at least one emergency card slot location is
                ' recorded in the configurator.
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then
                    TableObj = New Controller_406_Tables.EmergencySetting_PCI
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_EmergencySet)
                Else
                    MessageBox.Show(m_objLanguageControl("Emergency_Card_Not_Exist"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If


        End Select
        MyBase.DeviceMenuTables(RequestedTableKey)
    End Sub
    Protected Overrides Sub ManageMenuTables(ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Feed Inventory"
                RequestedTableKey = ""
                ' Feed Inventory always opens. Its related tables include a new MainScreen
                ' instance, which is separate from m_objMainScreen.
                TableObj = New Controller_403_Tables.FeedInventory
                _TableRelatedObjectList.Add(New Ralsator.WeekOfFlock)
                _TableRelatedObjectList.Add(New Ralsator.ActiveSilo)
                _TableRelatedObjectList.Add(New Controller_406_Tables.MainScreen)

            Case "Relay Current Setting"
                ' On success the key is cleared, so the base does not replace this table with
                ' its own.
                If RelayCurrentCardExist() Then
                    TableObj = New Controller_406_Tables.RelayCurrent
                    RequestedTableKey = ""
                Else
                    MessageBox.Show(m_objLanguageControl("PP_MessageCurrentCardExist"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Exit Sub skips the base call entirely here, while the refusals in the other
                    ' menu methods still reach the base.
                    Exit Sub
                End If

        End Select
        MyBase.ManageMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ServiceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Humidity Calibration"
                ' Humidity calibration pairs the factor table with HumidityReading as a related
                ' table.
                TableObj = New Controller_406_Tables.HumidityFactor
                _TableRelatedObjectList.Add(New Controller_406_Tables.HumidityReading)
                RequestedTableKey = ""

            Case "Feeders And Drinkers"
                RequestedTableKey = ""
                ' Opens when any up/down pair of feed line, drink line or feeder window relays is
                ' fully present. The message uses "$" as its line-break marker and is trimmed.
                If CheckRelayGroupExisiting(DalnoMex.RelayGruop.FeedersAndDrinkers) = DalnoMex.RelayGroupExistingStatus.Exists Then
                    TableObj = New Controller_406_Tables.FeederAndDrinkers

                Else
                    MessageBox.Show(m_objLanguageControl("Feeder_Drinker_Relay_Define_Msg").ToString.Replace("$", vbCrLf).Trim, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Set Plug Interface"
                TableObj = New Controller_406_Tables.GoldPlug
                RequestedTableKey = ""

        End Select
        MyBase.ServiceMenuTables(RequestedTableKey)
    End Sub
    Protected Overrides Sub InstallMenuTables(ByRef RequestedTableKey As String)
        ' Each of the four install keys opens its 406 table directly and is cleared. Any other key
        ' goes to the base unchanged.
        Select Case RequestedTableKey
            Case "Relay Layout"
                TableObj = New Controller_406_Tables.RelayLayout
                RequestedTableKey = ""

            Case "Analog Sensors"

                TableObj = New Controller_406_Tables.AnalogSensors
                RequestedTableKey = ""


            Case "Analog Output"
                TableObj = New Controller_406_Tables.AnalogOutput
                RequestedTableKey = ""

            Case "Temp Definition"
                TableObj = New Controller_406_Tables.TempDefinition
                RequestedTableKey = ""

        End Select
        MyBase.InstallMenuTables(RequestedTableKey)

    End Sub
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        ' Only the first key seen is kept in m_strHistoryTableRequestedKey, and later calls do not
        ' overwrite it.
        If IsNothing(m_strHistoryTableRequestedKey) Then
            m_strHistoryTableRequestedKey = RequestedTableKey
        End If
        ' This returns early only when both the stored key and RequestedTableKey are Nothing.
        If IsNothing(m_strHistoryTableRequestedKey) Then ' in case new connection to sql server
            Exit Sub
        End If
        ' Only "Silo Events" is built here and then initialized with
        ' m_strRequestedTableMultiLanguageName. Every other key goes to the base and returns
        ' before that initialization.
        Select Case RequestedTableKey
            Case "Silo Events"
                _TableObj = New Controller_406_Tables.SiloEventsPropertyTable
            Case Else
                MyBase.SetReferenceToHistoryDBPropertyCommand(_TableObj, RequestedTableKey)
                Exit Sub
        End Select
        Me.InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)


    End Sub
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)

        ' Handled keys are cleared, yet the base is still called and receives an empty key.
        ' Unknown keys pass through unchanged. History View also puts its items-definition table
        ' into the related list.
        Select Case RequestedTableKey

            Case "History View"
                _TableObj = New Controller_406_Tables.HistoryView
                _TableRelatedObjectList.Add(New Controller_406_Tables.HistoryViewItemsDefinition)
                RequestedTableKey = ""


            Case "History Setup"
                _TableObj = New Controller_406_Tables.HistoryViewItemsDefinition
                RequestedTableKey = ""

            Case "Silo Events"
                _TableObj = New Controller_406_Tables.SiloEvents
                RequestedTableKey = ""

            Case Else
        End Select
        MyBase.SetReferenceToHistoryCommand(_TableObj, RequestedTableKey)


    End Sub
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), _
			 ByVal ClearRelayted As Boolean)
        ' Adds History View to the collect list when it is selected for collection. Each History
        ' View entry then gets HistoryViewItemsDefinition attached, after the related list is
        ' optionally cleared.
        Try
            '----------------------
            'Add History View
            '---------------------
            Dim boolIsTableSelected As Boolean = IsTableSelectForCollect("History View")
            If boolIsTableSelected Then
                AddCollectTableToCollectList(ListCollectTables, "History View", New Controller_406_Tables.HistoryView)

            End If
            For i As Integer = 0 To ListCollectTables.Count - 1
                Select Case ListCollectTables.Item(i).TableName
                    Case "History View"
                        If ClearRelayted Then
                            DisposeObject(Me._TableRelatedObjectList)
                        End If

                        ' Add HistoryViewItemsDefinition
                        m_boolRelaytedTableAdded = False
                        Select Case ListCollectTables(i).TableName

                            Case "History View"
                                m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryViewItemsDefinition", New Controller_406_Tables.HistoryViewItemsDefinition)


                        End Select

                        ' The related table is initialized only when the add reported success.
                        If m_boolRelaytedTableAdded Then
                            InitiateRelatedTableForCollect()
                        End If

                End Select

            Next
            ' The base receives False for ClearRelayted whatever the caller passed, so only this
            ' method clears the related list, on the caller's request.
            MyBase.Collect_CreateTablesObjects(ListCollectTables, False)

        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message is the full text of the
            ' original.
            Throw New Exception(ex.ToString)
        End Try
    End Sub
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)
        Try
            If hot_key <> -1 Then
                ' The related object list is cleared before a hot-key table is chosen.
                ClearTableRelatedObjectsList()
            End If

            ' Cases handled here set hot_key to &HFF before the base call, so the base receives
            ' 255 instead of the original key. Unmatched keys, such as 1 to 3, pass through
            ' unchanged.
            Select Case hot_key
                Case 0
                    HotKeyTable = New Controller_406_Tables.HK_TempAndHumidity
                    hot_key = &HFF
                Case 6
                    HotKeyTable = New Controller_406_Tables.HK_WaterAndFeed
                    hot_key = &HFF
                ' Without a Vent group the message is shown, and the method returns without
                ' calling the base.
                Case HotKeysValues.StirFans
                    If CheckRelayGroupExisiting(DalnoMex.RelayGruop.Vent) = DalnoMex.RelayGroupExistingStatus.Exists Then
                        HotKeyTable = New Controller_406_Tables.HK_StirFan
                        hot_key = &HFF
                    Else
                        MessageBox.Show(m_objLanguageControl("PP_Massage_StirLevels1") & vbCr & m_objLanguageControl("PP_Massage_StirLevels2") & vbCr & m_objLanguageControl("PP_Massage_StirLevels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                Case HotKeysValues.Light
                    ' On an ARM controller hot_key keeps the Light value, so the base is also
                    ' given that key after HK_Light is set. Otherwise HK_Light_XA is used and 255
                    ' is passed on.
                    If m_objTablesConfigurator.ArmControllerType Then
                        HotKeyTable = New Controller_406_Tables.HK_Light
                    Else
                        HotKeyTable = New Controller_406_Tables.HK_Light_XA
                        hot_key = &HFF
                    End If
                Case HotKeysValues.Analog_Output
                    HotKeyTable = New Controller_406_Tables.HK_AnalogOutoput
                    hot_key = &HFF
                Case 1
                Case 2
                Case 3
            End Select
            MyBase.CreateRequestedHotKey(hot_key, HotKeyTable)
        Catch ex As Exception

            ' Errors are logged with the controller number and not rethrown.
            WriteErrorToFile("Platinum 4.06", "CreateRequestedHotKey", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    Protected Overrides Sub ControlMenuTablesSetPointReference()
        ' The 403 timer table applies only when minimum ventilation is off and natural ventilation
        ' is on. Every other combination gets the 406 minimum-vent and ramping timer.
        If CheckTableObjName(TableObj, "MinimumVentTimer", Nothing) Then
            If m_objTablesConfigurator.MinimumVentilation = DalnoMex.YES_NO.No And m_objTablesConfigurator.NaturalVentilation = DalnoMex.YES_NO.Yes Then
                SetTableObj = New Controller_403_Tables.Sys_MinimumVentTimer()
            Else
                SetTableObj = New Controller_406_Tables.Sys_MinimumVentAndRampingTimer()
            End If
        ElseIf CheckTableObjName(TableObj, "TemperatureCurve", Nothing) Then
            ' The temperature curve adds radiant and variable heater tables as related objects.
            ' Tables not matched here go to the base.
            SetTableObj = New Controller_406_Tables.Sys_Temp_Curve()
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_RadiantHeaters)
            _TableRelatedObjectList.Add(New Controller_406_Tables.Sys_VariabletHeaters)
        Else
            MyBase.ControlMenuTablesSetPointReference()
        End If
    End Sub
    Protected Overrides Sub InstallMenuTablesSetPointReference()
        ' There is no base call here. For any table other than RelayLayout, or CurtainSetup in
        ' curtain vent mode, SetTableObj is left unchanged.
        If CheckTableObjName(TableObj, "RelayLayout", Nothing) Then
            SetTableObj = New Controller_403_Tables.Sys_RelayLayout
        ElseIf CheckTableObjName(TableObj, "CurtainSetup", Nothing) And m_enumVentMode = VentMode.Curtain Then
            SetTableObj = New Controller_406_Tables.Sys_VentAndCurtainLevels
        End If
    End Sub
    Public Overrides Sub UpdateVariables()
        If CheckTableObjName(TableObj, "RelayLayout", Nothing) Then
            ' The order matters. The edited layout is copied into _RelaysLayout and the card types
            ' are recorded before VentAndCurtainsLevelBL recomputes whether the vent and curtain
            ' table may open.
            TableObj.UpdateRelayArray(_RelaysLayout)
            m_enumListRelaySwitchCardType = CType(TableObj, Controller_406_Tables.RelayLayout).ListRelaySwitchCardType
            VentAndCurtainsLevelBL()

        End If
        If CheckTableObjName(TableObj, "AnalogOutput", Nothing) Then
            ' Analog output edits update m_arrayObjAnalogOutput and the configurator copy, then
            ' return without the base update.
            CType(TableObj, Controller_406_Tables.AnalogOutput).UpdateAnalogOutputArray(m_arrayObjAnalogOutput)
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            Exit Sub
        End If
        If Not SetTableObj Is Nothing Then
            If CheckTableObjName(SetTableObj, "Sys_FeedInventory", Nothing) Then
                ' The shared list is cleared before being refilled, and its values go into
                ' FeedInventory by position, so entry 0 lands in FeedInventory(0). The base update
                ' is skipped.
                m_objUpdateVariablesList.Clear()
                SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                For i As Integer = 0 To m_objUpdateVariablesList.Count - 1
                    m_objTablesConfigurator.FeedInventory(i) = m_objUpdateVariablesList.Item(i)
                Next
                Exit Sub
            End If
        End If
        ' Every other change, including a relay layout edit, reaches the base update.
        MyBase.UpdateVariables()
    End Sub
    Protected Overloads Overrides Function CheckRelayGroupExisiting(ByVal Relay_Group As DalnoMex.RelayGruop) As DalnoMex.RelayGroupExistingStatus
        Dim intCounter As Integer = 0
        Select Case Relay_Group
            Case DalnoMex.RelayGruop.FeedersAndDrinkers
                ' Each row is a pair. The group exists when both relays of any one pair are in the
                ' layout. With FEED_LINE_UP but no FEED_LINE_DN, plus both drink line relays, the
                ' drink pair gives Exists.
                Dim arrayRelays(,) As Relays = {{Relays.FEED_LINE_UP, Relays.FEED_LINE_DN}, _
                                                {Relays.DRINK_LINE_UP, Relays.DRINK_LINE_DN}, _
                                                {Relays.FEEDER_WIN_OP, Relays.FEEDER_WIN_CL}}
                For i As Integer = 0 To 2
                    ' The counter restarts for each pair, so one relay from each of two different
                    ' pairs does not count as a pair.
                    intCounter = 0
                    For j As Integer = 0 To 1
                        If RelayExist(_RelaysLayout, arrayRelays(i, j)) Then
                            intCounter += 1
                        End If
                    Next j
                    If intCounter = 2 Then
                        Return DalnoMex.RelayGroupExistingStatus.Exists
                    End If
                Next
                Return DalnoMex.RelayGroupExistingStatus.NotExists
            Case DalnoMex.RelayGruop.Fans
                ' Fans counts relays from TUN_FAN1 to Watering_Fan and then falls through to the
                ' analog check below. Vent does the same when no stir fan relay is found, and so
                ' does any group not listed.
                For i As Relays = Relays.TUN_FAN1 To Relays.Watering_Fan
                    If RelayExist(_RelaysLayout, i) Then
                        intCounter += 1
                    End If
                Next
            Case DalnoMex.RelayGruop.Vent
                For i As Relays = Relays.STIRFAN1 To Relays.VARIABLE_STIR_FAN_4
                    If RelayExist(_RelaysLayout, i) Then
                        Return DalnoMex.RelayGroupExistingStatus.Exists
                    End If
                Next
            Case DalnoMex.RelayGruop.WaterAndFeed
                ' Any single water, feed or auger relay is enough for this group.
                Dim arrayRelays(,) As Relays = {{Relays.WATER1, Relays.WATER2, Relays.WATER3, Relays.WATER4}, _
                                                {Relays.FEED1, Relays.FEED2, Relays.FEED3, Relays.FEED4}, _
                                                {Relays.AUGER1, Relays.AUGER2, Relays.AUGER4, Relays.AUGER3}}

                For index1 As Integer = 0 To 2
                    For index2 As Integer = 0 To 3
                        If RelayExist(_RelaysLayout, arrayRelays(index1, index2)) Then
                            Return DalnoMex.RelayGroupExistingStatus.Exists
                        End If
                    Next
                Next
                Return DalnoMex.RelayGroupExistingStatus.NotExists
        End Select
        ' A feed belt or drinkers sump motor analog output adds one, so the falling-through groups
        ' report Exists when either output is present, even with no matching relay.
        If AnalogOutputExist(Ralsator.modConsts.Analog_Outputs.FEED_MOTOR_BELT) Or AnalogOutputExist(Ralsator.modConsts.Analog_Outputs.DRINKERS_SUMP_MOTOR) Then
            intCounter += 1
        End If
        If intCounter > 0 Then
            Return DalnoMex.RelayGroupExistingStatus.Exists
        Else
            Return DalnoMex.RelayGroupExistingStatus.NotExists
        End If
    End Function
    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
        ' read_relay_extension is set before the extension check, so it keeps the requested value
        ' even when the method stops at the message.
        read_relay_extension = show_relay_extension
        If show_relay_extension Then
            If Not _RelayExtensionExist Then
                MessageBox.Show(m_objLanguageControl("PP_Extension_Msg0") & vbCrLf & m_objLanguageControl("PP_Extension_Msg1"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If
        ' The related list is cleared and then refilled by InitiateRelatedTable before the test
        ' object is initialized with it.
        ClearTableRelatedObjectsList()
        ' The test object is made for this house on every load, as the 4.05 does.
        g_objRelaysTest = New Controller_405_Tables.RelaysTest
        InitiateRelatedTable()
        g_objRelaysTest.InitializeTable(m_objTablesConfigurator, Me._TableRelatedObjectList)
        ' Any earlier relay test form is closed before a new one is made and titled for the normal
        ' or the extension view.
        CloseRelayTestForm()
        m_frmRelaysTestLayout = New frmRelays
        If show_relay_extension Then
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form1")
        Else
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form0")
        End If

        m_frmRelaysTestLayout.load_tabs = load_tab
        g_frmMainForm.ShowCommunicationInfoForm(DalnoMex.DataDirection.Read)

        ' The status is set to Read before relaysTableTimer starts.
        _RelayTestStatus = DalnoMex.RelayTestStaus.Read
        ApplicationTimersClassObj.relaysTableTimer.Start()
    End Sub

    Protected Overrides Sub UpdateVisionRelaysParameters()
        ' The three status items are zeroed first. Relay ranges are then posted with
        ' UpdateVisionRelaysStatus, and the light items are posted last.
        g_objVision(DalnoMex.VISION_ITEMS.DEFROST_STATUS_1_2) = 0
        g_objVision(DalnoMex.VISION_ITEMS.DEFROST_STATUS_3_4) = 0
        g_objVision(DalnoMex.VISION_ITEMS.HUMIDITY_STATUS_5_6) = 0
        Dim last_relay As Relays = Relays.HEAT16
        ' With two analog input cards the first range extends up to RADIANT2LOW (code 20).
        If m_objTablesConfigurator.NofAnalogInputCards = 2 Then
            last_relay = Relays.RADIANT2LOW
        End If
        UpdateVisionRelaysStatus(41, 1, last_relay, True)
        UpdateVisionRelaysStatus(61, 17, 62, True)
        UpdateVisionRelaysStatus(0, 65, 84, True) 'fan story
        UpdateVisionRelaysStatus(20, 85, 94, True) 'fan side
        UpdateVisionRelaysStatus(40, 95, 109, True) 'fan tunnel
        'opener 
        UpdateVisionRelaysStatus(57, 110, 113, True) 'opener inlet
        UpdateVisionRelaysStatus(57, 118, 121, True) 'opener inlet
        UpdateVisionRelaysStatus(63, 114, 115, True) 'opener inlet
        UpdateVisionRelaysStatus(63, 116, 117, True) 'opener inlet
        update_vision_lights()


    End Sub
    Protected Overrides Sub update_vision_lights()
        Try
            Dim j As Integer
            ' Only three relay codes are read: LIGHT1, LIGHT2 and LIGHT4, written to vision items
            ' 99, 100 and 101. The arrays are matched by position, so LIGHT4 uses LightStatus(2)
            ' and LIGHT_BREEDING.
            Dim lightRelayCodes() As Relays = {Relays.LIGHT1, Relays.LIGHT2, Relays.LIGHT4}
            Dim lightAnalogOutputs() As Analog_Outputs = {Analog_Outputs.LIGHT_UP, Analog_Outputs.LIGHT_DOWN, Analog_Outputs.LIGHT_BREEDING, Analog_Outputs.Lignt5}

            Dim current_vision_item As DalnoMex.VISION_ITEMS = 99
            For lightObjectCounter As Integer = 0 To lightRelayCodes.Length - 1
                ' Each item is reset to "off" first, so a light that is off or not in the layout
                ' shows "off".
                g_objVision(current_vision_item + lightObjectCounter) = "off"
                j = Utilities.RelayIndex(_RelaysLayout, lightRelayCodes(lightObjectCounter))  'get valid relay index
                If j > -1 Then

                    If m_objMainScreen.is_relay_status_on(j) Then
                        ' An on light shows its percentage. It is then replaced by 1 when that
                        ' light has no analog output. For example, LIGHT2 on without
                        ' LIGHT_DOWN gives item 100 = 1.
                        g_objVision(current_vision_item + lightObjectCounter) = m_objMainScreen.LightStatus(lightObjectCounter)
                        If Not m_arrayObjAnalogOutput.Contains(lightAnalogOutputs(lightObjectCounter)) Then
                            g_objVision(current_vision_item + lightObjectCounter) = 1
                        End If

                    End If


                End If
            Next lightObjectCounter
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Collects the relays that could drive the vent and curtain table from the enabled vent modes.
    ''' The table may open if any one of them is in _RelaysLayout.
    ''' </summary>
    Protected Overrides Sub VentAndCurtainsLevelBL()
        m_boolVentAndCurtainTableCanOpen = False
        Dim list_of_relays As New List(Of Relays)
        If m_objTablesConfigurator.MinimumVentilation = DalnoMex.YES_NO.Yes Then
            list_of_relays.AddRange(New Relays() {Relays.INLET_OP, Relays.INLET_OP_2, Relays.ATTIC_OP})
        End If
        If m_objTablesConfigurator.NaturalVentilation = DalnoMex.YES_NO.Yes Then
            list_of_relays.AddRange(New Relays() {Relays.CURT4_OP, Relays.CURT3_Op, Relays.CURT2_Op, Relays.CURT1_Op})
        End If
        ' added 05/01/2025 for loading  ( Tunnel Fans 1&2 , Tunnel Curtain 1&2 )
        If m_objTablesConfigurator.TunnelVentilation = DalnoMex.YES_NO.Yes Then
            list_of_relays.AddRange(New Relays() {Relays.TUNNEL_OP})
        End If
        ' TUNNEL_OP is added only once, even when tunnel ventilation and side vent are both on.
        If m_enumSideVentSelection = SIDE_VENT.On And Not list_of_relays.Contains(Relays.TUNNEL_OP) Then
            list_of_relays.AddRange(New Relays() {Relays.TUNNEL_OP})
        End If

        ' With no candidates and side vent off, the message says no vent mode is defined. With
        ' side vent on, the previous message is kept.
        If list_of_relays.Count = 0 Then
            If m_enumSideVentSelection = SIDE_VENT.Off Then
                m_strVentAndCurtainsMsg = "COMMON_NoVentModeDefine"
            End If
        Else
            For Each relay As Relays In list_of_relays
                If RelayExist(_RelaysLayout, relay) Then
                    m_boolVentAndCurtainTableCanOpen = True
                    Exit For
                End If
            Next relay
            ' This default applies whenever candidates exist and may be replaced below. It is
            ' shown only when no candidate relay was found.
            m_strVentAndCurtainsMsg = "COMMON_NoCurtainDeviceDefine"
            If Not m_boolVentAndCurtainTableCanOpen Then
                ' The count tells which modes were on: 1 is TUNNEL_OP alone, 3 is minimum
                ' ventilation only, and 4 is either natural only or minimum plus tunnel. With
                ' minimum and tunnel on and none present, the count is 4 including TUNNEL_OP,
                ' which gives COMMON_NoTunnelInletDefine. Other counts keep the default.
                Select Case list_of_relays.Count
                    Case 1
                        m_strVentAndCurtainsMsg = "COMMON_NoTunnelDefine" ' no control column for setpoints
                    Case 3
                        m_strVentAndCurtainsMsg = "COMMON_NoInletDefine"
                    Case 4
                        If list_of_relays.Contains(Relays.TUNNEL_OP) Then
                            't&i
                            m_strVentAndCurtainsMsg = "COMMON_NoTunnelInletDefine"
                        Else
                            m_strVentAndCurtainsMsg = "COMMON_NoCurtainsDefine"
                        End If
                End Select
            End If
        End If
    End Sub
    Protected Overrides Function GetRelaysNames() As List(Of String)
        ' The names come from the 406 relay enum and are ordered by enum value.
        Return New List(Of String)((System.Enum.GetNames(GetType(Controller_406_Tables.modConsts.Relays))))
    End Function
    Protected Overrides Function GetAnalogSensorsCodes() As List(Of String)
        ' The names come from the 406 analog sensor code enum and are ordered by enum value.
        Return New List(Of String)(System.Enum.GetNames(GetType(Controller_406_Tables.modConsts.AnalogSensorsCodes)))
    End Function

End Class
