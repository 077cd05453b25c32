' Adapts the shared 4.03 controller logic to one controller model. The constructor copies identity
' and version data from an existing controller object, sizes the relay layout and status arrays,
' and fills the hot-key captions, the set-point table names and the light key map. RelaysTable and
' count_active_relays read those arrays, and the main-screen methods push their strings into
' m_objMainScreenParametersManager under MainScreenParametersKeys. Most menu, hot-key and history
' overrides pick a table for the keys they know, clear or replace the request, and then call the
' base method so unhandled keys fall through. The set-point overrides pair the open table with its
' Sys_ table, and UpdateVariables copies values from that table back into shared configurator
' state.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Overrides only where this model differs. Any member not overridden here comes from cControl_403
''' or its ancestors.
''' </summary>
Public Class cControl_405
    Inherits cControl_403

#Region " constructor "
    ''' <summary>
    ''' The base constructor runs first. The fields below are then overwritten from the same
    ''' controller object, so this instance carries its type, number, versions, protocol and byte
    ''' order.
    ''' </summary>
    Public Sub New(ByVal control As cController)
        MyBase.New(control)
        ControlType = control.ControlType
        ControlNumber = control.ControlNumber
        CtrlVerMajor = control.CtrlVerMajor
        ' CType throws InvalidCastException unless the passed controller is a cControl2_23.
        ' ArmControllerType is read later by the HK_Light hot key to choose between the two light
        ' tables.
        m_objTablesConfigurator.ArmControllerType = CType(control, cControl2_23).IsArmType
        CtrlVerMinor = control.CtrlVerMinor
        CtrlVerRevision = control.CtrlVerRevision
        _ProtocolVersion = control.ProtocolVersion
        _IsBigEndian = control.IsBigEndian
        ' Both arrays have upper bound 80, giving 81 slots. RelaysTable and the temperature filter
        ' start at index 1, so slot 0 is never returned by them.
        _RelaysLayout = New Object(80) {}
        _RelaysStatus = New RelayStatus(80) {}
        m_boolControllerVersion301AndUp = True

        ' Removing HK_Scales first lets the following Add store the new caption key in its place,
        ' instead of colliding with an entry already under that key.
        m_listStrHotHeysCaptionKeys.Remove(CInt(Ralsator.modConsts.HotKeys.HK_Scales))
        m_listStrHotHeysCaptionKeys.Add(CInt(Ralsator.modConsts.HotKeys.HK_Scales), "HK_ScalesTitle")
        ' HK_FeedBin gets a caption here, which matches the HK_FeedBin case handled in
        ' CreateRequestedHotKey.
        m_listStrHotHeysCaptionKeys.Add(CInt(Ralsator.modConsts.HotKeys.HK_FeedBin), "PP_FeedBin")

        ' Table type names listed here are the only names for which EnableDisableTablesSetpointBtn
        ' can return True. NameOf keeps the strings in step with the class names.
        m_listStrTablesWithSetPoint.AddRange(New String() {NameOf(Controller_405_Tables.VariableSpeedFansSetting)})
        m_listStrTablesWithSetPoint.AddRange(New String() {NameOf(Controller_405_Tables.STDFoggers)})

        ' Maps each of the four light program keys on the main screen to its relay code.
        ' Light_Program_1 to 4 pair with LIGHT1 to LIGHT4 in order.
        m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of MainScreenParametersKeys, Short)()
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_Program_1, Controller_405_Tables.modConsts.Relays.LIGHT1)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_Program_2, Controller_405_Tables.modConsts.Relays.LIGHT2)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_Program_3, Controller_405_Tables.modConsts.Relays.LIGHT3)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.Light_Program_4, Controller_405_Tables.modConsts.Relays.LIGHT4)

        ' Clears only the local ByVal parameter. The caller's reference and the fields already
        ' copied are unaffected.
        control = Nothing
    End Sub

    ''' <summary>
    '''Initialize Preferences for all tables in the controller by Controller Type And Version
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub InitiateTablePreferences()
        ' Any exception, from the base call included, is logged through WriteErrorToFile and not
        ' rethrown, so construction of preferences ends silently on failure.
        Try
            ' The base preferences are set up before this model's values, so the assignments below
            ' override anything the base put in the same properties.
            MyBase.InitiateTablePreferences()

            'Temp Definition table 
            m_objTablesConfigurator.NumberOfSilos = Controller_405_Tables.modConsts.Max_Number_of_Silo
            ' Two zero entries are appended to the feed inventory list.
            ' ShowSensorsParametersValuesInMainScreen later writes indices 2 and 3, so the list
            ' must hold at least four entries by then.
            m_objTablesConfigurator.FeedInventory.Add(0)
            m_objTablesConfigurator.FeedInventory.Add(0)

            ' Hands the configurator a delegate to GetRelayLanguageString, so relay names it needs
            ' are resolved with this model's code ranges.
            CType(m_objTablesConfigurator, TablesPreferencesInitiator).SetRelayLanguageGetStringFunction = AddressOf GetRelayLanguageString

            ' Relay card information is only loaded when a card interface object exists. Otherwise
            ' RelaysCardInfo keeps whatever the base set.
            If _PCI IsNot Nothing Then
                m_objTablesConfigurator.RelaysCardInfo = _PCI.GetRelayCardsInfoList()
            End If
        Catch ex As Exception
            ' The error is logged with the method name and controller number. Execution then
            ' continues as if the method had finished.
            WriteErrorToFile("Controller", Reflection.MethodInfo.GetCurrentMethod.Name, m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
#End Region

#Region " Property "

    ''' <summary>
    ''' Builds a compact array of the non-zero entries of _RelaysLayout, starting at index 1. For
    ''' example, a layout with codes 5, 0, 12 in slots 1 to 3 gives a two-element array holding 5
    ''' and 12.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable() As Object()
        Get
            Dim _NewRelayTable As Object()
            Dim j As Integer = 0
            ' Each kept entry grows the result by one slot with ReDim Preserve, keeping earlier
            ' entries in place.
            For i As Integer = 1 To _RelaysLayout.Length - 1
                If CShort(_RelaysLayout(i)) <> 0 Then
                    ReDim Preserve _NewRelayTable(j)
                    _NewRelayTable(Utilities.increase(j)) = _RelaysLayout(i)
                End If
            Next i
            ' When no slot from 1 upward holds a non-zero code, the array is never allocated and
            ' Nothing is returned, so callers must handle Nothing.
            Return _NewRelayTable
        End Get
    End Property

    ''' <summary>
    ''' With True, the result uses the same compaction as RelaysTable but also requires
    ''' IsTemperatureRelaytedRelay for each slot. With False, it returns the unfiltered RelaysTable.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable(ByVal temperature_relayted_relays_only As Boolean) As Object()
        Get
            If temperature_relayted_relays_only Then
                Dim _NewRelayTable As Object()
                Dim j As Integer = 0
                For i As Integer = 1 To _RelaysLayout.Length - 1
                    ' And here is not short-circuit, so IsTemperatureRelaytedRelay runs for every
                    ' slot, even when the layout entry is zero.
                    If CShort(_RelaysLayout(i)) <> 0 And (IsTemperatureRelaytedRelay(i)) Then
                        ReDim Preserve _NewRelayTable(j)
                        _NewRelayTable(Utilities.increase(j)) = _RelaysLayout(i)
                    End If
                Next i
                Return _NewRelayTable
            Else
                Return RelaysTable
            End If
        End Get
    End Property

    ''' <summary>
    ''' Compares the relay code stored at the given layout slot with code 136. Codes below it return
    ''' True.
    ''' </summary>
    Protected Overrides Function IsTemperatureRelaytedRelay(ByVal index As Integer) As Boolean

        Try
            If _RelaysLayout(index) < CType(136, Controller_405_Tables.modConsts.Relays) Then
                Return True
            End If
            Return False
        Catch
            Return False
        End Try
    End Function

