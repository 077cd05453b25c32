' Refreshes one controller's main-screen values and reads its configuration once. The sensor and
' relay methods copy readings from m_objMainScreen into m_objMainScreenParametersManager, each
' tagged with m_intControllerNumber, and mirror some of them into m_objTablesConfigurator. Relay
' values come from count_active_relays, and the lights are handled in their own method.
' ReceiveOnce picks a configuration-read path by controller revision and then runs vent follow-up
' steps. Each table read follows the same pattern: InitializeTable against the configurator,
' ReadData, CopyData FromDevice, then copy one field into shared state.
Imports Ralsator
Imports DalnoMex

Partial Public Class cControl2_23
    Inherits BasePlatinumController

    ''' <summary>
    ''' Pushes sensor readings to the main-screen keys in a fixed order. An exception at any step is
    ''' logged, and the keys after it are left at their previous values.
    ''' </summary>
    Protected Overridable Sub ShowSensorsParametersValuesInMainScreen()
        Try

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Temperature, Me.m_objMainScreen.AvrageTemperature, m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OutTemperature, Me.m_objMainScreen.OutsideTemperature, m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Chill, Me.m_objMainScreen.WindChildTemperature, m_intControllerNumber)

            m_objTablesConfigurator.HumiditySensorsStatus = Me.m_objMainScreen.HumiditySensorStatus

            ' The loop increments the key, so HumiditySensor1Value and the key right after it must
            ' be consecutive enum members; index 0 goes to the first key and index 1 to the
            ' second.
            Dim NextParamKey As MainScreenParametersKeys = MainScreenParametersKeys.HumiditySensor1Value

            For intCounter As Integer = 0 To 1 Step 1

                Me.m_objMainScreenParametersManager.UpdateItemValueByKey(NextParamKey, Me.m_objMainScreen.HumiditySensorsValue(intCounter), m_intControllerNumber)

                NextParamKey += 1

            Next

            ' The failure flag, the zero-pressure value and the localized fail text all come from
            ' the configurator, so the value shown here depends on configurator state set before
            ' this call.
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Pressure, Me.m_objMainScreen.StaticPressure(Me.m_objTablesConfigurator.PressureCardFailed = YES_NO.Yes, Me.m_objTablesConfigurator.ZeroPressure, Language("COMMON_Fail")), m_intControllerNumber)

            ' The list is created on first use so that Clear and AddRange below never run against
            ' Nothing.
            If Me.m_objTablesConfigurator.TemperatureSensors Is Nothing Then Me.m_objTablesConfigurator.TemperatureSensors = New List(Of Short)

            ' Clearing before AddRange makes the list mirror the current TempSensors instead of
            ' growing on every refresh.
            Me.m_objTablesConfigurator.TemperatureSensors.Clear()
            Me.m_objTablesConfigurator.TemperatureSensors.AddRange(Me.m_objMainScreen.TempSensors)

            NextParamKey = MainScreenParametersKeys.Temp1Status

            ' One status key is written per configured sensor; with 3 sensors, Temp1Status and the
            ' next two keys receive statuses 0 to 2, so these keys must also be consecutive.
            For intCounter As Integer = 1 To m_objTablesConfigurator.TemperatureSensors.Count

                Me.m_objMainScreenParametersManager.UpdateItemValueByKey(NextParamKey, Me.m_objMainScreen.TemperatureSensorStatus(intCounter - 1), m_intControllerNumber)

                NextParamKey += 1

            Next

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmergencyTemp1, Me.m_objMainScreen.EmergincyTemperature(0), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmergencyTemp2, Me.m_objMainScreen.EmergincyTemperature(1), m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DaliyWaterAverage, Me.m_objMainScreen.DailyWater, m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DaliyFeedAverage, Me.m_objMainScreen.DailyFeed, m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.AverageWeight, Me.m_objMainScreen.AvrageWeight, m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Age, Me.m_objMainScreen.NumberOfWeights, m_intControllerNumber)

            ' Each feeder value is stored in the configurator's feed inventory and also shown on
            ' screen.
            Me.m_objTablesConfigurator.FeedInventory(0) = Me.m_objMainScreen.Feeder(0)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FeedTank1, Me.m_objMainScreen.Feeder(0), m_intControllerNumber)
            Me.m_objTablesConfigurator.FeedInventory(1) = Me.m_objMainScreen.Feeder(1)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FeedTank2, Me.m_objMainScreen.Feeder(1), m_intControllerNumber)

        Catch ex As Exception

            Utilities.WriteErrorToFile("2.23 Controller", "ShowSensorsParametersValuesInMainScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Fills relay-driven keys with counts from count_active_relays over Relays ranges, plus
    ''' curtain positions. It has its own Try, so a failure logs and skips the remaining keys.
    ''' </summary>
    Protected Overridable Sub ShowRelaysParametersValuesInMainScreen()
        Try

            ' Controllers at version 3.01 and up have wider relay ranges, so every range end is
            ' raised when the flag is set, for example HEAT8 to HEAT16 and RADIANT8LOW to RADIANT16LOW.
            Dim sngRelaysNumber As Relays = Relays.HEAT8

            If Me.m_boolControllerVersion301AndUp Then sngRelaysNumber = Relays.HEAT16

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Alarms, Me.count_active_relays(Relays.HEAT1, sngRelaysNumber, 1, False), m_intControllerNumber)

            sngRelaysNumber = Relays.RADIANT8LOW

            If Me.m_boolControllerVersion301AndUp Then sngRelaysNumber = Relays.RADIANT16LOW

            ' These counts use 3 as the third argument where the other ranges use 1, and the two
            ' ranges start one relay apart, at RADIANT1LOW and RADIANT1HIGH.
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ActiveAlarms, Me.count_active_relays(Relays.RADIANT1LOW, sngRelaysNumber, 3, False), m_intControllerNumber)

            sngRelaysNumber = Relays.RADIANT8HIGH

            If Me.m_boolControllerVersion301AndUp Then sngRelaysNumber = Relays.RADIANT16HIGH

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ActiveAverageAlarms, Me.count_active_relays(Relays.RADIANT1HIGH, sngRelaysNumber, 3, False), m_intControllerNumber)

            ' These ranges are fixed and do not depend on the 3.01 flag.
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.StatusH, Me.count_active_relays(Relays.TUN_FAN1, Relays.TUN_FAN20, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.StatusL, Me.count_active_relays(Relays.EXH_FAN1, Relays.EXH_FAN10, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.StatusD, Me.count_active_relays(Relays.STIRFAN1, Relays.STIRFAN15, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Status340, Me.count_active_relays(Relays.COOL1, Relays.COOL4, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Status310, Me.count_active_relays(Relays.COOL_PAD1, Relays.COOL_PAD4, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Status350, Me.count_active_relays(Relays.FOGGER1, Relays.FOGGER4, 1, False), m_intControllerNumber)

            ' Curtain position indices 0 to 7 map one-to-one onto these eight keys in this order.
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CurtainInside, Me.m_objMainScreen.CurtainPosition(0), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CurtainOutside, Me.m_objMainScreen.CurtainPosition(1), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NorthCurtain, Me.m_objMainScreen.CurtainPosition(2), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.SouthCurtain, Me.m_objMainScreen.CurtainPosition(3), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.SouthCurtainPos, Me.m_objMainScreen.CurtainPosition(4), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.SouthCurtainNeg, Me.m_objMainScreen.CurtainPosition(5), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NorthCurtainPos, Me.m_objMainScreen.CurtainPosition(6), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NorthCurtainNeg, Me.m_objMainScreen.CurtainPosition(7), m_intControllerNumber)

            ' Single-relay ranges pass True as the last argument, as do each light and the water
            ' main and bypass relays, while multi-relay ranges pass False.
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ALARM_FILTER, Me.count_active_relays(Relays.EXT_SYS1, Relays.EXT_SYS1, 1, True), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ALARM_CO2, Me.count_active_relays(Relays.EXT_SYS2, Relays.EXT_SYS2, 1, True), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MAX_TEMP_ALARM, Me.count_active_relays(Relays.EXT_SYS3, Relays.EXT_SYS3, 1, True), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NOT_ENOUGH_FOOD_ALARM, Me.count_active_relays(Relays.EXT_SYS4, Relays.EXT_SYS4, 1, True), m_intControllerNumber)

            ' The lights method catches and logs its own errors, so a failure there does not stop
            ' the updates that follow.
            Me.SetLightsDisplayStatusesOnMainScreen()

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HeatingStatus1, Me.count_active_relays(Relays.WATER1, Relays.WATER2, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HeatingStatus2, Me.count_active_relays(Relays.FEED1, Relays.FEED2, 1, False), m_intControllerNumber)
            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HeatingPumpStatus, Me.count_active_relays(Relays.AUGER1, Relays.AUGER2, 1, False), m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NOT_ENOUGH_DRINK_ALARM, Me.count_active_relays(Relays.WATER_MAIN, Relays.WATER_MAIN, 1, True), m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FeederStatus, Me.count_active_relays(Relays.WATER_BYPASS, Relays.WATER_BYPASS, 1, True), m_intControllerNumber)

            Me.m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmergencyStatus, Me.count_active_relays(Relays.WATER_LINE1, Relays.WATER_LINE10, 1, False), m_intControllerNumber)

        Catch ex As Exception

            Utilities.WriteErrorToFile("2.23 Controller", "ShowRelaysParametersValuesInMainScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Builds one text per light from its relay count and, when a matching analog output is
    ''' configured and its status is positive, a percentage suffix.
    ''' </summary>
    Protected Overridable Sub SetLightsDisplayStatusesOnMainScreen()
        ' Declared before the Try and starting at 0, it advances once per light, so LIGHT1 reads
        ' LightStatus(0) and LIGHT4 reads LightStatus(3).
        Dim intNextValueInScreen As Short
        Try
            Dim sLightValue As String

            Dim NextParamKey As MainScreenParametersKeys = MainScreenParametersKeys.LightA1

            Dim AnalogOutput As Analog_Outputs
            Dim sngLightString As String

            ' Each light relay is paired with an analog output by offset, so LIGHT1 to LIGHT4 map to
            ' analog outputs 5 to 8; this relies on both enums being numbered consecutively.
            For _sngLightRelayNumber As Relays = Relays.LIGHT1 To Relays.LIGHT4

                ' Reset on each pass so the percentage from the previous light does not carry
                ' over.
                sLightValue = ""
                AnalogOutput = CType(_sngLightRelayNumber - Relays.LIGHT1 + 5, Analog_Outputs)

                ' Val gives 0 for empty or non-numeric text, so no suffix is added then; for
                ' example LIGHT3 maps to output 7, and a status of "40" yields "  40%".
                If Me.m_arrayObjAnalogOutput.Contains(AnalogOutput) And Val(Me.m_objMainScreen.LightStatus(intNextValueInScreen)) > 0 Then

                    sLightValue = "  " & Me.m_objMainScreen.LightStatus(intNextValueInScreen) & "%"

                End If

                If Me.m_arrayObjAnalogOutput.FirstOrDefault(Function(o) CBool(o = AnalogOutput)) And Val(Me.m_objMainScreen.LightStatus(intNextValueInScreen)) > 0 Then

                    sLightValue = "  " & Me.m_objMainScreen.LightStatus(intNextValueInScreen) & "%"

                End If

                ' The relay count text comes first, followed by the percentage suffix when there
                ' is one.
                sngLightString = Me.count_active_relays(_sngLightRelayNumber, _sngLightRelayNumber, 1, True) + sLightValue

                Me.m_objMainScreenParametersManager.UpdateItemValueByKey(NextParamKey, "", m_intControllerNumber)

                If sLightValue <> "" Then

                    Me.m_objMainScreenParametersManager.UpdateItemValueByKey(NextParamKey, sngLightString, m_intControllerNumber)

                Else

                    Me.m_objMainScreenParametersManager.UpdateItemValueByKey(NextParamKey, sngLightString, m_intControllerNumber)

                End If

                NextParamKey += 1

                intNextValueInScreen += 1

            Next

        Catch ex As Exception

            Utilities.WriteErrorToFile("2.23 Controller", "set_main_screen_lights_display", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True as soon as any listed output is among the configured analog outputs; with no
    ''' arguments the loop does not run and the result is False.
    ''' </summary>
    Protected Function AnalogOutputExist(ParamArray AnalogOutputList() As Analog_Outputs) As Boolean

        Dim exist As Boolean = False

        For i As Integer = 0 To AnalogOutputList.Length - 1

            exist = m_arrayObjAnalogOutput.Contains(AnalogOutputList(i))

            If exist Then Return True

        Next

        Return False

    End Function

    ''' <summary>
    ''' Remaps relay numbers in three bands: 1 to 8 stay the same, 9 to 32 shift by 8 (9 becomes 17,
    ''' 32 becomes 40), and 33 and above shift by 32 (33 becomes 65). Values of 0 or below are
    ''' returned unchanged.
    ''' </summary>
    Protected Function convert_relays_number(ByVal relay As Relays) As Relays

        Dim _relay As Relays

        If relay >= 9 And relay <= 32 Then
            _relay = relay + 8
        ElseIf relay >= 33 Then
            _relay = relay + 32
        Else
            _relay = relay
        End If

        Return _relay

    End Function

    ''' <summary>
    ''' Reads the level-control table from the controller and stores its MinMaxLevel in the
    ''' configurator; if the read fails, the configurator keeps its previous value.
    ''' </summary>
    Public Overrides Sub ReadLevelControl()

        Dim objLevelControl As New ControlMode
        objLevelControl.InitializeTable(m_objTablesConfigurator, Nothing)

        Dim ReadDataSucceeded As Boolean = True
        ' The initial True is always overwritten by the result of the read.
        ReadDataSucceeded = objLevelControl.ReadData(m_intControllerNumber, 0)

        If ReadDataSucceeded = True Then

            objLevelControl.CopyData(DataDirection.FromDevice)

            ' Assign the data to the configurator
            m_objTablesConfigurator.LevelControl = objLevelControl.MinMaxLevel

        Else
            ' error Reading data from controller

        End If

    End Sub

    ''' <summary>
    ''' Same read pattern as the level control, but for the scale layout's SiloSelected.
    ''' </summary>
    Public Overrides Sub ReadScaleLayout()

        Dim objScale As New ScaleLayout
        objScale.InitializeTable(m_objTablesConfigurator, Nothing)

        Dim ReadDataSucceeded As Boolean = True
        ReadDataSucceeded = objScale.ReadData(m_intControllerNumber, 0)

        If ReadDataSucceeded = True Then

            objScale.CopyData(DataDirection.FromDevice)

            ' Assign the data to the configurator
            m_objTablesConfigurator.SiloSelected = objScale.SiloSelected

        Else
            ' error Reading data from controller

        End If

    End Sub

    ''' <summary>
    ''' Returns FlockNumber after trying to refresh it from the controller; if the read fails, the
    ''' value already held is returned unchanged.
    ''' </summary>
    Public Overrides Function ReadFlocknumberFromController() As Integer

        Dim objFlockNum As New FlockNum

        objFlockNum.InitializeTable(m_objTablesConfigurator, Nothing)

        Dim ReadDataSucceeded As Boolean = True
        ReadDataSucceeded = objFlockNum.ReadData(m_intControllerNumber, 0)

        If ReadDataSucceeded = True Then

            objFlockNum.CopyData(DataDirection.FromDevice)

            ' Assign the data to the configurator
            Me.FlockNumber = objFlockNum.FlockNumber

        Else
            ' error Reading data from controller
        End If

        Return FlockNumber

    End Function

    ''' <summary>
    ''' Revision 17 or higher, or major version 3 or higher, selects the lite reader; for example
    ''' 2.17 and 3.00 both take the lite path, while 2.16 takes the old path.
    ''' </summary>
    Public Overrides Sub ReceiveOnce()

        ' Logs the protocol version before either path runs.
        Utilities.WriteLoggerFile("2.23 Controller", "receive_Once", LoggerSeverity.Info, 0, "Protocol Version: " & Me._ProtocolVersion.ToString, 0, False, True, "", False, False)

        ' Check if we use the new method of reading configuration or the old
        If Me.CtrlVerRevision >= 17 Or Me.CtrlVerMajor >= 3 Then

            ' Using the new method
            ' Read once configuration at the beggining
            Me.ReceiveOnce_Lite()

        Else
            ' Read using the old method
            Me.OldReceiveOnce()

        End If

        ' The follow-up steps run only when the configuration load left the success flag set. On
        ' the old path GetSideVentSelection has already run once inside OldReceiveOnce, so it runs
        ' a second time here.
        If Me.m_boolLoadConfigProcessSucceded Then

            Me.GetSideVentSelection()

            Me.VentAndCurtainsLevelBL()

            ' Only controllers below 3.01 get their flock number read here.
            If Me.m_boolControllerVersion301AndUp = False Then
                Me.m_intFlockNumber = Me.ReadFlocknumberFromController()
            End If


        End If

    End Sub
    '
    ' Old method of reading the configuration
    '
    Protected Sub OldReceiveOnce()

        ' Runs the loaders in a fixed sequence and reads m_boolLoadConfigProcessSucceded after
        ' most of them, exiting at the first False. No such check follows LoadControllerAnalogout,
        ' CheckFlockNumber or CheckScaleMode.
        InitMainScreenTableData()

        LoadControllerSetupTable()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        ' The relay layout loads only after the setup table has succeeded.
        LoadControllerRelaysLayout()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        LoadControllerAnalogout()

        ' This flag check also covers LoadControllerAnalogout, which has no check of its own.
        GetControllerControlMode()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        GetControllerZeroPressure()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        LoadControllerRelayExtention()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        GetControllerPressureCardData()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        GetControllerPressureCardData()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        GetControllerPressureCardData()

        If Not Me.m_boolLoadConfigProcessSucceded Then Exit Sub

        ' From this step to the end no further flag checks are made, so CheckScaleMode and
        ' GetSideVentSelection run regardless of how these steps turn out.
        CheckFlockNumber()

        CheckScaleMode()

        GetSideVentSelection() ' Vent & Curtain - do not move this command

    End Sub

End Class
