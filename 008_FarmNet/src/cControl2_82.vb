Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Controller class for this model. It reads the main screen, opens menu, hot-key, setpoint and
''' history tables from the Belrirel tables assembly, runs the relay test, checks passwords and
''' builds the history collection list.
''' </summary>
Public Class cControl2_82
    Inherits BasePlatinumController
    ''' <summary>
    ''' Holds the password table that CheckPassword created and read most recently. Each call
    ''' replaces it with a new table.
    ''' </summary>
    Public password As Belrirel.Password
    ''' <summary>
    ''' The values are the hot-key numbers that CreateRequestedHotKey receives as a Byte, and they
    ''' are also the keys of m_listStrHotHeysCaptionKeys. Renumbering a member changes which table
    ''' that key opens and which caption it shows.
    ''' </summary>
    Private Enum HotKeys
        TemperatrueAndHumidity = 0
        CurveStatus = 1
        CurtainsPosition = 2
        ScalesAndFeed = 3
        LightStatus = 4
        AnalogOutputStatus = 5
        NaturalStatus = 6
        WeatherStation = 7
        SensorOut = 8
        WaterConsumption = 9
        FeedConsumption = 10
    End Enum
    ''' <summary>
    ''' A snapshot of one status byte: the raw value, its binary text padded to 8 characters, and
    ''' bit 5 as the text "0" or "1". Only _CO2_val is read in this class, where it is appended to a
    ''' language key.
    ''' </summary>
    Private Structure StatusByteBits
        Dim _byte As Byte
        Dim _binary As String
        Dim _CO2_val As String

        ''' <summary>
        ''' Example: a value of 37 gives Convert.ToString "100101", which is padded to "00100101",
        ''' and 37 &gt;&gt; 5 = 1, so _CO2_val is "1". The padding is needed because
        ''' Convert.ToString drops leading zeros.
        ''' </summary>
        Public Sub New(ByVal value As Byte)
            _byte = value
            _binary = Convert.ToString(value, 2)
            _binary = _binary.PadLeft(8, "0"c)
            _CO2_val = ((value >> 5) And 1).ToString
        End Sub
    End Structure
    Private Light_Relay() As String = New String(4) {}
    Private Const HIDEN As Boolean = False
    Private Const DISPLAYED As Boolean = True