#End Region

#Region " Main Screen "

    ''' <summary>
    '''Create Main Screen object to Read data from controller for main screen branch of tree.
    ''' </summary>
    ''' <remarks>
    ''' call to each control object to Create Main Screen object to read data from controller.
    ''' </remarks>
    Public Overrides Sub CreateMainScreenObject()
        ' Replaces the main screen object with this model's version. The sensor and relay display
        ' methods below read from it.
        m_objMainScreen = New Controller_405_Tables.MainScreen
    End Sub

    Protected Overrides Sub ShowSensorsParametersValuesInMainScreen()
        ' The base values are written first, then the attic temperature and the feeders 2 and 3
        ' are added for this model. This method has no Try, so an exception goes back to the
        ' caller.
        MyBase.ShowSensorsParametersValuesInMainScreen()
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Attic_Temperature, m_objMainScreen.AtticTemperature, m_intControllerNumber)


        ' Each feeder value is stored in the configurator's feed inventory as well as displayed,
        ' so both stay in step after every refresh.
        m_objTablesConfigurator.FeedInventory(2) = m_objMainScreen.Feeder(2)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feeder_2, m_objMainScreen.Feeder(2), m_intControllerNumber)

        m_objTablesConfigurator.FeedInventory(3) = m_objMainScreen.Feeder(3)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feeder_3, m_objMainScreen.Feeder(3), m_intControllerNumber)

    End Sub

    ''' <summary>
    ''' Display Relays Parameters Values in Main Screen
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ShowRelaysParametersValuesInMainScreen()
        ' Every relay-based key is filled by count_active_relays over a range of relay codes. Any
        ' exception stops the remaining updates and is logged.
        Try

            '### Active Vent
            Dim LastIndex As Controller_405_Tables.modConsts.Relays = Controller_405_Tables.modConsts.Relays.HEAT16
            ' Codes 1 through HEAT16 with step 1. The result is the off text, the number of relays
            ' that are on, or "- - -" when none of these codes is in the layout.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Active_Vent, _
                                                               count_active_relays(1, CShort(LastIndex), 1), m_intControllerNumber)

            '### Equipment Control
            LastIndex = Controller_405_Tables.modConsts.Relays.RADIANT16LOW
            ' Step 3 counts every third code: 17, 20, 23 ... up to RADIANT16LOW. return_on_off_string
            ' False shows the count rather than On.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Equipment_control, _
                                                               count_active_relays(17, CShort(LastIndex), index_step:=3, return_on_off_string:=False), m_intControllerNumber)

            '### Water Feed On Pig
            LastIndex = Controller_405_Tables.modConsts.Relays.RADIANT16HIGH
            ' Step 3 from 18 visits 18, 21, 24 and so on up to RADIANT16HIGH. This interleaves
            ' with the step-3 range from 17 above.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Wet_feed_on_pig, _
                                                               count_active_relays(18, CShort(LastIndex), 3), m_intControllerNumber)
            ' Named arguments are used here. With return_on_off_string False, three active relays
            ' in the range show as "3".
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Milk_replac_slop_feed, _
                                                               count_active_relays(65, CShort(Controller_405_Tables.modConsts.Relays.TUN_FAN20), index_step:=1, return_on_off_string:=False), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Medication_Mixer, _
                                                              count_active_relays(85, CShort(Controller_405_Tables.modConsts.Relays.EXH_FAN10), 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Service_Relays, _
                                                               count_active_relays(95, CShort(Controller_405_Tables.modConsts.Relays.STIRFAN15), 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feed_Status, _
                                                               count_active_relays(110, CShort(Controller_405_Tables.modConsts.Relays.COOL4), 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Water_Status, _
                                                               count_active_relays(114, CShort(Controller_405_Tables.modConsts.Relays.COOL_PAD4), 1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Special_Status, _
                                                              count_active_relays(118, CShort(Controller_405_Tables.modConsts.Relays.FOGGER4), 1), m_intControllerNumber)

            '### Curtain Position
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_Position_1, m_objMainScreen.CurtainPosition(0), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_Position_2, m_objMainScreen.CurtainPosition(1), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_Position_3, m_objMainScreen.CurtainPosition(2), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Curtain_Position_4, m_objMainScreen.CurtainPosition(3), m_intControllerNumber)

            ' Indices 4 to 7 of the same CurtainPosition array feed the four inlet keys, after
            ' indices 0 to 3 were used for the curtain positions.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet1, m_objMainScreen.CurtainPosition(4), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet2, m_objMainScreen.CurtainPosition(5), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet3, m_objMainScreen.CurtainPosition(6), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Inlet4, m_objMainScreen.CurtainPosition(7), m_intControllerNumber)

            ' The light keys are written by a separate method, which adds an analog dimming
            ' percentage to the relay state.
            SetLightsDisplayStatusesOnMainScreen()
            '### Medication Control
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Medication_Control, _
                                                               count_active_relays(140, CShort(Controller_405_Tables.modConsts.Relays.WATER4), 1), m_intControllerNumber)

            '### Fan 4
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Fan4, _
                                                               count_active_relays(144, CShort(Controller_405_Tables.modConsts.Relays.FEED4), 1), m_intControllerNumber)

            '### Cooling
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Evaporative_Process, _
                                                               count_active_relays(152, CShort(Controller_405_Tables.modConsts.Relays.AUGER4), 1), m_intControllerNumber)

            ' Passing True as the fourth argument makes any active relay in the range show the
            ' localized On text instead of a count.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Mister_Fog, _
                                                                count_active_relays(130, CShort(Controller_405_Tables.modConsts.Relays.EXT_SYS1), 1, True), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Air_Wash, _
                                                                count_active_relays(131, CShort(Controller_405_Tables.modConsts.Relays.EXT_SYS2), 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.P_C_System, _
                                                                count_active_relays(132, CShort(Controller_405_Tables.modConsts.Relays.EXT_SYS3), 1, True), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Q_Cooler, _
                                                                count_active_relays(133, CShort(Controller_405_Tables.modConsts.Relays.EXT_SYS4), 1, True), m_intControllerNumber)
            ' Here both ends of the range are relay names, so the span depends on the enum values
            ' of the two FANS_MODE codes.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Fans_Mode_Temp_sub_program, count_active_relays(CShort(Controller_405_Tables.modConsts.Relays.FANS_MODE_TEMP1_GNRL_CNL), CShort(Controller_405_Tables.modConsts.Relays.FANS_MODE_TEMP2_ALAM_CNL), 1, True), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Fans_Mode_Temp_sub_program_3, count_active_relays(CShort(Controller_405_Tables.modConsts.Relays.FANS_MODE3_GNRL_CNL), CShort(Controller_405_Tables.modConsts.Relays.FANS_MODE3_ALAM_CNL), 1, True), m_intControllerNumber)

        Catch ex As Exception
            ' Errors are logged under the model label, not under the generic "Controller" label
            ' used in InitiateTablePreferences.
            WriteErrorToFile("Platinum 4.05", Reflection.MethodInfo.GetCurrentMethod.Name, m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Set Relay label On Main Screen
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SetLightsDisplayStatusesOnMainScreen()
        ' Each light program key gets its relay state text. When the matching analog output
        ' exists, two spaces, the light level and a percent sign are appended.
        Dim _stringResult As String, _strConcat As String
        Try
            Dim _KeyList() As Ralsator.modConsts.Analog_Outputs = New Ralsator.modConsts.Analog_Outputs() {Ralsator.modConsts.Analog_Outputs.Light_A, Ralsator.modConsts.Analog_Outputs.Light_B, Ralsator.modConsts.Analog_Outputs.Light_S,
                                                                                                             Ralsator.modConsts.Analog_Outputs.Light_D}
            ' _ParameterKey starts at Light_Program_1 and is increased by one per light, so
            ' Light_Program_1 to 4 must be consecutive values.
            Dim _ParameterKey As Int32 = MainScreenParametersKeys.Light_Program_1
            ' Relies on LIGHT1 to LIGHT4 being four consecutive codes.
            ' _RelayIndex runs 0..3 into _KeyList, and a fifth code would index past it; the
            ' exception is caught below and ends the loop.
            For i As Controller_405_Tables.modConsts.Relays = Controller_405_Tables.modConsts.Relays.LIGHT1 To Controller_405_Tables.modConsts.Relays.LIGHT4
                ' Reset on every pass so a percentage from one light never carries over to the
                ' next.
                _strConcat = ""
                Dim _RelayIndex As Int16 = i - Controller_405_Tables.modConsts.Relays.LIGHT1
                If m_arrayObjAnalogOutput.Contains(_KeyList(_RelayIndex)) Then
                    _strConcat = "  " & m_objMainScreen.LightStatus(_RelayIndex) & "%"
                End If
                If m_arrayObjAnalogOutput.Where(Function(x) x = _KeyList(i - Controller_405_Tables.modConsts.Relays.LIGHT1)).FirstOrDefault Then
                    _strConcat = "  " & m_objMainScreen.LightStatus(_RelayIndex) & "%"
                End If

                ' A range from i to i checks one relay code and returns On, Off or "- - -".
                _stringResult = count_active_relays(i, i, CShort(1), True)
                ' The percentage is only added to plain On or Off text. For example, LIGHT2 on
                ' with Light_B present and level 60 shows the On text followed by "  60%", while
                ' "- - -" is shown alone.
                If (_stringResult.ToUpper = Language.Item("COMMON_off_on0").ToString.ToUpper Or _stringResult.ToUpper = Language.Item("COMMON_off_on1").ToString.ToUpper) And _strConcat <> "" Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(_ParameterKey, _stringResult & _strConcat, m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(_ParameterKey, _stringResult, m_intControllerNumber)
                End If

                ' Moves to the next light program key so that key and relay code advance together.
                _ParameterKey += 1
            Next i

        Catch ex As Exception
            WriteErrorToFile("Platinum 4.05", Reflection.MethodInfo.GetCurrentMethod.Name, m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Get screen string "ON" if one of relays between relay_form, relay_to is on.
    ''' if not get "Off" or Number of active relays
    ''' </summary>
    ''' <param name="from_relay"></param>
    ''' <param name="to_relay"></param>
    ''' <param name="index_step"></param>
    ''' <param name="return_on_off_string"></param>
    ''' <returns></returns>
    ''' <remarks>get array of active relays that send from controller and sum them</remarks>
    Protected Overrides Function count_active_relays(ByVal from_relay As Int16, _
                                                    ByVal to_relay As Int16, _
                                                    Optional ByVal index_step As Int16 = 1, _
                                                    Optional ByVal return_on_off_string As Boolean = False) As String
        ' Walks relay codes from from_relay to to_relay by index_step, finds each code's slot in
        ' _RelaysLayout, and counts the slots whose status is on. _RelayNameFound records whether
        ' any code in the range exists in the layout.
        Dim _sumActiveRelay As Int16 = 0, _relayIndex As Int32, relay As Controller_405_Tables.modConsts.Relays
        Dim _RelayNameFound As Boolean = False
        ' The loop variable is the relay enum, so index_step 3 from 17 checks 17, 20, 23 and so
        ' on. A range whose start is past its end runs no passes and returns "- - -".
        For relay = CType(from_relay, Controller_405_Tables.modConsts.Relays) To to_relay Step index_step
            ' A result of -1 means the code is not in the layout. That code is then skipped and
            ' does not count toward _RelayNameFound.
            _relayIndex = Utilities.RelayIndex(_RelaysLayout, relay)
            If _relayIndex > -1 Then
                _RelayNameFound = True
                ' The status is read by layout slot, not by relay code, so the status array must
                ' follow the same slot order as _RelaysLayout.
                If CBool(m_objMainScreen.is_relay_status_on(_relayIndex)) Then
                    _sumActiveRelay += 1
                End If
            End If

        Next relay

        ' Three outcomes: "- - -" when no code is in the layout, the localized Off text when some
        ' exist but none is on, otherwise On or the count depending on return_on_off_string.
        If _sumActiveRelay = 0 Then
            If _RelayNameFound Then
                Return Language.Item("COMMON_off_on0").ToString
            Else
                Return ("- - -")
            End If

        Else
            If return_on_off_string Then
                Return Language.Item("COMMON_off_on1").ToString
            Else
                Return _sumActiveRelay.ToString
            End If
        End If
    End Function

#End Region

#Region " Tables Menu "

    ''' <summary>
    ''' Matched keys are cleared to "" after choosing TableObj, so the base call at the end finds
    ''' nothing left to handle. Other keys pass through unchanged.
    ''' </summary>
    Protected Overrides Sub ControlMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            '---------------------------------------------------------------------------
#Region " Control "
            '---------------------------------------------------------------------------
            Case "Humidity Treatment"
                TableObj = New Controller_405_Tables.HumidityTreatment

                RequestedTableKey = ""
            Case "System Parameters"
                TableObj = New Controller_405_Tables.SystemParameters
                ' System Parameters opens with a long list of related set tables taken from the
                ' shared, 4.03 and 4.05 table sets. These objects are added to
                ' _TableRelatedObjectList for the base logic to use.
                _TableRelatedObjectList.AddRange(New Object() {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_Temp_Curve, New Controller_403_Tables.Sys_RadiantHeaters, New Controller_403_Tables.Sys_VentilationLevels _
                                                                , New Controller_403_Tables.Sys_StirFan, New Controller_403_Tables.Sys_StaticPressure, New Controller_403_Tables.Sys_CoolPad, New Controller_403_Tables.Sys_Foggers, New Controller_403_Tables.Sys_Humidity _
                                                                , New Controller_403_Tables.Sys_SoftMinMaxLevel, New Controller_403_Tables.Sys_VentAndCurtainLevels, New Controller_405_Tables.Sys_Light, New Controller_403_Tables.Sys_EmergencySet, New Ralsator.Sys_Alarm_Setting _
                                                                , New Controller_403_Tables.Sys_MinimumVentTimer, New Controller_403_Tables.Sys_CO2, New Controller_403_Tables.Sys_WaterAndFeed, New Controller_405_Tables.Sys_STDFoggers _
                                                                , New Controller_405_Tables.Sys_STDVar_Speed})
                RequestedTableKey = ""
#End Region
            Case Else
        End Select

        ' Reached for every key. A cleared key lets the base skip its own lookup.
        MyBase.ControlMenuTables(RequestedTableKey)

    End Sub

    Protected Overrides Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            '---------------------------------------------------------------------------
#Region " Devices "
            '---------------------------------------------------------------------------
            Case "Light"
                ' LightForFeedDays is the default. When feed cycles run inside the flock cycle,
                ' the user may switch to the no-feed table.
                TableObj = New Controller_405_Tables.LightForFeedDays
                If m_objTablesConfigurator.FeedCycleInCycle Then
                    ' The default button is No, so pressing Enter picks the no-feed table. Only an
                    ' explicit Yes keeps the feed table.
                    If MessageBox.Show("Please Select Light Table For Feed / No  Feed Days" & Chr(13) & Chr(10) & "Click YES for Feed, NO for No Feed.", My.Application.Info.ProductName, _
                                       MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                        TableObj = New Controller_405_Tables.LightForNoFeedDays()
                    End If
                End If
                RequestedTableKey = ""
            Case "Water And Feed"
                ' A return of 0 opens the table. Any other value shows the localized message,
                ' whose "~" marks become line breaks, and TableObj is left unchanged.
                If CheckRelayGroupExisiting(RelayGruop.WaterAndFeed) = 0 Then
                    TableObj = New Controller_405_Tables.WaterAndFeed
                Else
                    MessageBox.Show(m_objLanguageControl.Item("PP_Massage_WaterAndFeed").ToString.Replace("~", Chr(13) & Chr(10)), My.Application.Info.ProductName, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                RequestedTableKey = ""
            Case "Vent And Curtain Levels"
                ' The key is cleared before the check, so the message path also stops the base
                ' from handling this key.
                RequestedTableKey = ""
                If m_boolVentAndCurtainTableCanOpen Then
                    TableObj = New Controller_405_Tables.VentAndCurtainLevels
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_StaticPressure)
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                Else
                    MessageBox.Show(CStr(Language.Item(m_strVentAndCurtainsMsg)), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
#End Region
            Case "Stir Fan Program"
                ' Side vent mode opens the stir fan program, and any other vent mode opens the
                ' extra systems table under the same menu key.
                If m_enumVentMode = VentMode.Side_Vent Then
                    TableObj = New Controller_405_Tables.StirFanProgram
                Else
                    TableObj = New Ralsator.ExtraSystems
                End If
                RequestedTableKey = ""
            Case "Temp And Timer Settings"
                TableObj = New Controller_405_Tables.TempTimerSettings
                _TableRelatedObjectList.Add(New Controller_405_Tables.STD)
                _TableRelatedObjectList.Add(New Controller_403_Tables.Setup)
                RequestedTableKey = ""
            Case "Variable Speed Fans Setting"
                ' Outside natural vent mode the key is not cleared, so the base call below handles
                ' "Variable Speed Fans Setting". The same holds for "Foggers".
                If m_enumVentMode = VentMode.Natural_Vent Then
                    TableObj = New Controller_405_Tables.VariableSpeedFansSetting
                    RequestedTableKey = ""
                End If
            Case "Foggers"
                If m_enumVentMode = VentMode.Natural_Vent Then
                    TableObj = New Controller_405_Tables.STDFoggers
                    RequestedTableKey = ""
                End If

            Case "Stir Fan Levels"
                ' Same rule as Water And Feed: a 0 result opens the table together with the
                ' ventilation levels set table. Otherwise the three message parts are joined with
                ' carriage returns.
                If CheckRelayGroupExisiting(RelayGruop.Recirculation) = 0 Then
                    TableObj = New Controller_405_Tables.StirFanLevels()
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
                Else
                    MessageBox.Show(m_objLanguageControl.Item("PP_Massage_StirLevels1") & Chr(13) & m_objLanguageControl.Item("PP_Massage_StirLevels2") & _
                                    Chr(13) & m_objLanguageControl.Item("PP_Massage_StirLevels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                RequestedTableKey = ""
            Case "Emergency Setting"
                ' The table opens only when at least one emergency card slot is known. Otherwise a
                ' message is shown and the cleared key keeps the base from acting.
                RequestedTableKey = ""
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then
                    TableObj = New Controller_405_Tables.EmergencySetting_PCI
                    _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_EmergencySet())
                Else
                    MessageBox.Show(CStr(m_objLanguageControl.Item("Emergency_Card_Not_Exist")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

        End Select
        ' Reached for every key, whether or not a case above matched or cleared it.
        MyBase.DeviceMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ManageMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            '---------------------------------------------------------------------------
#Region " Management "
            '---------------------------------------------------------------------------
            Case "Feed Inventory"

                RequestedTableKey = ""
                ' The feed inventory table opens with the week of flock, active silo and this
                ' model's main screen as related objects.
                TableObj = New Controller_403_Tables.FeedInventory
                _TableRelatedObjectList.Add(New Ralsator.WeekOfFlock)
                _TableRelatedObjectList.Add(New Ralsator.ActiveSilo)
                _TableRelatedObjectList.Add(New Controller_405_Tables.MainScreen)
            ' With no current-sense card, Exit Sub skips the base call entirely. When the card
            ' exists the key is cleared, so the base call below ignores it.
            Case "Relay Current Setting"
                If RelayCurrentCardExist() Then
                    TableObj = New Controller_405_Tables.RelayCurrent
                    RequestedTableKey = ""
                Else
                    MessageBox.Show(CStr(m_objLanguageControl.Item("PP_MessageCurrentCardExist")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Case "Alarm Setting"
                TableObj = New Controller_405_Tables.AlarmSetting
                _TableRelatedObjectList.Add(New Ralsator.Sys_Alarm_Setting)
                RequestedTableKey = ""
#End Region

        End Select

        ' Skipped only by the Exit Sub in the relay current case, when no current-sense card
        ' exists.
        MyBase.ManageMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ScaleMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            '---------------------------------------------------------------------------
#Region " Scale "
            Case "Feed Bin Setting"
                TableObj = New Controller_405_Tables.FeedBinSetting()
                RequestedTableKey = ""
            Case "Scale Layout"
                TableObj = New Controller_405_Tables.ScaleLayout()
                RequestedTableKey = ""
#End Region
        End Select
        ' Keys handled above are cleared, so only other scale keys reach the base.
        MyBase.ScaleMenuTables(RequestedTableKey)
    End Sub

    Protected Overrides Sub ServiceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            '---------------------------------------------------------------------------
#Region " Services "
            '---------------------------------------------------------------------------
            Case "Feed Calibration"
                TableObj = New Controller_405_Tables.FeedCalibration
                RequestedTableKey = ""
            Case "Feeders And Drinkers"
                RequestedTableKey = ""
                ' The key is cleared first, so both the open path and the message path stop the
                ' base from handling this key. "$" in the message text becomes a line break.
                If CheckRelayGroupExisiting(RelayGruop.FeederAndDrinker) = 0 Then
                    TableObj = New Controller_405_Tables.FeederAndDrinkers
                Else
                    MessageBox.Show(m_objLanguageControl.Item("Feeder_Drinker_Relay_Define_Msg").ToString.Replace("$", Chr(13) & Chr(10)).Trim, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
#End Region
        End Select
        MyBase.ServiceMenuTables(RequestedTableKey)
    End Sub

    ''' <summary>
    ''' Every installation key listed here maps directly to a table with no preconditions. Any other
    ''' key goes to the base unchanged.
    ''' </summary>
    Protected Overrides Sub InstallMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            '---------------------------------------------------------------------------
#Region " Installation "
            Case "Setup"
                TableObj = New Controller_405_Tables.Setup
                RequestedTableKey = ""
            Case "Relay Layout"
                TableObj = New Controller_405_Tables.RelayLayout
                RequestedTableKey = ""
            Case "Digital Sensors"
                TableObj = New Controller_405_Tables.DigitalSensors
                RequestedTableKey = ""
            Case "Analog Output"
                TableObj = New Controller_405_Tables.AnalogOutput
                RequestedTableKey = ""
            Case "Fans Air Capacity"
                TableObj = New Ralsator.FanAirCapacity
                RequestedTableKey = ""
            Case "Temp Definition"
                TableObj = New Controller_405_Tables.TempDefinition
                RequestedTableKey = ""
            Case "House Dimensions"
                TableObj = New Ralsator.HouseDimensions
                RequestedTableKey = ""
#End Region
        End Select
        MyBase.InstallMenuTables(RequestedTableKey)
    End Sub

#End Region

    ''' <summary>
    ''' Create String in new scheme, for system relay that not in controller
    ''' </summary>
    ''' <param name="RelayCode"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' add scheme between "AS RELAY" to 
    ''' </remarks>
    Protected Overrides Function GetRelayLanguageString(ByVal RelayCode As Integer) As String
        ' Maps a relay code to the language string of its relay name. Three code bands select the
        ' language key.
        Dim _Relay As Controller_405_Tables.modConsts.Relays
        Dim _RelayLangKey As String = NULL_STRING
        ' Codes below 179 use the enum name. If the enum has no name for a code, ToString gives
        ' the number, so the key is "RelayCode_" followed by the digits.
        If RelayCode < 179 Then
            _Relay = CType(RelayCode, Controller_405_Tables.modConsts.Relays)
            _RelayLangKey = m_objRelaysLanguage("RelayCode_" & _Relay.ToString)
        ElseIf RelayCode <= 258 Then
            ' Codes 179 to 258 are numbered from 1. For example, 179 gives RelayCode_AS_RELAY_1,
            ' 200 gives AS_RELAY_22 and 258 gives AS_RELAY_80.
            _RelayLangKey = m_objRelaysLanguage("RelayCode_AS_RELAY_" & CStr(RelayCode - 179 + 1))
        ElseIf RelayCode > 258 Then
            ' Codes above 258 again use the enum name, as in the first band.
            _Relay = CType(RelayCode, Controller_405_Tables.modConsts.Relays)
            _RelayLangKey = m_objRelaysLanguage("RelayCode_" & _Relay.ToString)
        End If
        Return _RelayLangKey
    End Function

#Region "History Command"

    ''' <summary>
    ''' Feed and power consumption history use this model's tables. Other keys go to the base with
    ''' the table reference passed ByRef.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feed"
                _TableObj = New Controller_405_Tables.HistoryFeed
                RequestedTableKey = ""
            Case "Power Consumption"
                _TableObj = New Controller_405_Tables.HistoryPowerConsumption
                RequestedTableKey = ""
        End Select
        MyBase.SetReferenceToHistoryCommand(_TableObj, RequestedTableKey)
    End Sub

#End Region

    ''' <summary>
    ''' The two history tables for this model are added to the collect list, when selected, before
    ''' the base call adds its own tables.
    ''' </summary>
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal ClearRelayted As Boolean)
        If IsTableSelectForCollect("Feed") Then _
            AddCollectTableToCollectList(ListCollectTables, "Feed", New Controller_405_Tables.HistoryFeed)
        If IsTableSelectForCollect("Power Consumption") Then _
            AddCollectTableToCollectList(ListCollectTables, "Power Consumption", New Controller_405_Tables.HistoryPowerConsumption)
        MyBase.Collect_CreateTablesObjects(ListCollectTables, ClearRelayted)
    End Sub

#Region "Receive Once"

    ''' <summary>
    ''' Read Data from controller For Version Lite
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub ReceiveOnce_Lite()
        ' All reading is done by the base method.
        MyBase.ReceiveOnce_Lite()

        If (Not m_boolLoadConfigProcessSucceded) Then
        End If
    End Sub

#End Region

#Region " Hotkey"

    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As cTable)
        Try
            If hot_key > -1 Then
                ' The related-object list is cleared before any table is chosen, so objects from
                ' an earlier table do not carry over.
                ClearTableRelatedObjectsList()
            End If

            Select Case hot_key
                Case Ralsator.modConsts.HotKeys.HK_TempAndHumidity
                    HotKeyTable = New Controller_405_Tables.HK_TempAndHumidity
                    ' Setting hot_key to &HFF after a match means the base call receives &HFF
                    ' instead of the original key.
                    hot_key = &HFF
                Case Ralsator.modConsts.HotKeys.HK_WatreAndFeed
                    HotKeyTable = New Controller_405_Tables.HK_WaterAndFeed
                    hot_key = &HFF
                Case Ralsator.modConsts.HotKeys.HK_Scales
                    HotKeyTable = New Controller_405_Tables.HK_Scales
                    hot_key = &HFF
                Case Ralsator.modConsts.HotKeys.HK_FeedBin
                    HotKeyTable = New Controller_405_Tables.HK_FeedBin
                    hot_key = &HFF
                Case Ralsator.modConsts.HotKeys.HK_AnalogOutput
                    HotKeyTable = New Controller_405_Tables.HK_AnalogOutoput
                    hot_key = &HFF
                Case Ralsator.modConsts.HotKeys.HK_StirFan
                    If CheckRelayGroupExisiting(RelayGruop.Recirculation) = 0 Then
                        HotKeyTable = New Controller_405_Tables.HK_StirFan
                        hot_key = &HFF
                    Else
                        MessageBox.Show(m_objLanguageControl.Item("PP_Massage_StirLevels1") & Chr(13) & m_objLanguageControl.Item("PP_Massage_StirLevels2") & _
                                     Chr(13) & m_objLanguageControl.Item("PP_Massage_StirLevels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        ' Leaves before the base call, so nothing more is done for this key and
                        ' HotKeyTable is not replaced.
                        Exit Sub
                    End If
                Case Ralsator.modConsts.HotKeys.HK_AirStatus
                    HotKeyTable = New Controller_403_Tables.HK_AirStatus
                    hot_key = &HFF
                Case Ralsator.modConsts.HotKeys.HK_Light
                    ' On the ARM branch hot_key is left unchanged, so the base call still sees
                    ' HK_Light and gives the ARM light table its size (15).
                    If m_objTablesConfigurator.ArmControllerType Then
                        HotKeyTable = New Controller_405_Tables.HK_Light

                    Else
                        HotKeyTable = New Controller_405_Tables.HK_Light_XA
                        hot_key = &HFF
                    End If

            End Select
            MyBase.CreateRequestedHotKey(hot_key, HotKeyTable)
        Catch ex As Exception
            WriteErrorToFile("Platinum 4.05", Reflection.MethodInfo.GetCurrentMethod.Name, m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

#End Region

#Region "Table With SetPoint"

    ''' <summary>
    ''' An empty name falls back to the type name of the open TableObj. Only names in
    ''' m_listStrTablesWithSetPoint can enable the button.
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        If SetPointTableName = "" Then
            SetPointTableName = TableObj.GetType().Name
        End If

        If m_listStrTablesWithSetPoint.Contains(SetPointTableName) Then
            ' MinimumVentTimer is enabled here directly. Other listed names, such as
            ' VariableSpeedFansSetting and STDFoggers from the constructor, go to the base for a
            ' final decision.
            If SetPointTableName = "MinimumVentTimer" Then
                Return True
            Else
                Return MyBase.EnableDisableTablesSetpointBtn(SetPointTableName)
            End If
        End If
        Return False
    End Function

    Protected Overrides Sub ControlMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "MinimumVentTimer", Nothing) Then
            ' The plain minimum-vent timer set table is used only when minimum ventilation is NO
            ' and natural ventilation is YES. Every other combination gets the table with ramping
            ' timers.
            If m_objTablesConfigurator.MinimumVentilation = YES_NO.NO And _
                          m_objTablesConfigurator.NaturalVentilation = YES_NO.YES Then
                SetTableObj = New Controller_403_Tables.Sys_MinimumVentTimer
            Else
                SetTableObj = New Controller_405_Tables.Sys_MinimumVentAndRampingTimer
            End If
        ElseIf CheckTableObjName(TableObj, NameOf(Controller_403_Tables.StaticPressure_Standatd), Nothing) Then
            ' The static pressure set table also brings ventilation levels as a related object.
            SetTableObj = New Controller_405_Tables.Sys_StaticPressure
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
        Else
            MyBase.ControlMenuTablesSetPointReference()
        End If
    End Sub

    Protected Overrides Sub DeviceMenuTablesSetPointReference()
        ' The fogger set table depends on the vent mode in the same way as the Foggers menu entry:
        ' natural vent uses the STD set table.
        If CheckTableObjName(TableObj, NameOf(Controller_403_Tables.Foggers), Nothing) Then
            If m_enumVentMode = VentMode.Natural_Vent Then
                SetTableObj = New Controller_405_Tables.Sys_STDFoggers
            Else
                SetTableObj = New Controller_403_Tables.Sys_Foggers
            End If
        ElseIf CheckTableObjName(TableObj, NameOf(Controller_405_Tables.StirFanProgram), Nothing) Then
            SetTableObj = New Controller_405_Tables.Sys_StirFanProgram
        ElseIf CheckTableObjName(TableObj, NameOf(Controller_405_Tables.LightForFeedDays), Nothing) Or _
            CheckTableObjName(TableObj, NameOf(Controller_405_Tables.LightForNoFeedDays), Nothing) Then
            ' Both the feed-day and no-feed-day light tables share one light set table.
            SetTableObj = New Controller_405_Tables.Sys_Light
        ElseIf CheckTableObjName(TableObj, NameOf(Controller_405_Tables.VariableSpeedFansSetting), Nothing) Then
            SetTableObj = New Controller_405_Tables.Sys_STDVar_Speed
        ElseIf CheckTableObjName(TableObj, NameOf(Controller_405_Tables.TempTimerSettings), Nothing) Then
            ' Temp and timer settings pull in four related set tables: radiant heaters,
            ' ventilation levels, stir fan and the temperature curve.
            SetTableObj = New Controller_403_Tables.Sys_TempAndTimerSetting
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_RadiantHeaters)
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_VentilationLevels)
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_StirFan)
            _TableRelatedObjectList.Add(New Controller_403_Tables.Sys_Temp_Curve)
        Else
            MyBase.DeviceMenuTablesSetPointReference()
        End If
    End Sub

    Protected Overrides Sub ManagementMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, NameOf(Ralsator.AlarmSetting), Nothing) Then
            SetTableObj = New Ralsator.Sys_Alarm_Setting
        Else
            MyBase.ManagementMenuTablesSetPointReference()
        End If
    End Sub

    Protected Overrides Sub ServiceMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, NameOf(Controller_405_Tables.NippleFlush), Nothing) Then
            SetTableObj = New Controller_405_Tables.Sys_NippleFlushing
        Else
            MyBase.ServiceMenuTablesSetPointReference()
        End If
    End Sub

    Protected Overrides Sub InstallMenuTablesSetPointReference()
        ' And is not short-circuit, so CheckTableObjName runs even outside natural vent mode. This
        ' override has no base fallback, so when neither test holds SetTableObj keeps its previous
        ' value.
        If CheckTableObjName(TableObj, NameOf(Controller_405_Tables.CurtainSetup), Nothing) And m_enumVentMode = VentMode.Natural_Vent Then
            SetTableObj = New Controller_405_Tables.Sys_VentAndCurtainLevels
        ElseIf CheckTableObjName(TableObj, NameOf(Controller_405_Tables.RelayLayout), Nothing) Then
            SetTableObj = New Controller_403_Tables.Sys_RelayLayout
        End If
    End Sub

#End Region

#Region "Receive Once"

    Protected Overrides Sub GetSideVentSelection()
        ' Logs the step, then reads the static pressure set table from the controller to learn
        ' which side-vent mode is in use.
        WriteLoggerFile("Platinum 4.05", "receive_Once", 0, 0, " Get minimum vent use mode (command 65) ", 0, False, True, "", False, False)
        Dim Sys_StaticPressureObj As Controller_405_Tables.Sys_StaticPressure
        Sys_StaticPressureObj = New Controller_405_Tables.Sys_StaticPressure()
        Sys_StaticPressureObj.InitializeTable(m_objTablesConfigurator, Nothing)
        ' If the read fails, the method returns and m_enumSideVentSelection keeps its previous
        ' value.
        If Not Sys_StaticPressureObj.ReadData(m_intControllerNumber, 0) Then Exit Sub
        ' The read data is copied from the set class into the control fields before SideVent is
        ' read from it.
        Sys_StaticPressureObj.CopyData(DataDirection.FromSetClassToControl)
        m_enumSideVentSelection = Sys_StaticPressureObj.SideVent
    End Sub

#End Region

#Region " Update Variable"

    ''' <summary>
    ''' Update Variables After Set Command from Controller
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateVariables()
        ' With no set table, or one that is not matched below, the base performs the update.
        If SetTableObj IsNot Nothing Then
            If CheckTableObjName(SetTableObj, NameOf(Controller_403_Tables.Sys_FeedInventory), Nothing) Then
                m_objUpdateVariablesList.Clear()
                SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                ' The values returned by the set table are copied by position into FeedInventory,
                ' so the list from the table must not be longer than FeedInventory.
                For index As Int32 = 0 To m_objUpdateVariablesList.Count - 1
                    m_objTablesConfigurator.FeedInventory(index) = m_objUpdateVariablesList(index)
                Next
            ElseIf CheckTableObjName(SetTableObj, NameOf(Controller_403_Tables.Sys_StaticPressure), Nothing) Then
                m_objUpdateVariablesList.Clear()
                SetTableObj.UpdateVariables(m_objUpdateVariablesList)
                ' The first value returned by the static pressure set table is taken as the
                ' side-vent selection. VentAndCurtainsLevelBL then runs with the new value.
                m_enumSideVentSelection = CType(m_objUpdateVariablesList(0), SIDE_VENT)
                VentAndCurtainsLevelBL()
            Else
                MyBase.UpdateVariables()
            End If
        Else
            MyBase.UpdateVariables()
        End If
    End Sub

#End Region

    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
        ' This model's relay test object is assigned before the base call runs, so the base loads
        ' it.
        g_objRelaysTest = New Controller_405_Tables.RelaysTest
        MyBase.LoadRelayTest(load_tab, show_relay_extension)
    End Sub

    Public Overrides Sub UpdateRelays(Optional ByVal WithCurrentSense As Boolean = False)
        ' The argument is ignored. The base is always called with current sense enabled.
        MyBase.UpdateRelays(True)
    End Sub

    Protected Function RelayCurrentCardExist() As Boolean
        ' SearchedValue is assigned before Exists runs FindItemInArray over the relay switch card
        ' type list, and it is set to the current-sense card type.
        SearchedValue = SWITCHED_CARD_TYPE.current_sense
        Return m_enumListRelaySwitchCardType.Exists(AddressOf FindItemInArray)
    End Function

#Region "Control Configuration"

    Protected Overrides Function GetRelaysNames() As List(Of String)
        Dim _listResult As List(Of String)
        ' Returns every name of this model's relay enum, ordered by value by Enum.GetNames, as a
        ' new list that the caller may change.
        _listResult = New List(Of String)(System.Enum.GetNames(GetType(Controller_405_Tables.modConsts.Relays)))
        Return _listResult
    End Function

    Protected Overrides Function GetAnalogSensorsCodes() As List(Of String)
        Dim _listResult As List(Of String)
        ' Analog sensor code names come from the shared Ralsator enum, not from this model's table
        ' set.
        _listResult = New List(Of String)(System.Enum.GetNames(GetType(Ralsator.modConsts.AnalogSensorsCodes)))
        Return _listResult
    End Function

#End Region

End Class