#Region "Constructor"
    ''' <summary>
    ''' Sets up the relay arrays, the light key to device ID map and the configurator for this
    ''' model. No controller data is read here; ReceiveOnce reads it later.
    ''' </summary>
    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)

        ReDim _RelaysLayout(40)
        ReDim _RelaysStatus(40)

        m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of MainScreenParametersKeys, Short)
        ' Codes 129 and 130 are the two light relay codes that
        ' SetLightsDisplayStatusesOnMainScreen offsets by 129. The third and fourth light keys get
        ' -1, which means they have no device.
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LightOnOfSensitiveRelay1, 129)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LightOnOfSensitiveRelay2, 130)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LightOnOfSensitiveRelay3, -1)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LightOnOfSensitiveRelay4, -1)

        ' The configurator made by the base constructor is passed to Utilities.DisposeObject and
        ' then replaced with the model-specific initiator. Fields such as PressureCardFailed,
        ' FeedInventory, LevelControl and GrowingZone, which this class reads and writes, exist
        ' only on that initiator.
        Utilities.DisposeObject(m_objTablesConfigurator)
        m_objTablesConfigurator = New PP2_83TablesPreferencesInitiatorObj(_objCommincationMessageAssembly)
    End Sub
    ''' <summary>
    ''' The tables configurator for this model. It adds level control, a two-slot feed inventory,
    ''' the pressure card flag, the growing zone and the ventilation flags to the base initiator.
    ''' The controller writes these fields in ReceiveOnce, in UpdateVariables and during the
    ''' main-screen read, and every table created in this class receives this object in
    ''' InitializeTable.
    ''' </summary>
    Public Class PP2_83TablesPreferencesInitiatorObj
        Inherits TablesPreferencesInitiator

        Public LevelControl As LevelControl
        ''' <summary>
        ''' New Single(1) {} creates two zero elements, at indices 0 and 1. That is why the
        ''' main-screen read and UpdateVariables can assign FeedInventory(0) and FeedInventory(1)
        ''' without calling Add first.
        ''' </summary>
        Public FeedInventory As List(Of Single) = New List(Of Single)(New Single(1) {})
        Public NofAnalogInputCards As Object 'Array of analog input for each card (1-2)
        Public PressureCardFailed As YES_NO
        Public GrowingZone As Byte
        Public NaturalVentilation As YES_NO
        Public TunnelVentilation As YES_NO

        Private m_objRelaysCardInfo As List(Of Object)
        ''' <summary>
        ''' Get returns a new array built from the stored list, or Nothing if nothing was ever
        ''' stored. Set ignores Nothing and keeps the previous list. Any other value replaces the
        ''' list with a new one that holds the same elements.
        ''' </summary>
        Public Property RelaysCardInfo As Object()
            Get
                If m_objRelaysCardInfo IsNot Nothing Then
                    Return m_objRelaysCardInfo.ToArray
                End If
                Return Nothing
            End Get
            Set(ByVal value As Object())
                If Not IsNothing(value) Then
                    m_objRelaysCardInfo = New List(Of Object)
                    m_objRelaysCardInfo.AddRange(value)
                End If
            End Set
        End Property

        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub
        ''' <summary>
        ''' Disposes the base first, then the feed inventory list. It then sets each card-info slot
        ''' to Nothing before dropping the list itself, and it skips the loop when no card info was
        ''' ever set.
        ''' </summary>
        Protected Overrides Sub Dispose(disposing As Boolean)
            MyBase.Dispose(disposing)
            Utilities.DisposeObject(FeedInventory)
            Dim i As Int16
            If m_objRelaysCardInfo IsNot Nothing Then
                For i = 0 To m_objRelaysCardInfo.Count - 1
                    m_objRelaysCardInfo(i) = Nothing
                Next
            End If
            m_objRelaysCardInfo = Nothing
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Returns the live _RelaysLayout array itself, not a copy. A caller that writes into it
    ''' changes the layout that count_active_relays and relay_exist search.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable As Object()
        Get
            Return _RelaysLayout
        End Get
    End Property
    ''' <summary>
    ''' Returns the same full layout as the parameterless overload. The temperature filter flag is
    ''' not used here.
    ''' </summary>
    Public Overrides ReadOnly Property RelaysTable(ByVal temperature_relayted_relays_only As Boolean) As Object()
        Get
            Return _RelaysLayout
        End Get
    End Property

    ''' <summary>
    ''' Creates the main screen table object that ReadMainScreenTable reads and the Show methods
    ''' take their values from.
    ''' </summary>
    Public Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New Belrirel.MainScreen
    End Sub

    Private m_listMainScreenGridRows As New List(Of Object)


    ''' <summary>
    ''' Works in two stages. If the read returns False or throws, the method returns FAILED before
    ''' any display value is touched. After a good read, the display values are reset and refilled
    ''' in a fixed order. An exception while filling them is logged and returns SUCCESSS_WITH_ERROR,
    ''' so keys after the failing step keep their reset values.
    ''' </summary>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        Static ReadMainScreen As Boolean
        Dim MainScreen_status(0 To 8) As Byte

        Try
            If Not ReadMainScreenTable() Then Return MainScreenTableReadProcessStates.FAILED
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl2_82", "ReadMainScreen", m_intControllerNumber, 0, ex.ToString, 0)
            Return MainScreenTableReadProcessStates.FAILED
        End Try

        Try
            ' The reset comes before all the Show calls. Any key that a Show method does not reach
            ' in this cycle keeps the reset value instead of the previous reading.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)

            ' The output states of this read are copied before the relay and light display methods
            ' run.
            _RelaysStatus = m_objMainScreen.MainScreen.Outputs
            ShowAlarmAndEmptyHouseStatusInMainScreen()
            ShowStatusParametersValuesInMainScreen()
            ShowSensorsParametersValuesInMainScreen()
            ShowRelaysParametersValuesInMainScreen()
            ' The grid is loaded only after every Show method has updated the parameters, so it
            ' shows one consistent reading.
            LoadMainScreenParametersToGrid()

            ReadMainScreen = True

            Return MainScreenTableReadProcessStates.SUCCESSS
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl2_82", "ReadMainScreen", m_intControllerNumber, 0, ex.ToString, 0)
            Return MainScreenTableReadProcessStates.SUCCESSS_WITH_ERROR
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the protocol read succeeds. In that case the raw data is copied into
    ''' the table fields; after a failed read the fields keep the values of the last good read.
    ''' ReloadProtocolConfig is passed to the read and then cleared whatever the outcome, so one
    ''' attempt uses up a reload request even if that attempt fails.
    ''' </summary>
    Private Function ReadMainScreenTable() As Boolean
        Dim blnFromCommunicationProtocolAssembly As Boolean = True

        If m_objMainScreen.ReadMainScreen(m_intControllerNumber, modGlobals.config_set.comm_set.ReloadProtocolConfig) <> Communication.ProtocolError.SUCCESS Then
            blnFromCommunicationProtocolAssembly = False
        End If
        If modGlobals.config_set.comm_set.ReloadProtocolConfig = True Then
            modGlobals.config_set.comm_set.ReloadProtocolConfig = False
        End If
        If blnFromCommunicationProtocolAssembly = False Then
            Return False
        End If
        m_objMainScreen.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
        Return True
    End Function
    ''' <summary>
    ''' In empty-house mode this shows the empty-house text. Otherwise the global alarm status
    ''' number is appended to the language key, so a status of 1 selects "COMMON_Alarm_Status1".
    ''' CheckAlarm receives the net alarm value in both cases.
    ''' </summary>
    Private Sub ShowAlarmAndEmptyHouseStatusInMainScreen()
        If m_enumEmptyHouse = YES_NO.YES Then
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmptyHouseTextStatus, modGlobals.Language("COMMON_Empty_House"), m_intControllerNumber)
        Else
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmptyHouseTextStatus, modGlobals.Language("COMMON_Alarm_Status" & m_objMainScreen.Global_Alarm_Status), m_intControllerNumber)
        End If
        CheckAlarm(m_objMainScreen.MainScreen.Net_Alarm)
    End Sub
    ''' <summary>
    ''' Besides updating the display keys, this copies the growth day and the set temperature from
    ''' this read into the configurator. Tables opened afterwards therefore receive the current
    ''' values.
    ''' </summary>
    Private Sub ShowStatusParametersValuesInMainScreen()
        'Status Textbox top:
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Growth_Day, m_objMainScreen.MainScreen.Day, m_intControllerNumber)
        m_intGrowthDay = m_objMainScreen.MainScreen.Day
        m_objTablesConfigurator.GrowthDay = m_intGrowthDay
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Time, Utilities.FromNumToTime(m_objMainScreen.MainScreen.Timer), m_intControllerNumber)
        ' Status is a bit field: bit 0 is the light, bit 1 pressure, bit 2 the pump, bit 3 the
        ' main fan, and bit 5 the remote-station CO2 flag read through StatusByteBits. Each bit, 0 or
        ' 1, is appended to "COMMON_off_on" to pick the displayed text.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Light, modGlobals.Language("COMMON_off_on" & ((m_objMainScreen.MainScreen.Status >> 0) And 1)), m_intControllerNumber)
        ' The brooding zone number from the main screen is appended to the "PPE_House_Mode" key to
        ' pick the house mode text.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HouseMode, m_objLanguageControl("PPE_House_Mode" & m_objMainScreen.MainScreen.Broodin_zone), m_intControllerNumber)
        Dim strMainScreenKeyValue As String
        Dim statusByte As Byte
        ' Vent_Mode values 1, 2 and 4 select the minimum-ventilation, natural and tunnel texts.
        Select Case m_objMainScreen.MainScreen.Vent_Mode
            Case 1
                strMainScreenKeyValue = modGlobals.Language("COMMON_Min_Vent")
            Case 2
                strMainScreenKeyValue = modGlobals.Language("COMMON_Natrual")
            Case 4
                strMainScreenKeyValue = modGlobals.Language("COMMON_Tunnel")
        End Select
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentMode, strMainScreenKeyValue, m_intControllerNumber)
        ' This test uses m_enumVentMode, which ReceiveOnce sets, and not the Vent_Mode value just
        ' read. The stage text is blank only when that stored mode is minimum ventilation.
        If m_enumVentMode = VentMode.MINIMUM_VENTILATION Then
            strMainScreenKeyValue = ""
        Else
            strMainScreenKeyValue = m_objMainScreen.MainScreen.Vent_Stage_Pre
        End If
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentStage, strMainScreenKeyValue, m_intControllerNumber)
        strMainScreenKeyValue = m_objMainScreen.MainScreen.Set_Temp
        ' Set and tunnel temperatures are converted for display through TempToView_Int. The raw
        ' set temperature is also stored in the configurator, in the step just after.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ReferenceTemperature, m_objMainScreen.TempToView_Int(strMainScreenKeyValue), m_intControllerNumber)
        m_objTablesConfigurator.SetTemperature = m_objMainScreen.MainScreen.Set_Temp
        strMainScreenKeyValue = m_objMainScreen.MainScreen.Tunnel_Temp
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TunnelReferenceTemperature, m_objMainScreen.TempToView_Int(strMainScreenKeyValue), m_intControllerNumber)
        ' The target pressure is converted against the configurator's zero pressure, the same zero
        ' that the measured pressure in ShowSensorsParametersValuesInMainScreen uses.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PressureReference, m_objMainScreen.Pressure_Convert(m_objMainScreen.MainScreen.target_Pressure, m_objTablesConfigurator.ZeroPressure, 2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PressureStatus, modGlobals.Language("COMMON_off_on" & ((m_objMainScreen.MainScreen.Status >> 1) And 1)), m_intControllerNumber)
        statusByte = m_objMainScreen.MainScreen.Status
        Dim statusBits As New StatusByteBits(statusByte)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RemoteStationCO2, modGlobals.Language("COMMON_off_on" & statusBits._CO2_val), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PumpStatus, modGlobals.Language("COMMON_off_on" & ((m_objMainScreen.MainScreen.Status >> 2) And 1)), m_intControllerNumber)
        Debug.WriteLine(Convert.ToString(statusByte, 2))
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainFanStatus, modGlobals.Language("COMMON_off_on" & ((m_objMainScreen.MainScreen.Status >> 3) And 1)), m_intControllerNumber)
        ' Cycle 1 shows the off text with the cycle time, Cycle 2 shows the on text with the cycle
        ' time, and any other value shows the off text alone. For example, Cycle 2 with a
        ' Cycle_Time of 30 shows the on text followed by ": 30".
        If m_objMainScreen.MainScreen.Cycle = 1 Then
            strMainScreenKeyValue = modGlobals.Language("COMMON_off_on0") & ": " & m_objMainScreen.MainScreen.Cycle_Time
        ElseIf m_objMainScreen.MainScreen.Cycle = 2 Then
            strMainScreenKeyValue = modGlobals.Language("COMMON_off_on1") & ": " & m_objMainScreen.MainScreen.Cycle_Time
        Else
            strMainScreenKeyValue = modGlobals.Language("COMMON_off_on0")
        End If
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FanCycleStatus, strMainScreenKeyValue, m_intControllerNumber)
    End Sub
    ''' <summary>
    ''' Each reading that has a sentinel value is shown as "- - -" for that value: 10000 for
    ''' temperatures, -10 for humidity, wind speed and rain flow, -1 for wind direction and CO2, and
    ''' &amp;HFF for the rain flag. The whole body sits in one Try, so an exception stops the
    ''' remaining keys; it is logged and not rethrown.
    ''' </summary>
    Private Sub ShowSensorsParametersValuesInMainScreen()
        Try
            Dim line As Object
            Dim s As String
            Dim sensorIndex As Integer
            Dim key As MainScreenParametersKeys


            s = m_objMainScreen.MainScreen.Avg_Temp
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.AvgTemperature, m_objMainScreen.TempToView_Int(s), m_intControllerNumber)

            'system_temp start - Temperature Display Outside sensor
            If m_objMainScreen.MainScreen.OutTemp = 10000 Then
                s = "- - -"
            Else
                s = m_objMainScreen.OutsideTemperature
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OutsideTemperatureDisplay, s, m_intControllerNumber)
            'system_temp end - Temperature Display Outside sensor

            ' Wind chill temperature start
            If m_objMainScreen.MainScreen.Wind_Child_temp = 10000 Then
                s = "- - -"
            Else
                s = m_objMainScreen.WindChildTemperature
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WindChildTemperature, s, m_intControllerNumber)
            ' Wind chill temperature end

            ' humidity values start
            key = MainScreenParametersKeys.AverageHumidity
            ' The two humidity sensors are written to AverageHumidity and to the key that follows
            ' it in the enum, which is why key is incremented. Readings are in tenths and are
            ' rounded to whole numbers: a raw value of 652 becomes 65.2 and is shown as "65".
            For sensorIndex = 0 To 1
                If m_objMainScreen.MainScreen.Hum_Sensors(sensorIndex) = -10 Then
                    s = "- - -"
                Else
                    s = String.Format("{0:0}", m_objMainScreen.MainScreen.Hum_Sensors(sensorIndex) / 10)
                End If
                m_objMainScreenParametersManager.UpdateItemValueByKey(key, s, m_intControllerNumber)
                key += 1
            Next
            ' humidity values end

            'pressure
            If m_objTablesConfigurator.PressureCardFailed = YES_NO.YES Then
                s = modGlobals.Language("COMMON_Fail")
            ElseIf m_objTablesConfigurator.PressureUnit = PressureUnits.INWATER Then
                s = "- - -"
            Else
                s = m_objMainScreen.Pressure(m_objTablesConfigurator.ZeroPressure)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CurtainsCurvePressure1, s, m_intControllerNumber)

            'temperature sensors start
            key = MainScreenParametersKeys.TemperatureSensors1To6
            ' Thirteen sensors fill thirteen consecutive enum keys starting at
            ' TemperatureSensors1To6, so those keys must stay in order. If bit (sensor - 1) of
            ' Temp_Sensor is 0, the value is shown in parentheses. For example, Temp_Sensor = 5
            ' (binary 101) shows sensors 1 and 3 plain and sensor 2 in parentheses.
            For sensorIndex = 1 To 13
                If m_objMainScreen.TempSensor(sensorIndex - 1) = 10000 Then
                    s = "- - -"
                Else
                    s = m_objMainScreen.TempSensor(sensorIndex - 1)
                    If ((m_objMainScreen.MainScreen.Temp_Sensor >> (sensorIndex - 1)) And 1) = 0 Then
                        s = "(" & m_objMainScreen.TempToView_Int(s) & ")"
                    Else
                        s = m_objMainScreen.TempToView_Int(s)
                    End If
                End If
                m_objMainScreenParametersManager.UpdateItemValueByKey(key, s, m_intControllerNumber)
                key += 1
            Next
            'temperature sensors end

            'Emergency Temperature start
            If m_objMainScreen.MainScreen.Emrg_Temp(0) = 10000 Then
                s = "- - -"
            Else
                s = m_objMainScreen.EmergencyTemperature(0)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmergencyTemperatureChannel11_13, s, m_intControllerNumber)

            If m_objMainScreen.MainScreen.Emrg_Temp(1) = 10000 Then
                s = "- - -"
            Else
                s = m_objMainScreen.EmergencyTemperature(1)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmergencyTemperatureChannel14_16, s, m_intControllerNumber)
            'Emergency Temperature end

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WaterSupply, String.Format("{0:0.0}", m_objMainScreen.WaterSupply()), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.FeedSupply, String.Format("{0:0.0}", m_objMainScreen.FeedSupply()), m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.AverageWeight, m_objMainScreen.AverageWeight, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NumberOfScales, m_objMainScreen.NumberOfWeights, m_intControllerNumber)
            ' For each feed bin, the inventory is converted once without formatting. The number is
            ' stored in the configurator slot for that bin, and the display shows it rounded to
            ' whole units.
            line = m_objMainScreen.MainScreen.Feed_Inv(0)

            m_objTablesConfigurator.FeedInventory(0) = m_objMainScreen.WeightToViewNoFormat(line)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feed1Inventory, String.Format("{0:0}", m_objMainScreen.WeightToViewNoFormat(line)), m_intControllerNumber)
            line = m_objMainScreen.MainScreen.Feed_Inv(1)
            m_objTablesConfigurator.FeedInventory(1) = m_objMainScreen.WeightToViewNoFormat(line)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feed2Inventory, String.Format("{0:0}", m_objMainScreen.WeightToViewNoFormat(line)), m_intControllerNumber)

            ' Wind speed arrives in tenths, so it is divided by 10 before WindSpeedView formats
            ' it. A raw value of 125 is passed in as 12.5.
            If m_objMainScreen.MainScreen.Wind_Speed = -10 Then
                s = "- - -"
            Else
                s = m_objMainScreen.WindSpeedView(m_objMainScreen.MainScreen.Wind_Speed / 10)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WindSpeed, s, m_intControllerNumber)
            If m_objMainScreen.MainScreen.Wind_Dir = -1 Then
                s = "- - -"
            Else
                s = m_objMainScreen.MainScreen.Wind_Dir
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WindDirection, s, m_intControllerNumber)
            If m_objMainScreen.MainScreen.Rain_Flow = -10 Then
                s = "- - -"
            Else
                s = String.Format("{0:0.0}", m_objMainScreen.MainScreen.Rain_Flow / 10)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RainFall, s, m_intControllerNumber)
            ' The rain byte is appended to "COMMON_no_yes", so 0 selects the no text and 1 the yes
            ' text.
            If m_objMainScreen.MainScreen.Rain = &HFF Then
                s = "- - -"
            Else
                s = Language("COMMON_no_yes" & m_objMainScreen.MainScreen.Rain)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RainOn, s, m_intControllerNumber)
            If m_objMainScreen.MainScreen.CO2 = -1 Then
                s = "- - -"
            Else
                s = m_objMainScreen.MainScreen.CO2
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RemoteStationCO2Level, s, m_intControllerNumber)
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl2_82", "ShowSensorsParametersValuesInMainScreen", 0, 0, ex.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' Each key gets count_active_relays over a range of relay codes. A step of 2 visits every
    ''' second code from HEAT1 to HEAT8, and a step of 3 visits every third code across the radiant
    ''' ranges. Ranges with a single code and the on/off flag show on/off text instead of a count.
    ''' </summary>
    Private Sub ShowRelaysParametersValuesInMainScreen()
        Dim curtainIndex As Integer
        Dim share_relays(4) As Byte

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentilationStatus1, count_active_relays(Belrirel.modConsts.Relays.HEAT1, Belrirel.modConsts.Relays.HEAT8, 2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentilationStatus2, count_active_relays(Belrirel.modConsts.Relays.HEAT_HIGH1, Belrirel.modConsts.Relays.HEAT_HIGH8, 2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentChanges1, count_active_relays(Belrirel.modConsts.Relays.RADIANT1LOW, Belrirel.modConsts.Relays.RADIANT8LOW, 3), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentChanges2, count_active_relays(Belrirel.modConsts.Relays.RADIANT1HIGH, Belrirel.modConsts.Relays.RADIANT8HIGH, 3), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentStatus1, count_active_relays(Belrirel.modConsts.Relays.TUN_FAN1, Belrirel.modConsts.Relays.TUN_FAN16), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentStatus2, count_active_relays(Belrirel.modConsts.Relays.EXH_FAN1, Belrirel.modConsts.Relays.EXH_FAN16), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VentStatus3, count_active_relays(Belrirel.modConsts.Relays.STIRFAN1, Belrirel.modConsts.Relays.STIRFAN16), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MinVentLPC, count_active_relays(Belrirel.modConsts.Relays.COOL_PAD1, Belrirel.modConsts.Relays.COOL_PAD4), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TunnelVentFromLPCLPD, count_active_relays(Belrirel.modConsts.Relays.FOGGER1, Belrirel.modConsts.Relays.FOGGER4), m_intControllerNumber)
        Dim curtainKey As MainScreenParametersKeys = MainScreenParametersKeys.CurtainsLanguageChannel1
        ' The loop variable runs from 143 to 154 only to give the array index curtainIndex - 143,
        ' which is 0 to 11. Each raw curtain value goes to one of twelve consecutive keys starting
        ' at CurtainsLanguageChannel1.
        For curtainIndex = 143 To 154
            m_objMainScreenParametersManager.UpdateItemValueByKey(curtainKey, m_objMainScreen.MainScreen.Curtains(curtainIndex - 143), m_intControllerNumber)
            curtainKey += 1
        Next
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.AirInletsFromLPC, count_active_relays(Belrirel.modConsts.Relays.EXT_SYS1, Belrirel.modConsts.Relays.EXT_SYS1, 1, True), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HeatersFromLPCCo2, count_active_relays(Belrirel.modConsts.Relays.EXT_SYS2, Belrirel.modConsts.Relays.EXT_SYS2, 1, True), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.StirFans, count_active_relays(Belrirel.modConsts.Relays.EXT_SYS3, Belrirel.modConsts.Relays.EXT_SYS3, 1, True), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EmergencyExhaust, count_active_relays(Belrirel.modConsts.Relays.EXT_SYS4, Belrirel.modConsts.Relays.EXT_SYS4, 1, True), m_intControllerNumber)
        ' The light keys go through their own method, which adds a dimmer percentage to the on/off
        ' text.
        SetLightsDisplayStatusesOnMainScreen()
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MistFogCoolingLPC, count_active_relays(Belrirel.modConsts.Relays.WATER1, Belrirel.modConsts.Relays.WATER2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PadCoolingLPC, count_active_relays(Belrirel.modConsts.Relays.FEED1, Belrirel.modConsts.Relays.FEED2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HotWaterCoolingLPC, count_active_relays(Belrirel.modConsts.Relays.AUGER1, Belrirel.modConsts.Relays.AUGER2), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DualFuncViaEntryVOC_SWonOff, count_active_relays(Belrirel.modConsts.Relays.WATER_MAIN, Belrirel.modConsts.Relays.WATER_MAIN, 1, True), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DualFuncViaEntryVOC_MinVent, count_active_relays(Belrirel.modConsts.Relays.WATER_BYPASS, Belrirel.modConsts.Relays.WATER_BYPASS, 1, True), m_intControllerNumber)
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MistFogCoolingFromVOC, count_active_relays(Belrirel.modConsts.Relays.WATER_LINE1, Belrirel.modConsts.Relays.WATER_LINE10, 1), m_intControllerNumber)
    End Sub

    ''' <summary>
    ''' Walks the relay codes from from_relay to to_relay with the given step and finds each one in
    ''' the layout. It returns "---" when none of the codes is in the layout, and the off text when
    ''' some are present but none is on. Otherwise it returns the on text if return_on_off_string is
    ''' set, or else the count. Example: three tunnel fans are in the layout and two are on, so the
    ''' result is "2".
    ''' </summary>
    Protected Overrides Function count_active_relays(ByVal from_relay As Short, ByVal to_relay As Short, Optional ByVal index_step As Short = 1, Optional ByVal return_on_off_string As Boolean = False) As String
        Dim status_on As Short = 0
        Dim relay As Belrirel.modConsts.Relays
        Dim index As Integer
        Dim noCodeInLayout As Boolean = True

        For relay = CType(from_relay, Belrirel.modConsts.Relays) To CType(to_relay, Belrirel.modConsts.Relays) Step CType(index_step, Belrirel.modConsts.Relays)
            index = relay_exist(relay)
            If index > -1 Then
                noCodeInLayout = False
                ' RelayStatusOn is asked with the layout index, meaning the relay line where the
                ' code was found, not the relay code itself.
                If m_objMainScreen.RelayStatusOn(index) Then
                    status_on += 1
                End If
            End If
        Next

        If noCodeInLayout Then
            Return "---"
        End If

        If status_on = 0 Then
            Return modGlobals.Language("COMMON_off_on0")
        End If
        If return_on_off_string Then
            Return modGlobals.Language("COMMON_off_on1")
        End If

        Return status_on.ToString
    End Function
    ''' <summary>
    ''' Returns the first layout index whose entry matches the relay code, or -1. The predicate
    ''' passed to Array.FindIndex receives only the item, so the search value goes through the
    ''' shared Utilities.SearchedValue, which has to be set right before the search.
    ''' </summary>
    Private Function relay_exist(ByVal relay As Belrirel.modConsts.Relays) As Integer
        Dim returnedValue As Integer = -1

        Utilities.SearchedValue = relay
        returnedValue = Array.FindIndex(_RelaysLayout, AddressOf find_item)

        Return returnedValue
    End Function
    ''' <summary>
    ''' Nothing entries, such as layout slot 0, never match. Matching goes by the runtime type name:
    ''' a Relays value is compared directly with SearchedValue, a main_screen_grid_row is compared
    ''' by its english_string, and any other type returns False.
    ''' </summary>
    Private Function find_item(ByVal item As Object) As Boolean
        If item Is Nothing Then
            Return False
        End If
        Select Case item.GetType.Name
            Case "Relays"
                If item = Utilities.SearchedValue Then Return True
            Case "main_screen_grid_row"
                If item.english_string = Utilities.SearchedValue Then Return True
        End Select
        Return False
    End Function

#Region "Set Main Screen Lights Display Status"
    ''' <summary>
    ''' For LIGHT1 and LIGHT2, writes the relay's on/off text, or "---" if the relay is not in the
    ''' layout. When the light's dimmer analog output is configured and its level is above 0, it
    ''' appends the level. For example, LIGHT1 is on, AnalogOutput6 is configured and Light(0) is
    ''' "75", giving the on text followed by "  75%".
    ''' </summary>
    Private Sub SetLightsDisplayStatusesOnMainScreen()
        Dim relay As Belrirel.modConsts.Relays
        Dim light_dimmer() As Belrirel.LightDimmer
        Dim indexLight As Short
        Try
            light_dimmer = New Belrirel.LightDimmer() { _
                                                      Belrirel.LightDimmer.AnalogOutput6, _
                                                      Belrirel.LightDimmer.AnalogOutput7, _
                                                      Belrirel.LightDimmer.AnalogOutput8, _
                                                      Belrirel.LightDimmer.AnalogOutput9}
            Dim InfoData As String
            Dim relayStatus As String
            Dim key As MainScreenParametersKeys = MainScreenParametersKeys.LightOnOfSensitiveRelay1

            For relay = Belrirel.modConsts.Relays.LIGHT1 To Belrirel.modConsts.Relays.LIGHT2
                InfoData = ""
                ' Subtracting 129 turns the light relay code into an index into light_dimmer, so
                ' 129 gives AnalogOutput6 and 130 gives AnalogOutput7. The loop only runs from
                ' LIGHT1 to LIGHT2.
                Dim light_exist As Boolean = m_arrayObjAnalogOutput.Contains(CByte(light_dimmer(relay - 129)))
                ' Val returns 0 for blank or non-numeric text, so a missing level adds no
                ' percentage. indexLight starts at 0 and moves forward together with key.
                If light_exist And Val(m_objMainScreen.MainScreen.Light(indexLight)) > 0 Then
                    InfoData = "  " & m_objMainScreen.MainScreen.Light(indexLight) & "%"
                End If

                relayStatus = count_active_relays(CShort(relay), CShort(relay), 1, True)

                If InfoData <> "" Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(key, relayStatus & InfoData, m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(key, relayStatus, m_intControllerNumber)
                End If

                key += 1
                indexLight += 1
            Next
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl2_82", "set_main_screen_lights_display", m_intControllerNumber, 0, ex.ToString())
        End Try

    End Sub
#End Region
#Region "Initiate Heles Captions Preferences"
    ''' <summary>
    ''' Builds two things: the map from hot-key number to caption key, and the caption list that
    ''' clsHotKeysManager is built from. The map is cleared first, so a repeated call starts from
    ''' empty. The water and feed consumption keys are added only when the controller revision is
    ''' above 3: revision 3 leaves them out and revision 4 includes them.
    ''' </summary>
    Public Overrides Sub InitControlerSpecailMembers()
        m_listStrHotHeysCaptionKeys.Clear()
        m_listStrHotHeysCaptionKeys.Add(HotKeys.TemperatrueAndHumidity, "PPE_HK_Temp_And_Hum")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.CurveStatus, "PPE_HK_Curve_Status")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.CurtainsPosition, "PPE_HK_Curtain_Pos")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.ScalesAndFeed, "PPE_HK_BirdScaleAndFeed")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.LightStatus, "PPE_HK_Light_Status")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.AnalogOutputStatus, "PPE_HK_Analog_Output")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.NaturalStatus, "PPE_HK_Natural_Status")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.SensorOut, "PPE_HK_SensorOutScreen")
        m_listStrHotHeysCaptionKeys.Add(HotKeys.WeatherStation, "PPE_HK_WeatherStationScreen")


        If m_structControllerInfo.ControllerVersionRevision > 3 Then m_listStrHotHeysCaptionKeys.Add(HotKeys.WaterConsumption, "PPE_HK_Water_Consumption")
        If m_structControllerInfo.ControllerVersionRevision > 3 Then m_listStrHotHeysCaptionKeys.Add(HotKeys.FeedConsumption, "PPE_HK_Feed_Consumption")

        Dim theHotKeysList As New List(Of String)
        theHotKeysList.Add("PPE_HK_Temp_And_Hum")
        theHotKeysList.Add("PPE_HK_Curve_Status")
        theHotKeysList.Add("PPE_HK_BirdScaleAndFeed")
        theHotKeysList.Add("PPE_HK_Light_Status")
        theHotKeysList.Add("PPE_HK_Analog_Output")
        theHotKeysList.Add("PPE_HK_Natural_Status")
        theHotKeysList.Add("PPE_HK_SensorOutScreen")
        theHotKeysList.Add("PPE_HK_WeatherStationScreen")

        If m_structControllerInfo.ControllerVersionRevision > 3 Then theHotKeysList.Add("PPE_HK_Water_Consumption")
        If m_structControllerInfo.ControllerVersionRevision > 3 Then theHotKeysList.Add("PPE_HK_Feed_Consumption")
        ' Each call replaces the hot-key manager with one built from the list just assembled.
        m_objHotKeyManager = New clsHotKeysManager(theHotKeysList)
    End Sub
#End Region


#Region "InitiateTablePreferences"
    ''' <summary>
    ''' After the base setup, this installs GetRelayLanguageString as the configurator's relay-name
    ''' lookup, gives it the main form and an array copy of the current analog outputs, and clears
    ''' its alarm language collection and table caption. Exceptions are logged and not rethrown.
    ''' </summary>
    Public Overrides Sub InitiateTablePreferences()
        Try
            MyBase.InitiateTablePreferences()

            DirectCast(m_objTablesConfigurator, TablesPreferencesInitiator).SetRelayLanguageGetStringFunction = AddressOf GetRelayLanguageString
            m_objTablesConfigurator.AlarmLangCollection = Nothing
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            m_objTablesConfigurator.SetForm = modGlobals.g_frmMainForm
            m_objTablesConfigurator.TableCaption = Nothing

        Catch ex As Exception
            Utilities.WriteErrorToFile("Controller", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString())
        End Try
    End Sub
#End Region
#Region "ReceiveOnce_Lite"
    ''' <summary>
    ''' Loads the configuration in a fixed order. Setup, RelayLayout, AnalogOutput and ControlMode
    ''' are required: a failed read throws, which skips every later read and leaves
    ''' m_boolLoadConfigProcessSucceded False. The pressure-card flag, temperature curve and
    ''' temperature reminder reads may fail without stopping the sequence. InitMainScreenTableData
    ''' runs after the Try, so it runs on success and on failure.
    ''' </summary>
    Public Overrides Sub ReceiveOnce()
        Try
            Dim LineIndex As Integer
            Dim objSetup As New Belrirel.Setup
            Dim objPressureCardFailedFlag As Belrirel.PressureCardFailedFlag
            Dim objScaleGeneralSetup As Belrirel.Sys_Temp_Curve
            Dim objTempReminder As SolnoLio.TempReminder

            objSetup.InitializeTable(m_objTablesConfigurator, Nothing)
            ' The same flag is reassigned by every read, so after this method it holds the result
            ' of the last read attempted, or False after an exception.
            m_boolLoadConfigProcessSucceded = objSetup.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                objSetup.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
                m_objTablesConfigurator.TemperatureUnit = objSetup.TemperatureUnit
                m_objTablesConfigurator.WeightUnit = objSetup.WeightUnit
                m_objTablesConfigurator.PressureUnit = objSetup.PressureUnit
                m_objTablesConfigurator.LengthUnit = objSetup.LengthUnit

                m_objTablesConfigurator.SpeedUnit = objSetup.SpeedUnit
                m_objTablesConfigurator.CapacityUnit = objSetup.CapacityUnit
                ' The vent mode is set to 0 here rather than read from Setup, and the same value
                ' is passed to the configurator.
                m_enumVentMode = 0
                m_objTablesConfigurator.VentMode = m_enumVentMode
                m_objTablesConfigurator.GrowingZone = objSetup.GrowingZones
                m_objTablesConfigurator.NaturalVentilation = objSetup.NaturalVent
                m_objTablesConfigurator.TunnelVentilation = objSetup.Tunnel
                _NOFWeatherStation = objSetup.WeatherStation
            Else
                ' Throwing jumps straight to the Catch, so the tables after this one are not read
                ' in this call.
                Throw New Exception("Failed to read install_setup")
            End If

            Dim objRelayLayout As New Belrirel.RelayLayout
            objRelayLayout.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = objRelayLayout.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                objRelayLayout.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
                For LineIndex = 1 To 40
                    _RelaysLayout(LineIndex) = objRelayLayout.Relay(LineIndex)
                Next
            Else
                Throw New Exception("Failed to read install_setup")
            End If


            Dim objAnalogOutput As New Belrirel.AnalogOutput
            objAnalogOutput.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = objAnalogOutput.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                objAnalogOutput.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
                m_arrayObjAnalogOutput.Clear()
                ' The eight analog outputs are stored in a 0-based list, and the configurator gets
                ' an array copy of it, because the InitiateTablePreferences copy may be stale.
                For LineIndex = 1 To 8
                    m_arrayObjAnalogOutput.Add(objAnalogOutput.AnalogOut(LineIndex - 1))
                Next
                m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
            Else
                Throw New Exception("Failed to read install_setup")
            End If

            Dim objControlMode As New Belrirel.ControlMode
            objControlMode.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = objControlMode.ReadData(m_intControllerNumber)

            If m_boolLoadConfigProcessSucceded Then
                objControlMode.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
                ' The empty-house mode read here decides whether
                ' ShowAlarmAndEmptyHouseStatusInMainScreen shows the empty-house text or the alarm
                ' status text.
                m_enumEmptyHouse = objControlMode.EmptyHouseMode
                m_objTablesConfigurator.LevelControl = objControlMode.MinMaxLevel
            Else
                Throw New Exception("Failed to read install_setup")
            End If

            objPressureCardFailedFlag = New Belrirel.PressureCardFailedFlag
            objPressureCardFailedFlag.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = objPressureCardFailedFlag.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                objPressureCardFailedFlag.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
            End If

            objScaleGeneralSetup = New Belrirel.Sys_Temp_Curve
            objScaleGeneralSetup.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = objScaleGeneralSetup.ReadData(m_intControllerNumber)

            If m_boolLoadConfigProcessSucceded Then
                objScaleGeneralSetup.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
                ' The temperature reminder change is taken from the system temperature curve
                ' table, and only when that read succeeds.
                m_floatTemperatueReminderChange = objScaleGeneralSetup.Reminder
            End If

            objTempReminder = New TempReminder
            ' The command value 70 is the same one that GetTempReminderTable sets. The stored
            ' reference set temperature changes only when this read succeeds.
            objTempReminder.TableCmd = 70
            objTempReminder.InitializeTable(m_objTablesConfigurator, Nothing)
            m_boolLoadConfigProcessSucceded = objTempReminder.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                objTempReminder.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
                m_intControllerReferenceSetTemperature = objTempReminder.Temp
            End If

            ' The flock number and scale mode checks run only when no required read has thrown.
            CheckFlockNumber()
            CheckScaleMode()
        Catch ex As Exception
            Utilities.WriteErrorToFile("2.83 Controller", "ReceiveOnce_Lite", m_intControllerNumber, 0, ex.ToString())
            m_boolLoadConfigProcessSucceded = False
        End Try
        InitMainScreenTableData()
    End Sub
#End Region

    ''' <summary>
    ''' Returns the two filter values that save and load queries use for this controller model.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Return New List(Of String)(New String() {"PP", "2.83"})
    End Function


    ''' <summary>
    ''' The name of the table assembly whose classes this controller creates.
    ''' </summary>
    Public Overrides Function TablesAssemblyName() As String
        Return "Belrirel"
    End Function


    ''' <summary>
    ''' Clears the related-object list, then picks the hot-key table and its related tables by
    ''' hot-key number. When a table was chosen, the related tables are initiated, then the language
    ''' collection and a caption taken from the table's ToString are set, and then the table is
    ''' initialized with the related list. An unknown number shows a message and leaves HotKeyTable
    ''' as the caller passed it.
    ''' </summary>
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As SolnoLio.cTable)
        Try
            Me.ClearTableRelatedObjectsList()
            Select Case hot_key
                Case CType(HotKeys.TemperatrueAndHumidity, Byte)
                    HotKeyTable = New Belrirel.HK_TempAndHumidity
                    _TableRelatedObjectList.Add(New Belrirel.HotKeys)
                    _TableRelatedObjectList.Add(New Belrirel.HotKeyFlag)
                    _TableRelatedObjectList.Add(New Belrirel.MainScreen)

                    _TableRelatedObjectList.Add(New Belrirel.Setup)
                    _TableRelatedObjectList.Add(New Belrirel.ZeroPressure)

                Case CType(HotKeys.CurveStatus, Byte)
                    HotKeyTable = New Belrirel.HK_CurveStatus
                    _TableRelatedObjectList.Add(New Belrirel.HotKeys)
                    _TableRelatedObjectList.Add(New Belrirel.Setup)
                    _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                    _TableRelatedObjectList.Add(New Belrirel.HotKeyFlag)
                    _TableRelatedObjectList.Add(New Belrirel.ZeroPressure)


                Case CType(HotKeys.CurtainsPosition, Byte)
                    HotKeyTable = New Belrirel.HK_Curtain_Position
                    _TableRelatedObjectList.Add(New Belrirel.HotKeys)
                    _TableRelatedObjectList.Add(New Belrirel.HotKeyFlag)
                    _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                    _TableRelatedObjectList.Add(New Belrirel.RelayLayout)
                    _TableRelatedObjectList.Add(New Belrirel.Sys_CurtainSetup)
                    _TableRelatedObjectList.Add(New Belrirel.AnalogOutput)

                    _TableRelatedObjectList.Add(New Belrirel.Sys_CurtainLevel)

                Case CType(HotKeys.ScalesAndFeed, Byte)
                    HotKeyTable = New Belrirel.HK_BirdScales
                    _TableRelatedObjectList.Add(New Belrirel.HotKeys)
                    _TableRelatedObjectList.Add(New Belrirel.HotKeyFlag)
                    _TableRelatedObjectList.Add(New Belrirel.ScaleGeneralSetting)
                    _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                    ' This copies the command of the first related table, so HotKeys has to stay
                    ' the first table added in this case.
                    HotKeyTable.TableCmd = _TableRelatedObjectList(0).TableCmd

                Case CType(HotKeys.LightStatus, Byte)
                    HotKeyTable = New Belrirel.HK_LightStatus
                    _TableRelatedObjectList.Add(New Belrirel.RelayLayout)
                    _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                    _TableRelatedObjectList.Add(New Belrirel.AnalogOutput)


                Case CType(HotKeys.AnalogOutputStatus, Byte)
                    HotKeyTable = New Belrirel.HK_AnalogStatus
                    _TableRelatedObjectList.Add(New Belrirel.AnalogOutput)


                Case CType(HotKeys.NaturalStatus, Byte)
                    HotKeyTable = New Belrirel.HK_NaturalStatus
                    _TableRelatedObjectList.Add(New Belrirel.HotKeys)
                    _TableRelatedObjectList.Add(New Belrirel.HotKeyFlag)

                Case CType(HotKeys.WeatherStation, Byte)
                    HotKeyTable = New Belrirel.HK_WeatherStationScreen

                Case CType(HotKeys.SensorOut, Byte)
                    HotKeyTable = New Belrirel.HK_SensorOutScreen
                    _TableRelatedObjectList.Add(New Belrirel.MainScreen)

                Case CType(HotKeys.WaterConsumption, Byte)
                    HotKeyTable = New Belrirel.HK_WaterConsumption

                Case CType(HotKeys.FeedConsumption, Byte)
                    HotKeyTable = New Belrirel.HK_FeedConsumption

                Case Else
                    MessageBox.Show("No Hot Key!   ", g_frmMainForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
            ' The related tables are initiated before InitializeTable receives the list, and the
            ' caption is set on the configurator before the table reads it during initialization.
            If HotKeyTable IsNot Nothing Then
                InitiateRelatedTable()
                m_objTablesConfigurator.LangCollection = m_objLanguageControl
                m_objTablesConfigurator.tablecaption = HotKeyTable.ToString
                HotKeyTable.InitializeTable(m_objTablesConfigurator, Me._TableRelatedObjectList)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl2_23", "CreateRequestedHotKey", m_intControllerNumber, 0, ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Delegates removal to the hot-key manager created in InitControlerSpecailMembers.
    ''' </summary>
    Public Overrides Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean
        Return m_objHotKeyManager.RemoveHotKeyTable(HotKeyTableName, HouseID, HotKeyNumber)
    End Function

#Region "Set_Refernce"
    ''' <summary>
    ''' Maps the type of the table now shown to its setpoint table. Any related tables added here
    ''' join the existing list, which is not cleared first. The temperature curve also sets the
    ''' graph button's visibility from the table, and both curtain-level tables replace the caption
    ''' with a language item. A type with no mapping shows a message. Otherwise the setpoint table
    ''' is initiated, initialized and shown.
    ''' </summary>
    Public Overrides Sub Set_Refernce(ByVal table_caption As String)
        If TableObj Is Nothing Then
            MessageBox.Show("No Set Point!    ", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            SetTableObj = Nothing
            If TypeOf TableObj Is Belrirel.TemperatureCurve Then

                SetTableObj = New Belrirel.Sys_Temp_Curve

                _TableRelatedObjectList.Add(New Belrirel.Sys_RadiantHeaters)
                _TableRelatedObjectList.Add(New Belrirel.RelayLayout)

                g_frmMainForm.btnGraph.Visible = TableObj.EnableDisableGraph
                g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph

            ElseIf TypeOf TableObj Is Belrirel.MinMaxLevel Then

                SetTableObj = New Belrirel.Sys_MinMaxLevel
                _TableRelatedObjectList.Add(New Belrirel.ControlMode)

            ElseIf TypeOf TableObj Is Belrirel.HumidityTreatment Then
                SetTableObj = New Belrirel.Sys_Humidity

            ElseIf TypeOf TableObj Is Belrirel.StaticPressure_Precision Then
                SetTableObj = New Belrirel.Sys_StaticPressure

            ElseIf TypeOf TableObj Is Belrirel.NaturalCurtain Then
                SetTableObj = New Belrirel.Sys_NaturalCurtain

            ElseIf TypeOf TableObj Is Belrirel.LevelsOfVentilation Then
                SetTableObj = New Belrirel.Sys_VentilationLevels

            ElseIf TypeOf TableObj Is Belrirel.CurtainLevels Or TypeOf TableObj Is Belrirel.NaturalCurtains Then
                SetTableObj = New Belrirel.Sys_CurtainLevel

                table_caption = m_objLanguageControl.Item("Menu_8_6P")

            ElseIf TypeOf TableObj Is Belrirel.CoolPad Then
                SetTableObj = New Belrirel.Sys_CoolPad

            ElseIf TypeOf TableObj Is Belrirel.Foggers Then
                SetTableObj = New Belrirel.Sys_Foggers

            ElseIf TypeOf TableObj Is Belrirel.Light Then
                SetTableObj = New Belrirel.Sys_Light

            ElseIf TypeOf TableObj Is Belrirel.EmergencySetting Then
                SetTableObj = New Belrirel.Sys_EmergencySet

            ElseIf TypeOf TableObj Is Belrirel.FeedInventory Then
                SetTableObj = New Belrirel.Sys_FeedInvDisplay

                _TableRelatedObjectList.Add(New Belrirel.FeedCon)
                _TableRelatedObjectList.Add(New Belrirel.Sys_FeedInv)

                _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                _TableRelatedObjectList.Add(New Belrirel.ScaleLayout)

            ElseIf TypeOf TableObj Is Belrirel.AlarmSetting Then
                SetTableObj = New Belrirel.Sys_Alarm_Setting

            ElseIf TypeOf TableObj Is Belrirel.ScaleGeneralSetting Then
                SetTableObj = New Belrirel.Sys_BirdCurve

            ElseIf TypeOf TableObj Is Belrirel.RelayLayout Then
                SetTableObj = New Belrirel.Sys_RelayLayout

            ElseIf TypeOf TableObj Is Belrirel.CurtainSetup Then
                SetTableObj = New Belrirel.Sys_CurtainSetup

            ElseIf TypeOf TableObj Is Belrirel.StirFanProgram Then
                SetTableObj = New Belrirel.Sys_StirFanProgram

            ElseIf TypeOf TableObj Is Belrirel.NippleFlush Then
                SetTableObj = New Belrirel.Sys_NippleFlushing
                _TableRelatedObjectList.Add(New Belrirel.NippleFlush)

            ElseIf TypeOf TableObj Is Belrirel.AnalogOutput Then
                SetTableObj = New Belrirel.Sys_AnalogOut

            ElseIf TypeOf TableObj Is Belrirel.CO2Treatment Then
                SetTableObj = New Belrirel.Sys_C02

            Else
                MessageBox.Show("No Set Point!   ", g_frmMainForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            If SetTableObj IsNot Nothing Then
                InitiateRelatedTable()
                SetTableObj.InitializeTable(m_objTablesConfigurator, Me._TableRelatedObjectList)

                Me.Show_Set()
            End If
        End If
    End Sub
#End Region


#Region "GetRelayLanguageString"
    ''' <summary>
    ''' Codes below 146 and above 185 are looked up by the Relays enum name, as "RelayCode_" plus
    ''' the name. Codes 146 to 185 map to "RelayCode_AS_RELAY_n" with n = code - 145, so 146 gives 1
    ''' and 185 gives 40. If a code has no enum member, ToString returns its number instead.
    ''' </summary>
    Protected Overridable Function GetRelayLanguageString(ByVal RelayCode As Integer) As String
        Dim relay_name As Belrirel.modConsts.Relays 'Is used also in case of controller type 2.8
        If RelayCode < 146 Then
            relay_name = RelayCode
            Return m_objRelaysLanguage.Item("RelayCode_" & relay_name.ToString)
        Else
            If RelayCode <= 185 Then
                Return Me.m_objRelaysLanguage.Item("RelayCode_AS_RELAY_" & (RelayCode - 146 + 1))
            ElseIf RelayCode > 185 Then
                relay_name = RelayCode
                Return m_objRelaysLanguage.Item("RelayCode_" & relay_name.ToString)
            End If
        End If
    End Function

    ''' <summary>
    ''' The relay language strings, rebuilt by SetLanguageForDevices and read by
    ''' GetRelayLanguageString.
    ''' </summary>
    Private m_objRelaysLanguage As MyCol
    ''' <summary>
    ''' Disposes the previous collection, then makes a new one for the current language index. It
    ''' copies every language entry whose key contains "RelayCode_", keeping the same key. The
    ''' language control is indexed from 1 to Count.
    ''' </summary>
    Protected Overrides Sub SetLanguageForDevices(ByVal DevicesList As List(Of List(Of String)), ByVal ZonesList As List(Of List(Of String)))
        Utilities.DisposeObject(m_objRelaysLanguage)
        m_objRelaysLanguage = New MyCol(config_set.global_set.languageIndex)
        m_objRelaysLanguage.RemoveAll()

        'add here code to get the relay string from the language DB
        For i As Integer = 1 To m_objLanguageControl.Count()
            If m_objLanguageControl.GetKey(i).Contains("RelayCode_") Then m_objRelaysLanguage.Add(m_objLanguageControl(i), m_objLanguageControl.GetKey(i))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Builds the menu only when the major version is above 0, passing the type, the version as
    ''' major, minor and revision, and the vent mode name. Revisions below 5 lose both CO2 menus,
    ''' under CONTROL and under HISTORY, so revision 4 hides them and 5 shows them. Collectable
    ''' tables are set only after the menu is built. Any exception returns False.
    ''' </summary>
    Public Overrides Function BuildMenu() As Boolean
        Dim menuBuilt As Boolean = False

        Try
            If m_intControllerVerMajor > 0 Then
                m_objControllerMenus = New clsControllerMenu(m_strControlTypeLanguageFile)
                menuBuilt = m_objControllerMenus.BuildMenu(Me.m_enumControllerType, {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, Me.m_enumVentMode.ToString())
                If menuBuilt Then
                    If (Me.ControllerInfo.ControllerVersionRevision < 5) Then
                        m_objControllerMenus.RemoveMenus(New Object() {New String() {"CONTROL", "CO2 Treatment"}, New String() {"HISTORY", "CO2"}})
                    End If

                    Me.SetAvailableTablesForCollect()
                End If
            End If

        Catch
            menuBuilt = False
        End Try

        Return menuBuilt

    End Function
    ''' <summary>
    ''' The old table has its handlers removed and is disposed before any new table is created, and
    ''' the related list is cleared. The menu name is compared in upper case; table keys must match
    ''' exactly. HISTORY hands the request to the history database manager and returns before the
    ''' general initialize, read and show steps.
    ''' </summary>
    Public Overrides Sub SetReferenceToRequestedControllerTable(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableLangaugeName As String, ByRef GridEventsRequest As List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Try
            If TableObj IsNot Nothing Then
                TableObj.Remove_Handler()
                Utilities.DisposeObject(TableObj)
            End If

            Me.ClearTableRelatedObjectsList()

            If RequestedTableKey = "Scale History" Then
                'To avoid dynamic list menus 
                MenuName = "HISTORY"
            End If

            ' These two values are kept for the history callbacks, which read them later instead
            ' of taking them as arguments.
            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName

            Select Case MenuName.ToUpper
                Case "CONTROL"
                    ControlMenuTables(RequestedTableKey)
                Case "DEVICE"
                    DeviceMenuTables(RequestedTableKey)
                Case "MANAGEMENT"
                    ManageMenuTables(RequestedTableKey)
                Case "SCALE"
                    ScaleMenuTables(RequestedTableKey)
                Case "HISTORY"
                    DirectCast(m_objTablesConfigurator, TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB
                    m_objHistoryDBManager.GetTable(RequestedTableKey, RequestedTableLangaugeName)
                    Exit Sub
                Case "TEST"
                    TestMenuTables(RequestedTableKey)
                Case "SERVICE"
                    ServiceMenuTables(RequestedTableKey)
                Case "INSTALLATION"
                    InstallMenuTables(RequestedTableKey)
            End Select
            ' The relay test opens its own window, and a table refused with a message (Static
            ' Pressure in inches of water) opens nothing: no table takes the screen.
            If TableObj Is Nothing Then
                g_frmMainForm.ClearSettingTablesTabPage()
                Exit Sub
            End If
            InitializeRequestedTableObject(TableObj, RequestedTableLangaugeName)

            TableObj.RegisterForGridEvents(GridEventsRequest)
            ' The alarm reset table gets the full language collection rather than the one set
            ' during initialization.
            If TypeOf TableObj Is AlarmReset Then
                TableObj.LangCollection = Language
            End If
            ' The table is prepared for display before its read starts.
            PrepareToShowTable()
            StartReadTableProcess()
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl2_82", "SetReferenceToRequestedControllerTable", m_intControllerNumber, 0, ex.ToString)
        End Try
    End Sub


#Region "Control Menu Table Creation"
    ''' <summary>
    ''' An unmatched key creates no table, and the caller then clears the settings page.
    ''' </summary>
    Private Sub ControlMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature Curve"
                TableObj = New Belrirel.TemperatureCurve
            Case "Min/Max Level"
                TableObj = New Belrirel.MinMaxLevel
                _TableRelatedObjectList.Add(New Belrirel.MinMaxLevelDay)
                _TableRelatedObjectList.Add(New Belrirel.MinMaxLevelByTime)
                _TableRelatedObjectList.Add(New Belrirel.MinMaxLevelWeight)
            Case "Humidity Treatment"
                TableObj = New Belrirel.HumidityTreatment
                _TableRelatedObjectList.Add(New Belrirel.Setup)
            Case "Static Pressure"
                ' Static pressure cannot be edited in inches of water. The user gets a message and
                ' no table is created.
                If m_objTablesConfigurator.PressureUnit = PressureUnits.INWATER Then
                    MessageBox.Show(m_objLanguageControl("PPE_Pressure_Message"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    TableObj = New Belrirel.StaticPressure_Precision
                    _TableRelatedObjectList.Add(New Belrirel.PressureCardFailedFlag)
                    _TableRelatedObjectList.Add(New Belrirel.Setup)
                    _TableRelatedObjectList.Add(New Belrirel.ZeroPressure)
                End If

            Case "Natural Conditions"
                TableObj = New Belrirel.NaturalConditions
            Case "Natural Min. Vent"
                TableObj = New Belrirel.NaturalCurtain
            Case "Wind And Rain Program"
                TableObj = New Belrirel.WindProgram
            Case "Control Mode"
                TableObj = New Belrirel.ControlMode
                _TableRelatedObjectList.Add(New Belrirel.Setup)

                'must have MainScreen to construct check alarm frame in this table
            Case "System Parameters"
                TableObj = New Belrirel.SystemParameters
                _TableRelatedObjectList.Add(New Belrirel.FeedCon)
                _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                _TableRelatedObjectList.Add(New Belrirel.ScaleLayout)

            Case "CO2 Treatment"
                TableObj = New Belrirel.CO2Treatment

        End Select
    End Sub
#End Region

#Region "Device Menu Table Creation"
    ''' <summary>
    ''' Each device key creates its table and, where needed, the related tables it is initialized
    ''' with. Natural Curtains also sets the configurator caption before initialization, so that
    ''' table takes its caption from the language control.
    ''' </summary>
    Private Sub DeviceMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Level Of Ventilation"
                TableObj = New Belrirel.LevelsOfVentilation
                _TableRelatedObjectList.Add(New Belrirel.Sys_VentilationLevels)
                _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                _TableRelatedObjectList.Add(New Belrirel.RelayLayout)
                _TableRelatedObjectList.Add(New Belrirel.FanAirCapacity)
                _TableRelatedObjectList.Add(New Belrirel.HouseDimensions)

            Case "Variable Fan Level"
                TableObj = New Belrirel.SpeedFanLevels
                _TableRelatedObjectList.Add(New Belrirel.AnalogOutput)

                _TableRelatedObjectList.Add(New Belrirel.Sys_VentilationLevels)

                _TableRelatedObjectList.Add(New Belrirel.FanAirCapacity)

            Case "Curtain Levels"
                TableObj = New Belrirel.CurtainLevels
                _TableRelatedObjectList.Add(New Belrirel.Sys_VentilationLevels)

            Case "Cooling Pad"
                TableObj = New Belrirel.CoolPad
            Case "Foggers"
                TableObj = New Belrirel.Foggers
            Case "Stir Fans"
                TableObj = New Belrirel.StirFanProgram
            Case "Natural Curtains"
                TableObj = New Belrirel.NaturalCurtains

                'Change The Table Caption to work with the language control
                m_objTablesConfigurator.TableCaption = m_objLanguageControl.Item("Menu_2_71P")
            Case "Light"
                TableObj = New Belrirel.Light
                _TableRelatedObjectList.Add(New Belrirel.RelayLayout)
                _TableRelatedObjectList.Add(New Belrirel.AnalogOutput)

            Case "Water And Feed"
                TableObj = New Belrirel.WaterAndFeed
                _TableRelatedObjectList.Add(New Belrirel.RelayLayout)

            Case "Extra Systems"
                TableObj = New Belrirel.ExtraSystems
            Case "Emergency Setting"
                TableObj = New Belrirel.EmergencySetting
                _TableRelatedObjectList.Add(New Belrirel.SwitchCards)
                _TableRelatedObjectList.Add(New Belrirel.RelayLayout)
                _TableRelatedObjectList.Add(New Belrirel.Sys_EmergencySet)

        End Select
    End Sub
#End Region

#Region "Manage Menu Table Creation"
    ''' <summary>
    ''' Growth Day And Flock disables the main send button and hands it to the table.
    ''' </summary>
    Private Sub ManageMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey

            Case "Bird Inventory"
                TableObj = New Belrirel.BirdInventory
                _TableRelatedObjectList.Add(New Belrirel.HistoryMortality)
                _TableRelatedObjectList.Add(New Belrirel.GrowthDay)
            Case "Feed Inventory"
                TableObj = New Belrirel.FeedInventory
                _TableRelatedObjectList.Add(New Belrirel.WeekOfFlock)
                _TableRelatedObjectList.Add(New Belrirel.Sys_FeedInv)
                _TableRelatedObjectList.Add(New Belrirel.MainScreen)
                _TableRelatedObjectList.Add(New Belrirel.ScaleLayout)

            Case "Time And Date"
                TableObj = New Belrirel.Time
                _TableRelatedObjectList.Add(New Belrirel.WeekOfFlock)

            Case "Growth Day And Flock"
                TableObj = New Belrirel.GrowthDay
                _TableRelatedObjectList.Add(New Belrirel.FlockNum)
                _TableRelatedObjectList.Add(New Belrirel.NewFlock)

                g_frmMainForm.cmdSend.Enabled = False
                DirectCast(TableObj, Belrirel.GrowthDay).MainFormSendBtn(g_frmMainForm.cmdSend)

            Case "Alarm Setting"
                TableObj = New Belrirel.AlarmSetting
                _TableRelatedObjectList.Add(New Belrirel.Sys_Alarm_Setting)

            Case "Alarm Reset"
                TableObj = New AlarmReset

            Case "Password"
                TableObj = New Belrirel.Password
                ' The password table receives the current user's password level before it is
                ' initialized.
                DirectCast(TableObj, Belrirel.Password).CurrentUserPassword = PasswordLevel

            Case "Emergency Status"
                TableObj = New Belrirel.EmergencyStatus
                _TableRelatedObjectList.Add(New Belrirel.SwitchCards)

        End Select
    End Sub
#End Region

#Region "Scale Menu Table Creation"
    ''' <summary>
    ''' Bird Scale Setting is different from the other keys: the wrapper's factory builds the real
    ''' table, which replaces TableObj. The related list is replaced by that table's own related
    ''' objects instead of being added to.
    ''' </summary>
    Private Sub ScaleMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Scale Layout"
                TableObj = New Belrirel.ScaleLayout

            Case "General Setting"
                TableObj = New Belrirel.ScaleGeneralSetting
            Case "Bird Scale Setting"
                TableObj = New Belrirel.BirdScaleSetting
                TableObj = DirectCast(TableObj, Belrirel.cPlatinumTableFactoryWrapper).CreateTable(m_objTablesConfigurator)
                _TableRelatedObjectList = TableObj.RelatedObjects
            Case "Feed Bin Setting"
                TableObj = New Belrirel.FeedBinSetting
                ' The feed bin table takes its weight unit directly from the configurator.
                TableObj.WeightUnit = CType(m_objTablesConfigurator.WeightUnit, WeightUnits)


            Case "Bird Curve"
                TableObj = New Belrirel.BirdCurve
                _TableRelatedObjectList.Add(New Belrirel.ScaleReference)
                _TableRelatedObjectList.Add(New Belrirel.ScaleGeneralSetting)
                _TableRelatedObjectList.Add(New Belrirel.Time)
            Case "Feed Conversion"
                TableObj = New Belrirel.FeedConversion
                _TableRelatedObjectList.Add(New Belrirel.ScaleGeneralSetting)
                _TableRelatedObjectList.Add(New Belrirel.HistoryMortality)

                _TableRelatedObjectList.Add(New Belrirel.HistoryFeed)

            Case "Scale Test"
                TableObj = New Belrirel.ScaleTest
                _TableRelatedObjectList.Add(New Belrirel.ScaleLayout)

            Case "Scale Calibration"
                TableObj = New Belrirel.ScaleCalibration
                _TableRelatedObjectList.Add(New Belrirel.ScaleLayout)
                _TableRelatedObjectList.Add(New Belrirel.SiloConst)

            Case "Last 100 Weights"
                TableObj = New Belrirel.Last100Weights
                _TableRelatedObjectList.Add(New Belrirel.ScaleGeneralSetting)
                _TableRelatedObjectList.Add(New Belrirel.WeightPointer)
        End Select
    End Sub
#End Region

#Region "Scale History Menu Table Creation - Not Testable"
    ''' <summary>
    ''' Creates the index table for the history database browser. Any key other than alarms, events
    ''' or history view gets the day-history index with command 13. The table is initialized without
    ''' related tables.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)

        m_strHistoryTableRequestedKey = RequestedTableKey

        Select Case m_strHistoryTableRequestedKey
            Case "Alarms"
                _TableObj = New Belrirel.HistoryAlarmIndex
            Case "Table Of Events"
                _TableObj = New Belrirel.HistoryEventIndex
            Case "History View"
                _TableObj = New HistoryViewIndex
            ' Any other key falls back to the day history index, on this controller's growth day table
            ' (13; its 11 is the run time).
            Case Else
                _TableObj = New DayHistoryTablesIndex
                _TableObj.TableCmd = 13
        End Select
        _TableObj.InitializeTable(m_objTablesConfigurator, Nothing)
    End Sub
    ''' <summary>
    ''' Creates the history table for the key, adds any related tables to the current list, and
    ''' initializes it with the language name stored by SetReferenceToRequestedControllerTable. It
    ''' sets the controller table index and the log flag, then starts the read. An unmatched key
    ''' leaves _TableObj as the caller passed it.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Temperature"
                _TableObj = New Belrirel.NewHistoryTemperature
            Case "Humidity"
                _TableObj = New Belrirel.NewHistoryHumidity
            Case "CO2"
                _TableObj = New Belrirel.NewHistoryCO2
            Case "Water"
                _TableObj = New Belrirel.NewHistoryWater
                _TableRelatedObjectList.Add(New Belrirel.Time)
            Case "Feed"
                _TableObj = New Belrirel.NewHistoryFeed
                _TableRelatedObjectList.Add(New Belrirel.Time)
            Case "Mortality"
                _TableObj = New Belrirel.NewHistoryMortality
            Case "Heaters"
                _TableObj = New Belrirel.NewHistoryHeaters
            Case "Radiant Heaters"
                _TableObj = New Belrirel.NewHistoryRadiant
            Case "Digital Counters"
                _TableObj = New Belrirel.NewHistoryDigitalCounters

            Case "Scale History"
                _TableObj = New Belrirel.NewScaleHistory

                _TableRelatedObjectList.Add(New Belrirel.Scale2Male1Data)
                ' In two-scale mode, the second female and male scale data tables are added
                ' alongside the shared ones.
                If m_objTablesConfigurator.ScaleMode = ScaleMode.SCALE_MODE_TWO_SCALES Then
                    _TableRelatedObjectList.Add(New Belrirel.Female2ScaleData)
                    _TableRelatedObjectList.Add(New Belrirel.Male2ScaleData)
                End If
                _TableRelatedObjectList.Add(New Belrirel.CommonScaleData)

            Case "Alarms"
                _TableObj = New Belrirel.NewHistoryAlarm
            Case "Table Of Events"
                _TableObj = New Belrirel.NewHistoryEvent
            Case "History View"
                _TableObj = New Belrirel.NewHistoryView
                _TableRelatedObjectList.Add(New Belrirel.HistoryViewItemsDefinition)

            Case "History Setup"
                _TableObj = New Belrirel.HistoryViewItemsDefinition
                _TableRelatedObjectList.Add(New SolnoLio.HistoryViewIndex)

        End Select
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
        ' The controller table index and LogReadHistory are set before the read starts.
        DirectCast(_TableObj, SolnoLio.cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        DirectCast(_TableObj, SolnoLio.cHistoryTable).LogReadHistory = m_boolLogReadHistory
        DirectCast(_TableObj, SolnoLio.cHistoryTable).StartReadProcess()

        PrepareToShowTable()

    End Sub
#End Region
#Region "Test Menu Table Creation"
    ''' <summary>
    ''' Switches And Relays opens the relay test window without the extension and without tabs, and
    ''' leaves TableObj Nothing.
    ''' </summary>
    Private Sub TestMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Switches And Relays"
                LoadRelayTest(False, False)

            Case "Analog Sensors"
                TableObj = New Belrirel.AnalogSensorsTest
                _TableRelatedObjectList.Add(New Belrirel.PlugAndPlay)

            Case "Digital Sensors"
                TableObj = New Belrirel.DigitalSensorsTest

            Case "Static Pressure"
                TableObj = New Belrirel.PressureTest

            Case "Hardware Checklist"
                TableObj = New Belrirel.InputChannel
                _TableRelatedObjectList.Add(New Belrirel.PlugAndPlay)
                _TableRelatedObjectList.Add(New Belrirel.PressureTest)
                _TableRelatedObjectList.Add(New Belrirel.PressureCardFailedFlag)
                _TableRelatedObjectList.Add(New Belrirel.RelayCards)
                _TableRelatedObjectList.Add(New Belrirel.SwitchCards)

            Case "Version"
                TableObj = New Belrirel.VersionsDisplay
                _TableRelatedObjectList.Add(New Belrirel.LpcVersion)
                ' The version table is built with this controller type, the communication assembly
                ' and the byte order.
                _TableRelatedObjectList.Add(New SolnoLio.Version(DalnoMex.ControllerType.PP2_83, Me.m_objCommincationMessageAssembly, IsBigEndian))
                _TableRelatedObjectList.Add(New Belrirel.DayRunTime)
                _TableRelatedObjectList.Add(New Belrirel.MinuteRunTime)
                _TableRelatedObjectList.Add(New Belrirel.SwitchCards)

        End Select
    End Sub
#End Region

#Region "Service Menu Table Creation"
    Private Sub ServiceMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature Calibration"
                TableObj = New Belrirel.TempCalibration
                _TableRelatedObjectList.Add(New Belrirel.MainScreen)

            Case "Humidity Calibration"
                TableObj = New Belrirel.HumidityCalibration
                _TableRelatedObjectList.Add(New Belrirel.AnalogSensors)
                _TableRelatedObjectList.Add(New Belrirel.ServiceHumidity)

            Case "Water Calibration"
                TableObj = New Belrirel.WaterCalibration

            Case "Feed Calibration"
                TableObj = New Belrirel.FeedCalibration

            Case "Wind Dir. Calibration"
                TableObj = New Belrirel.WindDirCalibration
                _TableRelatedObjectList.Add(New Belrirel.WeatherOut)

            Case "Nipple Flushing"
                TableObj = New Belrirel.NippleFlush

            Case "Set Plug Interface"
                TableObj = New Belrirel.GoldPlug

            Case "Curtain Calibration"
                TableObj = New Belrirel.CurtainCalibration

        End Select
    End Sub
#End Region

#Region "Installation Menu Table Creation"
    Private Sub InstallMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Setup"
                TableObj = New Belrirel.Setup
                _TableRelatedObjectList.Add(New Belrirel.PressureCardFailedFlag)
            Case "Relay Layout"
                TableObj = New Belrirel.RelayLayout
                _TableRelatedObjectList.Add(New Belrirel.SwitchCards)
                _TableRelatedObjectList.Add(New Belrirel.Setup)

            Case "Analog Sensors Card 1"
                TableObj = New Belrirel.AnalogSensors
                _TableRelatedObjectList.Add(New Belrirel.PlugAndPlay)
                ' Both analog sensor cards use the same table class, set apart only by CardNumber.
                DirectCast(TableObj, Belrirel.AnalogSensors).CardNumber = 1

            Case "Analog Sensors Card 2"
                TableObj = New Belrirel.AnalogSensors
                _TableRelatedObjectList.Add(New Belrirel.PlugAndPlay)
                DirectCast(TableObj, Belrirel.AnalogSensors).CardNumber = 2

            Case "Digital Sensors"
                TableObj = New Belrirel.DigitalSensors
            Case "Analog Output"
                TableObj = New Belrirel.AnalogOutput
            Case "Curtain Setup"
                TableObj = New Belrirel.CurtainSetup
            Case "Temp Definition"
                TableObj = New Belrirel.TempDefinition
            Case "Fans Air Capacity"
                TableObj = New Belrirel.FanAirCapacity

            Case "House Dimensions"
                TableObj = New Belrirel.HouseDimensions
                ' The house dimensions table is given the main form.
                DirectCast(TableObj, Belrirel.HouseDimensions).SetForm = My.Forms.mfrmMain
            Case "Communication"
                TableObj = New Belrirel.Serial
        End Select
    End Sub
#End Region

#Region "Transmit to Other Controller"

    ''' <summary>
    ''' Starts at NONE. A setup table gives TRANSMIT_ALL_BUT_SETUP and a relay table gives
    ''' TRANSMIT_ALL_BUT_RELAYS; a table in both lists goes back to NONE. For example, ControlMode
    ''' gives TRANSMIT_ALL_BUT_SETUP and Light gives TRANSMIT_ALL_BUT_RELAYS.
    ''' </summary>
    Public Overrides Function ValidTOTransmitTableToOtherController(ByVal table As SolnoLio.cTable) As DalnoMex.SendToAllOptions
        Dim ReturnedValue As SendToAllOptions = SendToAllOptions.NONE 'i.e., can not transmit the requested table to all the controllers
        If TableWithSetup(table) Then ReturnedValue = SendToAllOptions.TRANSMIT_ALL_BUT_SETUP 'i.e., can not transmit the requested table to all the controllers except the table setup
        If TableWithRelays(table) Then ReturnedValue = IIf(ReturnedValue = SendToAllOptions.TRANSMIT_ALL_BUT_SETUP, SendToAllOptions.NONE, SendToAllOptions.TRANSMIT_ALL_BUT_RELAYS) 'i.e., can not transmit the requested table to all the controllers or to an pther controller which have the same cold/hot relays mapping

        Return ReturnedValue
    End Function
    ''' <summary>
    ''' Matches the bare class name against the five relay-dependent tables.
    ''' </summary>
    Protected Overrides Function TableWithRelays(ByVal table As SolnoLio.cTable) As Boolean
        Dim ReturnedValue As Boolean = False
        Dim TableWithRelaysList As New List(Of String)(New String() {"Light", "WaterAndFeed", "EmergencySetting", "FanAirCapacity", "TempDefinition"})
        ' Table names come from ToString with the "Belrirel." prefix removed, so list entries
        ' must be bare class names.
        Dim tableName As String = (table.ToString.Replace("Belrirel.", ""))
        If TableWithRelaysList.Contains(tableName) Then ReturnedValue = True

        Return ReturnedValue
    End Function
    ''' <summary>
    ''' Only ControlMode counts as a table that carries setup data.
    ''' </summary>
    Protected Overrides Function TableWithSetup(ByVal table As SolnoLio.cTable) As Boolean
        Dim ReturnedValue As Boolean = False
        Dim TableWithSetupList As New List(Of String)(New String() {"ControlMode"})
        Dim tableName As String = (table.ToString.Replace("Belrirel.", ""))
        If TableWithSetupList.Contains(tableName) Then ReturnedValue = True

        Return ReturnedValue
    End Function

#End Region

    ''' <summary>
    ''' After a table is edited, this copies its values back according to the table type. Each table
    ''' fills the list by position, so the indices read here have to match that table's order. A
    ''' Setup edit also reinitializes the main screen data, because units, weather stations and the
    ''' pressure card flag change how readings are shown.
    ''' </summary>
    Public Overrides Sub UpdateVariables()
        If TypeOf TableObj Is Belrirel.RelayLayout Then
            ' The relay layout table writes straight into _RelaysLayout, so relay counts and
            ' vision states use the new layout on the next cycle.
            DirectCast(TableObj, Belrirel.RelayLayout).UpdateRelayArray(Me._RelaysLayout)

        ElseIf TypeOf TableObj Is Belrirel.Setup Then
            Dim ComunicationArray As New List(Of Object)
            DirectCast(TableObj, Belrirel.Setup).UpdateVariables(ComunicationArray)
            ' Setup's positions are the temperature, weight, pressure, capacity, speed and length
            ' units, then the weather station count, the growing zone and the pressure card flag.
            m_objTablesConfigurator.TemperatureUnit = ComunicationArray(0)
            m_objTablesConfigurator.WeightUnit = ComunicationArray(1)
            m_objTablesConfigurator.PressureUnit = ComunicationArray(2)
            m_objTablesConfigurator.CapacityUnit = ComunicationArray(3)
            m_objTablesConfigurator.SpeedUnit = ComunicationArray(4)
            m_objTablesConfigurator.LengthUnit = ComunicationArray(5)
            _NOFWeatherStation = ComunicationArray(6)
            m_objTablesConfigurator.GrowingZone = ComunicationArray(7)
            m_objTablesConfigurator.PressureCardFailed = ComunicationArray(8)
            InitMainScreenTableData()
        ElseIf TypeOf TableObj Is Belrirel.ControlMode Then
            Dim ComunicationArray As New List(Of Object)
            DirectCast(TableObj, Belrirel.ControlMode).UpdateVariables(ComunicationArray)
            m_enumEmptyHouse = ComunicationArray(0)
            m_objTablesConfigurator.LevelControl = ComunicationArray(1)
        ElseIf TypeOf TableObj Is Belrirel.GrowthDay Then
            Dim ComunicationArray As New List(Of Object)
            DirectCast(TableObj, Belrirel.GrowthDay).UpdateVariables(ComunicationArray)
            m_objTablesConfigurator.GrowthDay = ComunicationArray(0)
            m_intGrowthDay = ComunicationArray(0)

        ElseIf TypeOf TableObj Is Belrirel.SystemParameters Then
            Dim ComunicationArray As New List(Of Object)
            DirectCast(TableObj, Belrirel.SystemParameters).UpdateVariables(ComunicationArray)
            m_objTablesConfigurator.FeedInventory(0) = ComunicationArray(0)
            m_objTablesConfigurator.FeedInventory(1) = ComunicationArray(1)
        ElseIf IsScaleSettingTableInclude(TableObj) Then
            ' The value left in ScaleMode after the table's call is stored as the configurator's
            ' scale mode.
            Dim ScaleMode As Byte
            TableObj.UpdateVariables(ScaleMode)
            m_objTablesConfigurator.ScaleMode = ScaleMode
        End If
    End Sub
    ''' <summary>
    ''' Strips the assembly prefix from the table name and checks it against the six tables that
    ''' carry the scale mode.
    ''' </summary>
    Private Function IsScaleSettingTableInclude(ByVal table As Object) As Boolean
        Dim ListOfTablesWithScaleMode As New List(Of String)(New String() {"ScaleGeneralSetting", "BirdScaleSetting", "BirdCurve", "ScaleHistory", "FeedConversion", "Last100Weights"})
        Dim tableName As String = table.ToString.Replace("Belrirel.", "")

        If (ListOfTablesWithScaleMode.Contains(tableName)) Then
            Return True
        End If
        Return False
    End Function

    Public Overrides Sub UpdateRelays(Optional ByVal WithCurrentSense As Boolean = False)
        Dim SwitchID As Integer
        Dim RelayInCardID As Integer
        Dim RelayLine As Integer
        Dim ImageIndex As Integer
        Dim LineIndex As Integer
        Dim GroupBoxIndex As Integer = 0
        Dim CardLabel As String = ""
        Dim RelayStatusByCard_Off As String = ""
        Dim RelayStatusByCard_Auto As String = ""

        Try
            Dim PB As PictureBox
            Dim CS_StartValue As Integer
            Dim CS_FinishValue As Integer

            If Not read_relay_extension Then

                RelayLine = 1
                CS_StartValue = 1
                CS_FinishValue = 8


            Else
                RelayLine = 41
                CS_StartValue = 9
                CS_FinishValue = 16

            End If


            LineIndex = 1
            ImageIndex = 1
            For SwitchID = CS_StartValue To CS_FinishValue



                ' Two cards share one group box: cards 1 and 2 use GroupBox1, 3 and 4 use
                ' GroupBox2, and so on until 7 and 8, which use GroupBox4.
                If ImageIndex Mod 2 = 0 Then
                    GroupBoxIndex = ImageIndex \ 2
                Else
                    GroupBoxIndex = (ImageIndex \ 2) + 1
                End If

                ' The three label strings written to the form in the next steps are filled in by
                ' this call.
                CType(g_objRelaysTest, Belrirel.RelaysTest).SetCardLabels(SwitchID, CardLabel, RelayStatusByCard_Off, RelayStatusByCard_Auto)


                If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("lblOn" & ImageIndex).Text = CardLabel

                If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("lblOff" & ImageIndex).Text = RelayStatusByCard_Off

                If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("lblAuto" & ImageIndex).Text = RelayStatusByCard_Auto

                For RelayInCardID = 1 To 5

                    If m_frmRelaysTestLayout IsNot Nothing Then m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("lblName" & LineIndex).Text = CType(g_objRelaysTest, Belrirel.RelaysTest).RelayName(RelayLine)

                    If m_frmRelaysTestLayout IsNot Nothing Then
                        CType(g_objRelaysTest, Belrirel.RelaysTest).SetRelayLabels(RelayLine, SwitchID, m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("lblRelayDown" & LineIndex), m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("lblRelayUp" & LineIndex))
                    End If


                    ' Every use of PB is guarded by the form check. No throwaway PictureBox is made
                    ' a tick: each made a new Bitmap that was left to the finalizer.
                    PB = Nothing
                    If m_frmRelaysTestLayout IsNot Nothing Then PB = m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("PB" & LineIndex)
                    ' An image value of 0 hides the picture. Any other value selects image list
                    ' entry value - 1, so 3 shows Images(2).
                    If CType(g_objRelaysTest, Belrirel.RelaysTest).RelayImage(RelayLine, SwitchID) = 0 Then
                        If m_frmRelaysTestLayout IsNot Nothing Then PB.Visible = False 'No relays exists
                    Else
                        If m_frmRelaysTestLayout IsNot Nothing Then PB.Visible = True
                        If m_frmRelaysTestLayout IsNot Nothing Then frmRelays.SetImage(PB, CType(m_frmRelaysTestLayout, frmRelays).ImgListRelay.Images(CType(g_objRelaysTest, Belrirel.RelaysTest).RelayImage(RelayLine, SwitchID) - 1))
                    End If


                    PB = Nothing
                    If m_frmRelaysTestLayout IsNot Nothing Then PB = m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & GroupBoxIndex).Controls("Light" & LineIndex)
                    ' The light image uses the light value directly as a 0-based image index.
                    If m_frmRelaysTestLayout IsNot Nothing Then frmRelays.SetImage(PB, CType(m_frmRelaysTestLayout, frmRelays).ImgListLight.Images(CType(g_objRelaysTest, Belrirel.RelaysTest).RelayLight(RelayLine)))



                    RelayLine += 1
                    LineIndex += 1

                Next
                ' The emergency label is shown for emergency cards and hidden for all other cards.
                If (g_objRelaysTest.SwitchCardType(SwitchID) = RelayCardType.EMERGENCY) Then
                    If Not m_frmRelaysTestLayout Is Nothing Then
                        m_frmRelaysTestLayout.ShowHideEmergencyLable(SwitchID, True)
                    End If

                Else
                    If g_objRelaysTest.SwitchCardType(SwitchID) <> RelayCardType.EMERGENCY Then
                        If Not m_frmRelaysTestLayout Is Nothing Then
                            m_frmRelaysTestLayout.ShowHideEmergencyLable(SwitchID, False)
                        End If
                    End If
                End If

                ImageIndex += 1

            Next
        Catch ex As Exception
        End Try
        _RelayTestStatus = DalnoMex.RelayTestStaus.LoadedAndNotTransmitted
    End Sub

#Region "Read flock number from controller - used while checking the difference between controller flock and computer saved flock in history DB"
    ''' <summary>
    ''' If the read fails, the previously stored FlockNumber is returned unchanged.
    ''' </summary>
    Public Overrides Function ReadFlocknumberFromController() As Integer
        Dim TblFlocknumber As New Belrirel.FlockNum
        TblFlocknumber.InitializeTable(m_objTablesConfigurator, Nothing)
        Dim BlnProccessSuccess As Boolean = True
        BlnProccessSuccess = TblFlocknumber.ReadData(m_intControllerNumber)
        If BlnProccessSuccess Then
            TblFlocknumber.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
            Me.FlockNumber = TblFlocknumber.FlockNumber
        End If

        Return Me.FlockNumber
    End Function
#End Region

    ''' <summary>
    ''' If the read fails, the configurator's existing scale mode is returned unchanged.
    ''' </summary>
    Public Overrides Function ReadScaleModeFromController() As DalnoMex.ScaleMode
        Dim bBlnProcessSuccess As Boolean = True
        Dim TblScaleGeneralSetting As New Belrirel.ScaleGeneralSetting
        TblScaleGeneralSetting.InitializeTable(m_objTablesConfigurator, Nothing)

        bBlnProcessSuccess = TblScaleGeneralSetting.ReadData(m_intControllerNumber)
        If bBlnProcessSuccess Then
            TblScaleGeneralSetting.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
            m_objTablesConfigurator.ScaleMode = TblScaleGeneralSetting.ScaleMode
        End If

        Return m_objTablesConfigurator.ScaleMode
    End Function


#Region "Update Vision"
    ''' <summary>
    ''' Resets the vision items, then copies main-screen values into them, using the given defaults.
    ''' It then sets relay group states and light states, raises the error flag when the global
    ''' alarm is set, and writes the data file. Everything is inside one Try that swallows
    ''' exceptions, so a failure before the last step means the file is not written for this cycle.
    ''' </summary>
    Public Overrides Sub UpdateVision()
        Try
            g_objVision.Init_Items_Values()

            'analog input
            UpdateVisionParameterValue(VISION_ITEMS.AnalogInputReading1, MainScreenParametersKeys.PressureChannel21_22, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.AnalogInputReading2, MainScreenParametersKeys.SpareAnalogInputChannel23, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.AnalogInputReading3, MainScreenParametersKeys.SpareAnalogInputChannel24, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.AnalogInputReading4, MainScreenParametersKeys.SpareAnalogInputChannel25, "0.0")

            UpdateVisionParameterValue(VISION_ITEMS.OtherAnalogReading2, MainScreenParametersKeys.MistFogCoolingLPC, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherAnalogReading1, MainScreenParametersKeys.FeedSupply, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherAnalogReading3, MainScreenParametersKeys.AverageWeight, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherAnalogReading5, MainScreenParametersKeys.Feed1Inventory, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherAnalogReading6, MainScreenParametersKeys.Feed2Inventory, "0.0")

            UpdateVisionParameterValue(VISION_ITEMS.HouseStatus, MainScreenParametersKeys.AvgTemperature, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OutsideTemperature, MainScreenParametersKeys.OutsideTemperatureDisplay, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.SensorsHumidity1, MainScreenParametersKeys.AverageHumidity, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.SensorsHumidity2, MainScreenParametersKeys.AverageHumidity1, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.SensorsCurtainPressure1, MainScreenParametersKeys.CurtainsCurvePressure1, "0")
            UpdateVisionParameterValue(VISION_ITEMS.WindChill, MainScreenParametersKeys.WindChildTemperature, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.HouseReferenceTemperature, MainScreenParametersKeys.ReferenceTemperature, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherPressureReference, MainScreenParametersKeys.PressureReference, "0.0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherWindDirection, MainScreenParametersKeys.WindDirection, "0")
            UpdateVisionParameterValue(VISION_ITEMS.OtherWindSpeed, MainScreenParametersKeys.WindSpeed, "0.0")

            ' These three flags are zeroed first, because UpdateVisionRelaysStatus sets them to 1
            ' only when a relay in the matching group is in the layout.
            g_objVision(VISION_ITEMS.StirFanProgram) = CStr(0)
            g_objVision(VISION_ITEMS.CO2Heat) = CStr(0)
            g_objVision(VISION_ITEMS.PadCooling) = CStr(0)

            UpdateVisionRelaysStatus(VISION_ITEMS.VentilationStatus, Belrirel.modConsts.Relays.HEAT1, Belrirel.modConsts.Relays.HEAT8, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.StirFanProgram, Belrirel.modConsts.Relays.RADIANT1LOW, Belrirel.modConsts.Relays.RADIANT8LOW, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.Fan1, Belrirel.modConsts.Relays.TUN_FAN1, Belrirel.modConsts.Relays.TUN_FAN16, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.Fan21, Belrirel.modConsts.Relays.EXH_FAN1, Belrirel.modConsts.Relays.EXH_FAN16, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.PadCooling, Belrirel.modConsts.Relays.STIRFAN11, Belrirel.modConsts.Relays.STIRFAN16, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.Tunnel1, Belrirel.modConsts.Relays.FOGGER1, Belrirel.modConsts.Relays.FOGGER4, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.Natural1, Belrirel.modConsts.Relays.COOL_PAD1, Belrirel.modConsts.Relays.COOL_PAD2, True)
            UpdateVisionRelaysStatus(VISION_ITEMS.Natural3, Belrirel.modConsts.Relays.COOL_PAD3, Belrirel.modConsts.Relays.COOL_PAD4, True)

            UpdateVisionLightsStatus()

            If m_objControllerAlarms.Global_Alarm_Status = Alarm_Status.ALARM Then
                g_objVision(VISION_ITEMS.ErrorExists) = CStr(1)
            End If


            g_objVision.UpdateDataFile()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes one vision item per relay code, starting at the given item. The item index moves
    ''' forward for every code, including codes not in the layout, so each position stays tied to
    ''' its code and absent relays keep whatever value they had. For example, TUN_FAN1 to TUN_FAN16
    ''' fill Fan1 and the fifteen items after it.
    ''' </summary>
    Protected Sub UpdateVisionRelaysStatus(ByVal vision_item_start_index As VISION_ITEMS, ByVal from_relay As Belrirel.modConsts.Relays, ByVal to_relays As Belrirel.modConsts.Relays, Optional ByVal add_index As Boolean = True)
        Dim relay_index As Integer
        Dim index As Integer = vision_item_start_index

        Try
            For i As Belrirel.modConsts.Relays = from_relay To to_relays
                relay_index = relay_exist(i)
                If relay_index > -1 Then
                    If vision_item_start_index = VISION_ITEMS.StirFanProgram Then
                        g_objVision(VISION_ITEMS.StirFanProgram) = CStr(1)
                        g_objVision(VISION_ITEMS.CO2Heat) = CStr(1)
                    End If
                    If vision_item_start_index = VISION_ITEMS.PadCooling Then
                        g_objVision(VISION_ITEMS.PadCooling) = CStr(1)
                    End If

                    g_objVision(index) = CStr(0)
                    If m_objMainScreen.RelayStatusOn(relay_index) Then
                        g_objVision(index) = CStr(1)
                    End If
                End If
                index += 1
            Next

        Catch ex As Exception
            Utilities.WriteErrorToFile("2.83 Controller", "update_vision_heaters", m_intControllerNumber, 0, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each light item starts as "off". If the relay is in the layout and on, the item becomes the
    ''' light level. When the light's dimmer output is not configured, it becomes "1" instead.
    ''' </summary>
    Protected Sub UpdateVisionLightsStatus()
        Dim LightRelay() As Belrirel.modConsts.Relays = New Belrirel.modConsts.Relays() {Belrirel.modConsts.Relays.LIGHT1, Belrirel.modConsts.Relays.LIGHT2}
        Dim LightDimmer() As Belrirel.LightDimmer = New Belrirel.LightDimmer() {Belrirel.LightDimmer.AnalogOutput6, Belrirel.LightDimmer.AnalogOutput7}
        Dim VisionIndex As VISION_ITEMS = VISION_ITEMS.Light1OnOffFlag
        Dim relay_index As Integer
        For i As Int32 = 0 To LightRelay.Length - 1
            g_objVision(VisionIndex + i) = "off"

            relay_index = relay_exist(LightRelay(i))
            If relay_index > -1 Then
                If CBool(m_objMainScreen.RelayStatusOn(relay_index)) Then
                    g_objVision(VisionIndex + i) = CStr(m_objMainScreen.MainScreen.Light(i))
                    If m_arrayObjAnalogOutput.Contains(LightDimmer(i)) = False Then
                        g_objVision(VisionIndex + i) = CStr(1)
                    End If
                End If
            End If
        Next
    End Sub
#End Region

#Region "Temperature Reminder"
    ''' <summary>
    ''' Returns a new temperature reminder table with the same command value, 70, that ReceiveOnce
    ''' uses. It is not initialized here.
    ''' </summary>
    Public Overrides Function GetTempReminderTable() As SolnoLio.cPlatinumTable
        Dim objTempReminder As TempReminder
        objTempReminder = New TempReminder

        objTempReminder.TableCmd = 70
        Return objTempReminder
    End Function
#End Region

#Region "Relay Test"
    ''' <summary>
    ''' If the extension is requested but not present, the user gets a message and the method
    ''' returns before any table or form is created. Otherwise it builds a RelaysTest with switch
    ''' cards, main screen and relay layout as related tables, closes any previous relay form, and
    ''' opens a new one with the title for main relays or extension. It then marks the test as
    ''' loaded but not transmitted and starts the relays timer.
    ''' </summary>
    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
        read_relay_extension = show_relay_extension

        If show_relay_extension Then
            If Not Me._RelayExtensionExist Then
                MessageBox.Show(m_objLanguageControl.Item("ExtensionBoxMsg"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        End If

        Me.ClearTableRelatedObjectsList()
        g_objRelaysTest = New Belrirel.RelaysTest
        _TableRelatedObjectList.Add(New Belrirel.SwitchCards)
        _TableRelatedObjectList.Add(New Belrirel.MainScreen)
        _TableRelatedObjectList.Add(New Belrirel.RelayLayout)
        Me.InitiateRelatedTable()
        g_objRelaysTest.InitializeTable(m_objTablesConfigurator, Me._TableRelatedObjectList)
        Me.CloseRelayTestForm()
        m_frmRelaysTestLayout = New frmRelays

        If show_relay_extension Then
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form1")
        Else
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form0")
        End If
        m_frmRelaysTestLayout.load_tabs = load_tab
        Me._RelayTestStatus = DalnoMex.RelayTestStaus.LoadedAndNotTransmitted
        ApplicationTimersClassObj.relaysTableTimer.Start()
    End Sub
#End Region

#Region "Check Password"

    ''' <summary>
    ''' Check The Password Level
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CheckPassword()
        ' AskUserForPWD ends True only when the master password read from the controller is not 0.
        ' A failed read or an exception leaves it False.
        AskUserForPWD = False

        password = New Belrirel.Password
        password.InitializeTable(m_objTablesConfigurator, Nothing)

        Try
            Dim userIndex As Integer
            Dim blnProcessSuccess As Boolean = password.ReadData(m_intControllerNumber)

            If blnProcessSuccess Then
                password.CopyData(DalnoMex.DataDirection.FROM_RAW_DATA_TO_TABLE)
                ' control_pass holds the master password at index 0, the five user passwords at 1
                ' to 5, and the visitor password at 6.
                control_pass(0) = password.MasterPassword

                For userIndex = 1 To 5
                    control_pass(userIndex) = password.UserPassword(userIndex)
                Next userIndex
                control_pass(6) = password.VisitorPassword


                If password.MasterPassword <> 0 Then

                    Utilities.WriteLoggerFile("cControl2_82", "CheckPassword", 0, 0, " password.MasterPassword <> 0 -> return status CHECK_PASSWORD", 0)
                    AskUserForPWD = True
                Else
                    Utilities.WriteLoggerFile("cControl2_82", "CheckPassword", 0, 0, " password.MasterPassword = 0 -> return status SEARCH_BARN_DONE_OK", 0)
                End If
            Else

                Utilities.WriteLoggerFile("cControl2_82", "CheckPassword", 0, 0, " FAILED to read PWD Data -> return status SEARCH_BARN_DONE_FAILED", 0)

            End If
        Catch ex As Exception
            Utilities.WriteLoggerFile("cControl2_82", "CheckPassword", 0, 0, " FAILED to read PWD Data -> return status SEARCH_BARN_DONE_FAILED", 0)
        End Try
    End Sub

#End Region

#Region "History Collection"
    ''' <summary>
    ''' Adds the selected history tables to the list in a fixed order. Each one then gets a new
    ''' related list, with related tables chosen by table name, and is initiated and initialized
    ''' with its name set on the configurator. Any exception is rethrown as a new Exception carrying
    ''' the original's full text.
    ''' </summary>
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal ClearRelayted As Boolean)
        Dim tableName As String
        Dim femaleBirdData As Boolean

        Try
            Me.ClearTableRelatedObjectsList()
            m_objListCollectTables.Clear()
            If IsTableSelectForCollect("Temperature") Then AddCollectTableToCollectList(ListCollectTables, "Temperature", New Belrirel.NewHistoryTemperature)
            If IsTableSelectForCollect("Humidity") Then AddCollectTableToCollectList(ListCollectTables, "Humidity", New Belrirel.NewHistoryHumidity)
            If IsTableSelectForCollect("CO2") Then AddCollectTableToCollectList(ListCollectTables, "CO2", New Belrirel.NewHistoryCO2)
            If IsTableSelectForCollect("Water") Then AddCollectTableToCollectList(ListCollectTables, "Water", New Belrirel.NewHistoryWater)
            If IsTableSelectForCollect("Feed") Then AddCollectTableToCollectList(ListCollectTables, "Feed", New Belrirel.NewHistoryFeed)
            If IsTableSelectForCollect("Mortality") Then AddCollectTableToCollectList(ListCollectTables, "Mortality", New Belrirel.NewHistoryMortality)
            If IsTableSelectForCollect("Heaters") Then AddCollectTableToCollectList(ListCollectTables, "Heaters", New Belrirel.NewHistoryHeaters)
            If IsTableSelectForCollect("Radiant Heaters") Then AddCollectTableToCollectList(ListCollectTables, "Radiant Heaters", New Belrirel.NewHistoryRadiant)
            If IsTableSelectForCollect("Digital Counters") Then AddCollectTableToCollectList(ListCollectTables, "Digital Counters", New Belrirel.NewHistoryDigitalCounters)
            If IsTableSelectForCollect("Scale History") Then AddCollectTableToCollectList(ListCollectTables, "Scale History", New Belrirel.NewScaleHistory)

            If IsTableSelectForCollect("Alarms") Then AddCollectTableToCollectList(ListCollectTables, "Alarms", New Belrirel.NewHistoryAlarm)
            If IsTableSelectForCollect("Table Of Events") Then AddCollectTableToCollectList(ListCollectTables, "Table Of Events", New Belrirel.NewHistoryEvent)
            If IsTableSelectForCollect("History View") Then AddCollectTableToCollectList(ListCollectTables, "History View", New Belrirel.NewHistoryView)

            For index As Integer = 0 To ListCollectTables.Count - 1
                tableName = ListCollectTables(index).TableName
                ' A new list for each table keeps related tables from one collect table out of the
                ' next one's initialization.
                Me._TableRelatedObjectList = New List(Of Object)
                m_boolRelaytedTableAdded = False


                Select Case tableName
                    Case "History View"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(index).TableName, "HistoryViewItemsDefinition", New Belrirel.HistoryViewItemsDefinition)

                    Case "Water", "Feed"

                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(index).TableName, "Time", New Belrirel.Time)

                    Case "Scale History"

                        ' Scale2Male1Data goes straight into the list, and the added flag reflects
                        ' only the last AddRelaytedTableToCollectTable call, which is the
                        ' CommonScaleData one.
                        _TableRelatedObjectList.Add(New Belrirel.Scale2Male1Data)
                        femaleBirdData = (m_objTablesConfigurator.ScaleMode = ScaleMode.SCALE_MODE_TWO_SCALES)
                        If femaleBirdData Then
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(index).TableName, "Female2ScaleData", New Belrirel.Female2ScaleData)
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(index).TableName, "Male2ScaleData", New Belrirel.Male2ScaleData)
                        End If

                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(index).TableName, "CommonScaleData", New Belrirel.CommonScaleData)


                End Select

                If m_boolRelaytedTableAdded Then Me.InitiateRelatedTable()
                m_objTablesConfigurator.TableName = tableName
                ListCollectTables(index).InitializeTable(m_objTablesConfigurator, Me._TableRelatedObjectList)
            Next

            ' The shared related list is emptied once every collect table has been initialized.
            If _TableRelatedObjectList IsNot Nothing Then _TableRelatedObjectList.Clear()
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Builds the collect list for the tables selected for history collection.
    ''' </summary>
    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Dim ReturnList As New List(Of Object)
        Collect_CreateTablesObjects(ReturnList, False)
        Return ReturnList
    End Function
    ''' <summary>
    ''' This model has no non-history tables to collect, so the list is always empty.
    ''' </summary>
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)
        Return New List(Of Object)
    End Function
#End Region


    ''' <summary>
    ''' Checks the class name of the table now shown against the tables that have a setpoint screen.
    ''' The parameter is not used. For example, TemperatureCurve returns True and Time returns
    ''' False.
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        Dim aryTablesWithShowSetpointBtn() As String = New String() {"TemperatureCurve", "MinMaxLevel", "HumidityTreatment", "StaticPressure_Precision", "NaturalCurtain", "LevelsOfVentilation",
                                                                     "CurtainLevels", "CoolPad", "Foggers", "Light", "EmergencySetting", "FeedInventory", "AlarmSetting", "ScaleGeneralSetting", "NippleFlush", "StirFanProgram",
                                                                     "RelayLayout", "AnalogOutput", "CurtainSetup", "CO2Treatment"}
        Dim lstTablesWIthSetpointBtnList As List(Of String) = New List(Of String)
        lstTablesWIthSetpointBtnList.AddRange(aryTablesWithShowSetpointBtn)
        If lstTablesWIthSetpointBtnList.Contains(modGlobals.TableObj.GetType.Name) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns an empty name for every group id.
    ''' </summary>
    Public Overrides Function GetDeviceGroupName(ByVal GroupId As Byte) As String
        Return ""
    End Function

End Class
