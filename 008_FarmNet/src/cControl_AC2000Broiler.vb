' Drives one AC-family climate controller on top of the shared cController base. The family is
' broiler, breeder or pig, set through ControlType. Each AC2000_Broiler table object is used in
' the same order: InitializeTable with the shared m_objTablesConfigurator, ReadData for the
' controller number, then CopyData from controller to PC, and TransmitData when writing back.
' ReceiveOnce loads units, levels, limits and the relay layout into that configurator for later
' tables. The periodic main screen read fills the parameters manager and the grid. Menu requests,
' history collection and the relay test each pick table classes by firmware version and share
' _TableRelatedObjectList for related tables.
Imports DalnoMex
Imports SolnoLio
Imports Communication

''' <summary>
''' The menu dispatchers and both collect builders are Overridable, so a derived controller can swap
''' table classes without touching the main screen read or the relay and vision code below.
''' </summary>
Public Class cControl_AC2000Broiler
    Inherits cController
    Protected default_nof_sensors_rows As Short = 10
    Protected default_nof_status_rows As Short = 8
    Protected default_nof_relays_rows As Short = 3
    Protected Const ALARM_MAINSCREEN_INDEX As Byte = 0
    ''' <summary>
    ''' Created anew during each main screen read, but only when the global vision object exists and
    ''' reports a controller number. UpdateVision does nothing while this is still Nothing.
    ''' </summary>
    Protected oVision As AC2000_Broiler.Vision
    ''' <summary>
    ''' Replaced by ReadAlaramsFromController on every main screen read.
    ''' load_alarm_value_to_main_screen_array dereferences it, so the alarm read must succeed before
    ''' that call runs.
    ''' </summary>
    Protected m_objAlarms As NetAlarm
    Protected m_intControllerSubType As AC2000_Broiler.ACControllerSubType
    ''' <summary>
    ''' ReadControllerTime sets this to an empty string before each read, so a failed read leaves it
    ''' empty rather than holding the previous clock text.
    ''' </summary>
    Protected m_strControllerTime As String
    ''' <summary>
    ''' Product family derived from ControlType in its setter. It stays 0 until a listed controller
    ''' type is assigned. It selects the pig menu file, which per-animal collect tables are offered,
    ''' and the IsBreeder flag on history tables.
    ''' </summary>
    Protected m_enumACType As AC2000Type = 0

    ''' <summary>
    ''' One instance is created in the constructor and passed to every table this controller
    ''' initializes. It carries the AC-specific values written by ReceiveOnce,
    ''' InitiateTablePreferences and UpdateVariables: versions, sensor temperature limit, min/max
    ''' mode, family, and vent and tunnel levels.
    ''' </summary>
    Protected Class AC2000TablesPreferencesInitiatorObj
        Inherits SolnoLio.TablesPreferencesInitiator
        Public ControllerType As Short
        Public ControllerVersionMajor As Integer
        Public ControllerVersionMinor As Integer
        Public ControllerVersionRevision As Integer
        Public SensorTemperatureLimit As Integer
        Public MinMaxMode As Integer
        Public ACType As AC2000Type
        Public VentLevel As Integer
        Public TunnelLevel As Integer
        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub
    End Class

    ''' <summary>
    ''' Relay-code language rows keyed by their first column, such as AC_RelayCode7. Column 1 of
    ''' each row is the name used for the relay layout and the device group counts. Other columns
    ''' are picked by the global language index in GetRelayLanguageString.
    ''' </summary>
    Protected m_listACRelaysNames As New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Function codes of the installed relays, appended by LoadRelaysLayout.
    ''' InitControlerSpecailMembers turns each code into a name in _RelaysLayout.
    ''' </summary>
    Private m_listIntRelaysLayout As New List(Of Byte)
    ''' <summary>
    ''' Column 1 of every relay-code row, in the order SetLanguageForDevices met them.
    ''' GetMaxDevicesForGroup counts over this list, so it reflects the relay codes the language
    ''' data defines, not what is installed.
    ''' </summary>
    Protected m_listStrRelaysEnglishNames As New List(Of String)
    Private Enum ManagementTableBasedOnHistoryTable As Integer
        Mortaliry = 0
        PoultryCount = 1
        Eggs = 2
        AnimalCount = 3
    End Enum
    Public Overrides Property ControlType As DalnoMex.ControllerType
        Get
            Return m_enumControllerType
        End Get
        Set(value As DalnoMex.ControllerType)
            m_enumControllerType = value
            m_structControllerInfo.strControllerType = value.ToString()
            Select Case value
                Case ControllerType.AC_Breeder, ControllerType.AC_Breeder_6000, ControllerType.AC_Breeder_TH
                    m_enumACType = AC2000Type.BREEDER
                Case ControllerType.AC2000, ControllerType.AC_Pro_2, ControllerType.AC_Pro_2_Plus
                    m_enumACType = AC2000Type.BROILER
                Case ControllerType.AC_Pigs, ControllerType.AC_Pigs_2
                    m_enumACType = AC2000Type.PIG
            End Select
        End Set
    End Property

    Public ReadOnly Property ControllerTime As String
        Get
            Return m_strControllerTime
        End Get
    End Property
    Protected Overrides ReadOnly Property MainScreen As Object
        Get
            Return m_objMainScreen
        End Get
    End Property

    ''' <summary>
    ''' Save and load is enabled for this controller type. _RelaysLayout gets 28 slots (indexes 0 to
    ''' 27), which bounds how many relay names the layout code below can place. The configurator is
    ''' the AC subclass, so its extra fields are available to every table.
    ''' </summary>
    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
        m_boolSaveAndLoadEnabeld = True
        _RelaysLayout = New Object(27) {}
        m_objTablesConfigurator = New AC2000TablesPreferencesInitiatorObj(_objCommincationMessageAssembly)
    End Sub

    ''' <summary>
    ''' Maps each installed relay function code to column 1 of its language row. For example, code 7
    ''' looks up key AC_RelayCode7. A code with no row throws KeyNotFoundException. Index i must
    ''' stay below the 28 slots allocated in the constructor.
    ''' </summary>
    Public Overrides Sub InitControlerSpecailMembers()
        For i As Short = 0 To m_listIntRelaysLayout.Count - 1
            _RelaysLayout(i) = CType(m_listACRelaysNames("AC_RelayCode" & CStr(m_listIntRelaysLayout(i)))(1), Object)
        Next
    End Sub
    Public Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New AC2000_Broiler.MainScreen()
    End Sub

    ''' <summary>
    ''' Reads the main screen block, then the flock number, clock, alarms and optional vision data,
    ''' and writes display values into the parameters manager key by key before refreshing the grid.
    ''' A failed main screen or alarm read returns READ_ERROR. An exception during the first read
    ''' also returns READ_ERROR, while one after it returns READ_DISPLAY_ERROR. Both are logged to
    ''' the error file.
    ''' </summary>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates

        Dim data As Object
        Try       'read the main screen array of the controller
            If Not CType(m_objMainScreen, AC2000_Broiler.MainScreen).ReadData(m_intControllerNumber, 0) Then
                Return MainScreenTableReadProcessStates.READ_ERROR
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl-AC2Bro", "ReadMainScreen", ControlNumber, 0, ex.ToString, 0, False, "", False)
            Return MainScreenTableReadProcessStates.READ_ERROR
        End Try

        Try
            ' Flock number and clock are read before the display values, because the clock string
            ' is copied into the main screen object and into a parameter further down.
            ReadFlocknumberFromController()
            ReadControllerTime()
            ' The alarm read must succeed here, because load_alarm_value_to_main_screen_array
            ' below reads m_objAlarms.
            If (Not ReadAlaramsFromController()) Then
                Return MainScreenTableReadProcessStates.READ_ERROR
            End If

            'read vision values
            If (g_objVision IsNot Nothing) Then
                If (g_objVision.ReadControllerNumber <> Nothing) Then

                    ' A fresh Vision table is read on each pass. Its structure is what
                    ' UpdateVision later copies into the global vision object.
                    oVision = New AC2000_Broiler.Vision
                    oVision.InitializeTable(m_objTablesConfigurator)
                    If oVision.ReadData(m_intControllerNumber, 0) Then
                        oVision.CopyData(DalnoMex.DataDirection.FromControllerToPC)
                    End If
                End If
            End If


            ' The clock read above is stored on the main screen object before its CopyData, so the
            ' object holds the current time string.
            CType(m_objMainScreen, AC2000_Broiler.MainScreen).Time = m_strControllerTime

            If (modGlobals.config_set.comm_set.ReloadProtocolConfig) Then
                modGlobals.config_set.comm_set.ReloadProtocolConfig = False
            End If

            ' As with every table here, the l fields used below are read only after this
            ' controller-to-PC copy.
            CType(m_objMainScreen, AC2000_Broiler.MainScreen).CopyData(DalnoMex.DataDirection.FromControllerToPC)

            'set values for main screen to view 
            CType(m_objMainScreen, AC2000_Broiler.MainScreen).TemperatureUnit = TempUnit
            CType(m_objMainScreen, AC2000_Broiler.MainScreen).PressureUnit = PressureUnit
            CType(m_objMainScreen, AC2000_Broiler.MainScreen).WeightUnit = WeightUnit

            ' Runs before any value of this pass is written, so the alarm, growth day and
            ' measurement updates that follow are the ones left in the manager.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)
            load_alarm_value_to_main_screen_array()

            ' The growth day is also stored in the configurator. SetReferenceToHistoryCommand uses
            ' it as the current history table index.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.GROWTH_DAY, CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.growth_day, m_intControllerNumber)
            m_objTablesConfigurator.GrowthDay = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.growth_day
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CONTROLLER_TIME, m_strControllerTime, m_intControllerNumber)

            ' Temperature set points arrive in hundredths. A target of 2550 becomes 25.5 before
            ' TempToView applies the display unit. The minimum and maximum set points use the same
            ' scaling.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMP_SET_POINT, CType(MainScreen, AC2000_Broiler.MainScreen).TempToView(CType(MainScreen, AC2000_Broiler.MainScreen).l.target / 100), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMP_MINIMUM_SET_POINT, CType(MainScreen, AC2000_Broiler.MainScreen).TempToView(CType(MainScreen, AC2000_Broiler.MainScreen).l.heat_temp / 100), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMP_MAXIMUM_SET_POINT, CType(MainScreen, AC2000_Broiler.MainScreen).TempToView(CType(MainScreen, AC2000_Broiler.MainScreen).l.cool_temp / 100), m_intControllerNumber)

            ' Both version parts must hold. On 8.12 the humidity target is already whole percent.
            ' On 8.11 or 7.x it arrives in tenths, so 652 becomes 65.2 and the "##0" format shows
            ' 65. Both humidity keys receive the same value.
            If (m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 12) Then
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HUMIDITY_SET_POINT, Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.target_humidity, "##0"), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HUMIDITY2_SET_POINT, Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.target_humidity, "##0"), m_intControllerNumber)
            Else
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HUMIDITY_SET_POINT, Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.target_humidity / 10, "##0"), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HUMIDITY2_SET_POINT, Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.target_humidity / 10, "##0"), m_intControllerNumber)
            End If
            'a new way to view temp
            If (m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 12) Then

                ' The six per-sensor temperatures are written only under the same 8.12 condition.
                ' On older firmware these keys are not updated in this pass.
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_1, MainScreen.l.TemperatureSensor_1, m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_2, MainScreen.l.TemperatureSensor_2, m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_3, MainScreen.l.TemperatureSensor_3, m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_4, MainScreen.l.TemperatureSensor_4, m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_5, MainScreen.l.TemperatureSensor_5, m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_6, MainScreen.l.TemperatureSensor_6, m_intControllerNumber)

            End If
            'End temp

            Dim data_str As Object = CType(MainScreen, AC2000_Broiler.MainScreen).l.target_pressure

            ' Pressure set point conversion depends on model and firmware. For the three listed
            ' models, major 0 to 7 uses the oldest conversion, a later major with minor 0 to 11
            ' uses PLUS SE, and anything newer uses the new one. For example, 8.5 takes PLUS SE
            ' and 8.12 the new conversion. HP models use PressureConvertHP, and every other type
            ' shows the raw value.
            Select Case ControlType
                Case ControllerType.AC_Pro_2, ControllerType.AC_Pro_2_Plus, ControllerType.AC_Pigs
                    If (m_intControllerVerMajor >= 0 And m_intControllerVerMajor <= 7) Then
                        data_str = CType(MainScreen, AC2000_Broiler.MainScreen).Pressure_Convert_AC2000(data_str)
                    ElseIf (m_intControllerVerMinor >= 0 And m_intControllerVerMinor <= 11) Then
                        data_str = CType(MainScreen, AC2000_Broiler.MainScreen).PressureConvert_AC2000PLUS_SE(data_str, DataDirection.From_Bord_Data)
                    Else
                        data_str = CType(MainScreen, AC2000_Broiler.MainScreen).PressureConvert_NEW_FOR_AC2000(data_str)
                    End If
                Case ControllerType.ACPROPLUSHP, ControllerType.AC_Pro_4_Plus_HP
                    data_str = CType(MainScreen, AC2000_Broiler.MainScreen).PressureConvertHP(data_str, 1)
            End Select

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PRESSURE_SET_POINT, data_str, m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VENT_MODE, CType(m_objMainScreen, AC2000_Broiler.MainScreen).VentMode, m_intControllerNumber)    'vent mode

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VENT_LEVEL, CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.vent_level, m_intControllerNumber)

            ' Inside temperature goes through TempToView_Int as read, without the division by 100
            ' applied to the set points.
            data = CType(MainScreen, AC2000_Broiler.MainScreen).l.inside_temp
            data_str = CType(MainScreen, AC2000_Broiler.MainScreen).TempToView_Int(data)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_TEMP, data_str, m_intControllerNumber)

            data = CType(MainScreen, AC2000_Broiler.MainScreen).l.humidity
            ' On 8.12 firmware humidity is already a percentage. Earlier firmware sends tenths, so
            ' 987 shows 98.7. A value above 100 percent after scaling, such as 1005, is shown as
            ' 0.0.
            If (m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 12) Then
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_RH, Format(data, "#0.0"), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_RH2, Format(data, "#0.0"), m_intControllerNumber)
            Else
                If data / 10 > 100 Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_RH, Format(0, "#0.0"), m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_RH2, Format(0, "#0.0"), m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_RH, Format(data / 10, "#0.0"), m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.INSIDE_RH2, Format(data / 10, "#0.0"), m_intControllerNumber)
                End If
            End If

            ' An outside temperature below -2000, or exactly 25500, is shown as the text ---
            ' instead of being converted. Otherwise the value goes through TempToView_Int like the
            ' inside temperature.
            If (CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.temp_out < -2000) Or (CType(MainScreen, AC2000_Broiler.MainScreen).l.temp_out = 25500) Then
                data = "---"
            Else
                data = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.temp_out

                data = CType(MainScreen, AC2000_Broiler.MainScreen).TempToView_Int(data)
            End If

            If (IsNumeric(data)) Then
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OUT_SIDE_TEMP, data, m_intControllerNumber)
            Else
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OUT_SIDE_TEMP, data, m_intControllerNumber)
            End If
            ' Wind chill is shown only when the minor version is 8 or more, whatever the major.
            ' Readings below -2000 become --- as for the outside temperature.
            If m_intControllerVerMinor >= 8 Then
                If MainScreen.l.WindChill < -2000 Then
                    data = "---"
                Else
                    data = m_objMainScreen.l.WindChill
                    data = CType(MainScreen, AC2000_Broiler.MainScreen).TempToView_Int(data)
                End If
                If (IsNumeric(data)) Then
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WIND_CHILL, data, m_intControllerNumber)
                Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WIND_CHILL, data, m_intControllerNumber)
                End If
            End If
            ' Outside humidity uses the same version rule as inside humidity, but without the
            ' above-100 check. On older firmware, 650 shows 65.0.
            If (m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 12) Then
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OUTSIDE_RH, Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.humidity_out, "#0.0"), m_intControllerNumber)
            Else
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.OUTSIDE_RH, Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.humidity_out / 10, "#0.0"), m_intControllerNumber)
            End If

            ' Static pressure goes through the same model and version conversion as the pressure
            ' set point above.
            data_str = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.static_pressure

            Select Case ControlType
                Case ControllerType.AC_Pro_2, ControllerType.AC_Pro_2_Plus, ControllerType.AC_Pigs
                    If (m_intControllerVerMajor >= 0 And m_intControllerVerMajor <= 7) Then
                        data_str = CType(MainScreen, AC2000_Broiler.MainScreen).Pressure_Convert_AC2000(data_str)
                    ElseIf (m_intControllerVerMinor >= 0 And m_intControllerVerMinor <= 11) Then
                        data_str = CType(MainScreen, AC2000_Broiler.MainScreen).PressureConvert_AC2000PLUS_SE(data_str, DataDirection.From_Bord_Data)
                    Else
                        data_str = CType(MainScreen, AC2000_Broiler.MainScreen).PressureConvert_NEW_FOR_AC2000(data_str)
                    End If

                Case ControllerType.ACPROPLUSHP, ControllerType.AC_Pro_4_Plus_HP
                    data_str = CType(MainScreen, AC2000_Broiler.MainScreen).PressureConvertHP(data_str, 1)     'static pressure

            End Select

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PRESSURE, data_str, m_intControllerNumber) 'static pressure


            ' CO2 values are shown only for these three models when the minor version is 11 or
            ' more. A sensor reading of -1 is shown as ---. The CO2 target is passed on as read.
            Select Case ControlType
                Case ControllerType.AC_Pro_2, ControllerType.AC_Pro_2_Plus, ControllerType.AC_Pigs

                    If (m_intControllerVerMinor >= 11) Then     ' hard coded to AC_PRO_2_PLUS 6.0
                        If MainScreen.l.CO2Sensor = -1 Then
                            data_str = "---"
                            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2, data_str, m_intControllerNumber)
                        Else
                            data_str = MainScreen.l.CO2Sensor
                            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2, data_str, m_intControllerNumber)
                        End If

                        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CO2_SETPOINT, MainScreen.l.CO2Target, m_intControllerNumber)
                    End If


            End Select

            ' Scale weights are divided by 1000 and shown with three decimals, so 2345 shows
            ' 2.345. Weight 1 is always written. Weights 2 and 3 are written only when the major
            ' version is 8 or more, and both minor-version branches below produce the same text.
            data = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.weight(0)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WEIGHT_1, Format(data / 1000, "#0.000"), m_intControllerNumber) 'weight1

            If m_intControllerVerMajor >= 8 And m_intControllerVerMinor < 13 Then
                data = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.weight(1)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WEIGHT_2, Format(data / 1000, "#0.000"), m_intControllerNumber)
                data = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.weight(2)
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WEIGHT_3, Format(data / 1000, "#0.000"), m_intControllerNumber)
            End If
            If m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 13 Then
                data = Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.weight(1) / 1000, "#0.000")
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WEIGHT_2, data, m_intControllerNumber)
                data = Format(CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.weight(2) / 1000, "#0.000")
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.WEIGHT_3, data, m_intControllerNumber)
            End If
            data = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.daily_water
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DAILY_WATER, Format(data, "#####0"), m_intControllerNumber) 'daily water
            data = CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.daily_feed
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.DAILY_FEED, Format(data, "#####0"), m_intControllerNumber) 'daily feed
            ' Heater, cooling and fogger flags show the language On text only for the value 1. Any
            ' other value shows Off.
            If (CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.heater = 1) Then
                data = CType(m_objLanguageControl("Ac2_On"), String)
            Else
                data = CType(m_objLanguageControl("Ac2_Off"), String)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RELAY_STATUS_126, data, m_intControllerNumber)
            If (CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.cooling = 1) Then
                data = CType(m_objLanguageControl("Ac2_On"), String)
            Else
                data = CType(m_objLanguageControl("Ac2_Off"), String)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RELAY_STATUS_133, data, m_intControllerNumber)
            If (CType(m_objMainScreen, AC2000_Broiler.MainScreen).l.foggers = 1) Then
                data = CType(m_objLanguageControl("Ac2_On"), String)
            Else
                data = CType(m_objLanguageControl("Ac2_Off"), String)
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RELAY_STATUS_135, data, m_intControllerNumber)

            ' Pushes the updated parameters to the grid. This is reached only when every step
            ' above ran without an exception.
            LoadMainScreenParametersToGrid()
            Return MainScreenTableReadProcessStates.READ_DISPLAY_OK
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl-AC2Bro", "ReadMainScreen", ControlNumber, 0, ex.ToString, 0, False, "", False)
            Return MainScreenTableReadProcessStates.READ_DISPLAY_ERROR
        End Try
    End Function

    ''' <summary>
    ''' After the base setup, this copies the controller type, language collection, versions and AC
    ''' family into the shared configurator. It also hooks GetRelayLanguageString so tables can name
    ''' relays. A failure is only logged, which can leave the configurator partly filled.
    ''' </summary>
    Public Overrides Sub InitiateTablePreferences()
        Try
            MyBase.InitiateTablePreferences()
            CType(m_objTablesConfigurator, TablesPreferencesInitiator).SetRelayLanguageGetStringFunction = New SolnoLio.cTable.GetRelayLanguageStringDelegate(AddressOf GetRelayLanguageString)
            m_objTablesConfigurator.ControllerType = m_enumControllerType
            m_objTablesConfigurator.LangCollection = m_objLanguageControl
            m_objTablesConfigurator.ControllerVersionMinor = m_intControllerVerMinor
            m_objTablesConfigurator.ControllerVersionMajor = m_intControllerVerMajor
            m_objTablesConfigurator.ControllerVersionRevision = m_intControllerVerRevision
            m_objTablesConfigurator.ACType = m_enumACType


        Catch ex As Exception
            Utilities.WriteErrorToFile("Controller_AC2000", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the settings area to a requested table. It unhooks and drops the previous table,
    ''' resets related tables, and rewrites management keys that are served by history tables. It
    ''' then builds the table through the menu dispatchers, initializes it and starts its read.
    ''' History keys other than Last 100 Weight go to the history database manager and return early.
    ''' Exceptions are only logged.
    ''' </summary>
    Public Overrides Sub SetReferenceToRequestedControllerTable(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableLangaugeName As String, ByRef GridEventsRequest As List(Of TableGridEventsHandlerDefinition))
        Try
            If (TableObj IsNot Nothing) Then
                TableObj.Remove_Handler()                                'hendle this sub in different location to enable getting the table temprorary nad not as refernce object
                TableObj = Nothing
            End If
            ClearTableRelatedObjectsList()
            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName
            ' For example, on firmware 8.5 a MANAGEMENT Mortality request continues as HISTORY
            ' with key Management Mortality, which SetReferenceToHistoryCommand builds.
            If (RequestedTableIsManagementTableBasedOnHistoryTable(MenuName, RequestedTableKey)) Then
                MenuName = "HISTORY"
                RequestedTableKey = "Management " & RequestedTableKey
            End If
            ' The menu name is compared upper-cased. An unknown menu or key leaves TableObj
            ' Nothing, and the check below then clears the settings tab instead of showing a
            ' table.
            Select Case MenuName.ToUpper
                Case "CONTROL"
                    ControlMenuTables(RequestedTableKey)
                Case "MANAGEMENT"
                    ManagmentMenuTables(RequestedTableKey)
                Case "HISTORY"
                    Select Case RequestedTableKey
                        Case "Last 100 Weight"
                            TableObj = AC2000_Broiler.modConsts.Last100WeightsFactory(m_intControllerVerMinor, _TableRelatedObjectList)
                        Case Else
                            ' The configurator gets the history save function before the manager
                            ' builds the table, so the table can store what it reads.
                            CType(m_objTablesConfigurator, TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB
                            m_objHistoryDBManager.GetTable(RequestedTableKey, RequestedTableLangaugeName)
                            Exit Sub
                    End Select
                Case "TEST"
                    TestMenuTables(RequestedTableKey)
                Case "CALIBRATION"
                    CalibrationMenuTables(RequestedTableKey)
                Case "INSTALLATION"
                    InstallMenuTables(RequestedTableKey)
            End Select
            ' The relay test opens its own window: no table takes the screen.
            If TableObj Is Nothing Then
                g_frmMainForm.ClearSettingTablesTabPage()
                Exit Sub
            End If
            ' Related tables are prepared before InitializeTable, which receives the same
            ' _TableRelatedObjectList filled by the dispatcher.
            InitiateRelatedTable()
            ' Alarm history tables need the alarm language collection on the configurator before
            ' InitializeTable reads it.
            If (TableObj IsNot Nothing) AndAlso (TypeOf TableObj Is AC2000_Broiler.NewHistoryAlarm) Then
                m_objTablesConfigurator.AlarmLangCollection = Language_Alarm
            End If
            m_objTablesConfigurator.TableCaption = RequestedTableLangaugeName
            TableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            ' Each table decides whether the graph button is usable while it is shown.
            g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph
            CType(TableObj.LangCollection, MyCol).CurrentSelectedLanguage = modGlobals.config_set.global_set.languageIndex
            PrepareToShowTable()
            StartReadTableProcess()
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControlAC2000_Broiler", "Set_Reference", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Maps Control menu keys to new table objects. A key not listed leaves TableObj Nothing.
    ''' Humidity and Humidity and CO2 share one table class.
    ''' </summary>
    Protected Overridable Sub ControlMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature"
                TableObj = New AC2000_Broiler.ControlTemperature()
            Case "Min/Max Level"
                TableObj = New AC2000_Broiler.ControlMin_MAX
            Case "Humidity", "Humidity and CO2"
                TableObj = New AC2000_Broiler.ControlHumidity()
            Case "Cooling"
                TableObj = New AC2000_Broiler.ControlCooling()
            Case "Light"
                TableObj = New AC2000_Broiler.ControlLighting()
            Case "Feeding"
                TableObj = New AC2000_Broiler.ControlFeeding()
            Case "Extra Systems"
                TableObj = New AC2000_Broiler.ControlExtraSystems()
            Case "Pressure"
                TableObj = New AC2000_Broiler.ControlPressure()
            Case "Foggers"
                TableObj = New AC2000_Broiler.ControlFoggers()
        End Select

    End Sub
    ''' <summary>
    ''' Maps Management keys to table objects. Time/Growth Day also reads the growth day and clock
    ''' tables as related tables. Mortality reaches this point only when
    ''' RequestedTableIsManagementTableBasedOnHistoryTable returned False, which needs major 8 or
    ''' more and minor 7 or more.
    ''' </summary>
    Protected Overridable Sub ManagmentMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feed Inventory"
                TableObj = New AC2000_Broiler.ManagementFeedInventory
            Case "Time/Growth Day"
                TableObj = New AC2000_Broiler.ManagementTimeAndGrowthDay()
                _TableRelatedObjectList.Add(New AC2000_Broiler.ACGrowthDay())
                _TableRelatedObjectList.Add(New AC2000_Broiler.ACTimeTable())
            Case "Flock Number", "Herd Number"
                TableObj = New AC2000_Broiler.ManagementFlockNumber()
            Case "New Flock", "New Herd"
                TableObj = New AC2000_Broiler.ManagementNewFlock()
            Case "Alarm Reset"
                TableObj = New AC2000_Broiler.ManagementAlarm()
            Case "Alarm Test"
                TableObj = New AC2000_Broiler.ManagementAlarmTest
            Case "Mortality"
                TableObj = New AC2000_Broiler.NewMortalityUpdate
        End Select
    End Sub
    ''' <summary>
    ''' Builds the history table for a key. For most keys it picks the newer class when the minor
    ''' version is 13 or more, and adds related tables where needed. It then sets the growth day as
    ''' the current index, starts the read and initializes the table. A key not listed leaves
    ''' _TableObj as it was passed in, and the steps after the Select apply to that object.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Management Mortality"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewManagementMortality
                Else
                    _TableObj = New AC2000_Broiler.NewManagementMortalityVer13
                End If
                ' Management tables served from history keep the poultry initiation table as
                ' related data. The poultry count and animal count cases below do the same.
                _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
            Case "Management Poultry Count"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.PoultryCount()
                Else
                    _TableObj = New AC2000_Broiler.PoultryCountVer13()
                End If
                _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
            Case "Management Animal Count"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.AnimalCount()
                Else
                    _TableObj = New AC2000_Broiler.AnimalCountVer13()
                End If
                _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
            Case "Temperature"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewHistoryTemperature
                Else
                    _TableObj = New AC2000_Broiler.NewVerHistoryTemperature_Ver8_13()
                End If
            Case "Humidity"
                _TableObj = New AC2000_Broiler.NewHistoryHumidity
            Case "Humidity and CO2"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewHistoryHumidityCO2
                Else
                    _TableObj = New AC2000_Broiler.NewHistoryHumidityCO2_Ver8_13
                End If
            Case "Water"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewHistoryWater
                Else
                    _TableObj = New AC2000_Broiler.NewHistoryWaterFeed()
                End If
                _TableRelatedObjectList.Add(New AC2000_Broiler.NewWaterPulse)
            Case "Feed"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewHistoryFeed()
                Else
                    _TableObj = New AC2000_Broiler.NewHistoryFeed_Ver8_13()
                End If
            Case "Mortality"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewVerHistoryMortality
                Else
                    _TableObj = New AC2000_Broiler.NewHistoryMortality
                End If
                _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
            Case "Heaters"
                ' Before minor 13, each heater beyond the first is its own related table: heaters
                ' 2 and 3 always, and 4 to 6 only when the minor version is above 2. From minor 13
                ' a single class covers them.
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewHistoryHeaters
                    _TableRelatedObjectList.Add(New AC2000_Broiler.HistoryHeater2)
                    _TableRelatedObjectList.Add(New AC2000_Broiler.HistoryHeater3)
                    If CtrlVerMinor > 2 Then
                        _TableRelatedObjectList.Add(New AC2000_Broiler.HistoryHeater4)
                        _TableRelatedObjectList.Add(New AC2000_Broiler.HistoryHeater5)
                        _TableRelatedObjectList.Add(New AC2000_Broiler.HistoryHeater6)
                    End If
                Else
                    _TableObj = New AC2000_Broiler.NewHistoryHeaters_Ver8_13
                End If
            Case "Alarms"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewHistoryAlarm
                Else
                    _TableObj = New AC2000_Broiler.NewHistoryAlarm_Ver8_13
                End If
            Case "Scale History"
                If CtrlVerMinor < 13 Then
                    _TableObj = New AC2000_Broiler.NewScaleHistory()
                Else
                    _TableObj = New AC2000_Broiler.NewScaleHistory_Ver8_13()
                End If
            Case "Last 24"
                _TableObj = New AC2000_Broiler.NewLast_24()
                _TableRelatedObjectList.Add(New AC2000_Broiler.NewWaterPulse)
                _TableRelatedObjectList.Add(New AC2000_Broiler.ACTimeTable)
        End Select

        ' The growth day stored by the main screen read, or by UpdateVariables, becomes the table
        ' index the history read starts from.
        CType(_TableObj, cHistoryTable).CurrentControllerTableIndex = m_objTablesConfigurator.GrowthDay
        CType(_TableObj, cHistoryTable).LogReadHistory = m_boolLogReadHistory
        CType(_TableObj, cHistoryTable).StartReadProcess()
        ' IsBreeder is True only for the BREEDER family.
        CType(_TableObj, cHistoryTable).IsBreeder = IIf(m_enumACType = AC2000Type.BREEDER, True, False)     'enables timer value to be shown 
        Me.InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)

        PrepareToShowTable()

    End Sub
    ''' <summary>
    ''' Maps Test menu keys to table objects. Relays opens the relay test window through
    ''' LoadRelayTest and returns with TableObj Nothing. Pulse uses the newer class from minor 13.
    ''' Temperature reads configuration and calibration as related tables.
    ''' </summary>
    Protected Overridable Sub TestMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature"
                TableObj = New AC2000_Broiler.TestTemperature
                _TableRelatedObjectList.Add(New AC2000_Broiler.Configuration)
                _TableRelatedObjectList.Add(New AC2000_Broiler.CalibrationTemperature)
            Case "Humidity", "Humidity and CO2"
                TableObj = New AC2000_Broiler.TestHumidity
            Case "Relays"
                LoadRelayTest(False, False)
                Exit Sub
            Case "Digital Input"
                TableObj = New AC2000_Broiler.TestDigitalInput
            Case "Analog Input"
                TableObj = New AC2000_Broiler.TestAnalogInput
            Case "Pulse"
                If CtrlVerMinor < 13 Then
                    TableObj = New AC2000_Broiler.TestPulse
                Else
                    TableObj = New AC2000_Broiler.TestPulseNew
                End If
            Case "Scales"
                TableObj = New AC2000_Broiler.TestScales
            Case "Version"
                TableObj = New AC2000_Broiler.TestDisplayVersion
        End Select
    End Sub
    ''' <summary>
    ''' Calibration tables read their matching test or reference table as related data. For example,
    ''' temperature calibration reads the temperature test and configuration tables. Keys not listed
    ''' leave TableObj Nothing.
    ''' </summary>
    Protected Overridable Sub CalibrationMenuTables(ByVal RequestedTableKey As String)

        Select Case RequestedTableKey
            Case "Temperature"
                TableObj = New AC2000_Broiler.CalibrationTemperature
                _TableRelatedObjectList.Add(New AC2000_Broiler.TestTemperature)
                _TableRelatedObjectList.Add(New AC2000_Broiler.Configuration)
            Case "Humidity"
                TableObj = New AC2000_Broiler.CalibrationHumidity
                _TableRelatedObjectList.Add(New AC2000_Broiler.TestHumidity)
            Case "Scale Factor"
                TableObj = New AC2000_Broiler.CalibrationScalesFactor
                _TableRelatedObjectList.Add(New AC2000_Broiler.CalibrationScalesRef)
            Case "Feed Pulse Ratio"
                TableObj = New AC2000_Broiler.CalibrationFeedPulseRatio
                _TableRelatedObjectList.Add(New AC2000_Broiler.Configuration)
            Case "Water Pulse Ratio"
                TableObj = New AC2000_Broiler.CalibrationWaterPulseRatio
            Case "CO2"

                TableObj = New AC2000_Broiler.CalibrationCO2
        End Select
    End Sub
    ''' <summary>
    ''' Installation tables. Vent levels also reads curtain levels, and Male Female Curve reads both
    ''' curves as related tables.
    ''' </summary>
    Protected Overridable Sub InstallMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Configuration"
                TableObj = New AC2000_Broiler.Configuration()
            Case "Vent levels"
                TableObj = New AC2000_Broiler.InstVentLevels
                _TableRelatedObjectList.Add(New AC2000_Broiler.InstCurtainLevel)
            Case "Relay layout"
                TableObj = New AC2000_Broiler.InstRelayLayout()
            Case "Sensors layout"
                TableObj = New AC2000_Broiler.InstSensorLayout
            Case "System Variables"
                TableObj = New AC2000_Broiler.InstSystemVariables
            Case "Wind Chill"
                TableObj = New AC2000_Broiler.WindChillControl
            Case "Male Female Curve"
                TableObj = New AC2000_Broiler.MaleFemaleCurve
                _TableRelatedObjectList.Add(New AC2000_Broiler.CurveFemale)
                _TableRelatedObjectList.Add(New AC2000_Broiler.CurveMale)
        End Select
    End Sub

#Region "Get Collect Tables List"
    ''' <summary>
    ''' Returns True when a request must be served by a history table. That is MANAGEMENT Mortality
    ''' when the major version is below 8 or the minor below 7 (for example 7.9 or 8.5), and Poultry
    ''' Count, Egg Inventory or Animal Count from any menu. The menu name is compared as given, so
    ''' only upper-case MANAGEMENT matches.
    ''' </summary>
    Private Function RequestedTableIsManagementTableBasedOnHistoryTable(ByVal MenuName As String, ByVal RequestedTableKey As String) As Boolean

        If (RequestedTableKey = "Mortality" And MenuName = "MANAGEMENT") Then
            If ControllerInfo.ControllerVersionMajor >= 8 And ControllerInfo.ControllerVersionMinor >= 7 Then
                Return False
            Else
                Return True
            End If
        ElseIf RequestedTableKey = "Poultry Count" Or RequestedTableKey = "Egg Inventory" Or RequestedTableKey = "Animal Count" Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds the controller menu and, on success, refreshes the tables offered for collection. Any
    ''' exception returns False.
    ''' </summary>
    Public Overrides Function BuildMenu() As Boolean
        Dim ret_val As Boolean = False
        Try
            If (m_enumACType = AC2000Type.PIG) Then
                If (m_intControllerVerMajor > 0) Then
                    ' Pig controllers load their own menu CSV, filtered by type, version and vent
                    ' mode. With major version 0 nothing is built and False is returned.
                    m_objControllerMenus = New clsControllerMenu(modConsts.LanguageFolder & "AC_Pigs_Menu.CSV")
                    ret_val = m_objControllerMenus.BuildMenu(m_enumControllerType, New Integer() {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, CStr(m_enumVentMode))
                End If
            Else
                ret_val = MyBase.BuildMenu()
            End If
        Catch ex As Exception
            ret_val = False
        End Try
        If (ret_val) Then
            SetAvailableTablesForCollect()
        End If
        Return ret_val
    End Function
    ''' <summary>
    ''' The setup and relay answers combine into NONE, TABLE_SETUP, TABLE_RELAYS or ALL. In this
    ''' class both checks return False, so the result is NONE.
    ''' </summary>
    Public Overrides Function ValidTOTransmitTableToOtherController(ByVal table As cTable) As SendToAllOptions
        Dim ret_val As SendToAllOptions = SendToAllOptions.NONE
        If (TableWithSetup(table)) Then ret_val = SendToAllOptions.TABLE_SETUP
        If (TableWithRelays(table)) Then ret_val = IIf(ret_val = SendToAllOptions.TABLE_SETUP, SendToAllOptions.ALL, SendToAllOptions.TABLE_RELAYS)
        Return ret_val
    End Function
    Protected Overrides Function TableWithRelays(ByVal table As cTable) As Boolean
        Return False
    End Function
    Protected Overrides Function TableWithSetup(ByVal table As cTable) As Boolean
        Return False
    End Function
    Public Overrides Sub UpdateSensorsReadAfterCollect(ByVal SensorReadDatatable As DataTable, ByVal TableCollected As Object, ByVal TableSignature As UInteger)
        ' Any RecordIndex column is dropped before the base class processes the collected sensor
        ' readings.
        If (SensorReadDatatable.Columns.Contains("RecordIndex")) Then SensorReadDatatable.Columns.Remove("RecordIndex")
        MyBase.UpdateSensorsReadAfterCollect(SensorReadDatatable, TableCollected, TableSignature)
    End Sub
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        ' Last 24 has its own index table. Every other history table is indexed per day.
        If (RequestedTableKey = "Last 24") Then
            _TableObj = New AC2000_Broiler.HistoryLast24Index
        Else
            _TableObj = New DayHistoryTablesIndex()
            ' The day index is the growth day, the first Short of this controller's growth day table.
            _TableObj.TableCmd = AC2000_Broiler.Tablesi.ManagementGrowthDay
        End If
        _TableObj.InitializeTable(m_objTablesConfigurator)
    End Sub
    ''' <summary>
    ''' Adds the selected history tables to the collect list, using the Ver8_13 classes on newer
    ''' firmware. Each table is then initialized with the related tables its name calls for. Any
    ''' exception is rethrown, wrapped with this method's name.
    ''' </summary>
    Protected Overridable Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object))
        Try
            ClearTableRelatedObjectsList()
            ' The newer classes need major 8 or more and minor 13 or more. In this branch humidity
            ' is always the combined humidity and CO2 table.
            If ControllerInfo.ControllerVersionMajor >= 8 And ControllerInfo.ControllerVersionMinor >= 13 Then

                If IsTableSelectForCollect("Temperature") Then
                    AddCollectTableToCollectList(ListCollectTables, "Temperature", New AC2000_Broiler.NewVerHistoryTemperature_Ver8_13())
                End If

                If IsTableSelectForCollect("Humidity and CO2") Then
                    AddCollectTableToCollectList(ListCollectTables, "Humidity and CO2", New AC2000_Broiler.NewHistoryHumidityCO2_Ver8_13())
                End If

                If IsTableSelectForCollect("Water") Then
                    AddCollectTableToCollectList(ListCollectTables, "Water", New AC2000_Broiler.NewHistoryWaterFeed())
                End If

                If IsTableSelectForCollect("Feed") Then
                    AddCollectTableToCollectList(ListCollectTables, "Feed", New AC2000_Broiler.NewHistoryFeed_Ver8_13())
                End If


                If IsTableSelectForCollect("Mortality") Then
                    AddCollectTableToCollectList(ListCollectTables, "Mortality", New AC2000_Broiler.NewHistoryMortality())

                End If

                If IsTableSelectForCollect("Heaters") Then
                    AddCollectTableToCollectList(ListCollectTables, "Heaters", New AC2000_Broiler.NewHistoryHeaters_Ver8_13())

                End If

                If IsTableSelectForCollect("Scale History") Then
                    AddCollectTableToCollectList(ListCollectTables, "Scale History", New AC2000_Broiler.NewScaleHistory_Ver8_13())
                End If


                If IsTableSelectForCollect("Alarms") Then
                    AddCollectTableToCollectList(ListCollectTables, "Alarms", New AC2000_Broiler.NewHistoryAlarm_Ver8_13)
                End If

                ' Each collected table gets a fresh related list, so related objects are never
                ' shared between tables. The flag decides whether those related tables are
                ' prepared before initialization.
                For i As Integer = 0 To ListCollectTables.Count - 1
                    Dim TableName As String = ListCollectTables(i).TableName
                    _TableRelatedObjectList = New List(Of Object)
                    m_boolRelaytedTableAdded = False
                    Select Case TableName
                        Case "Last 24", "Water"
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "NewWaterPulse", New AC2000_Broiler.NewWaterPulse_Ver8_13)
                        Case "Mortality"
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "InitiatePoultry", New AC2000_Broiler.InitiatePoultry)
                    End Select
                    If m_boolRelaytedTableAdded Then InitiateRelatedTable()
                    ' TableName is written to the shared configurator right before each
                    ' InitializeTable, so each table is initialized with its own name.
                    m_objTablesConfigurator.TableName = TableName
                    ListCollectTables(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
                Next
            Else

                If IsTableSelectForCollect("Temperature") Then
                    AddCollectTableToCollectList(ListCollectTables, "Temperature", New AC2000_Broiler.NewHistoryTemperature())
                End If

                ' On older firmware, the combined humidity and CO2 history is collected only for
                ' major 8 or more with minor 11 or more. Otherwise plain humidity is collected.
                If ControllerInfo.ControllerVersionMajor >= 8 And ControllerInfo.ControllerVersionMinor >= 11 Then
                    If IsTableSelectForCollect("Humidity and CO2") Then
                        AddCollectTableToCollectList(ListCollectTables, "Humidity and CO2", New AC2000_Broiler.NewHistoryHumidityCO2())
                    End If
                Else
                    If IsTableSelectForCollect("Humidity") Then
                        AddCollectTableToCollectList(ListCollectTables, "Humidity", New AC2000_Broiler.NewHistoryHumidity())
                    End If
                End If

                If IsTableSelectForCollect("Water") Then
                    AddCollectTableToCollectList(ListCollectTables, "Water", New AC2000_Broiler.NewHistoryWater())
                End If

                If IsTableSelectForCollect("Feed") Then
                    AddCollectTableToCollectList(ListCollectTables, "Feed", New AC2000_Broiler.NewHistoryFeed())
                End If

                If IsTableSelectForCollect("Mortality") Then
                    AddCollectTableToCollectList(ListCollectTables, "Mortality", New AC2000_Broiler.NewHistoryMortality())
                End If

                If IsTableSelectForCollect("Heaters") Then
                    AddCollectTableToCollectList(ListCollectTables, "Heaters", New AC2000_Broiler.NewHistoryHeaters())
                End If

                If IsTableSelectForCollect("Scale History") Then
                    AddCollectTableToCollectList(ListCollectTables, "Scale History", New AC2000_Broiler.NewScaleHistory())
                End If
                If IsTableSelectForCollect("Alarms") Then
                    AddCollectTableToCollectList(ListCollectTables, "Alarms", New AC2000_Broiler.NewHistoryAlarm())
                End If

                For i As Integer = 0 To ListCollectTables.Count - 1
                    Dim TableName As String = ListCollectTables(i).TableName
                    _TableRelatedObjectList = New List(Of Object)
                    m_boolRelaytedTableAdded = False
                    Select Case TableName
                        Case "Last 24", "Water"
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "NewWaterPulse", New AC2000_Broiler.NewWaterPulse)
                        Case "Mortality"
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "InitiatePoultry", New AC2000_Broiler.InitiatePoultry)
                        ' All heater related tables go into one list, with heaters 4 to 6 only
                        ' above minor 2. The flag keeps the result of the last add only.
                        Case "Heaters"
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater2", New AC2000_Broiler.HistoryHeater2)
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater3", New AC2000_Broiler.HistoryHeater3)
                            If (CtrlVerMinor > 2) Then
                                m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater4", New AC2000_Broiler.HistoryHeater4)
                                m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater5", New AC2000_Broiler.HistoryHeater5)
                                m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater6", New AC2000_Broiler.HistoryHeater6)
                            End If
                            m_objTablesConfigurator.TableName = "Heaters"
                    End Select
                    If m_boolRelaytedTableAdded Then InitiateRelatedTable()
                    m_objTablesConfigurator.TableName = TableName
                    ListCollectTables(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
                Next


            End If
            ' Empties the related list left from the last table in the loop.
            _TableRelatedObjectList.Clear()
        Catch ex As Exception
            Throw New Exception("in cController_AC2000Broiler,Collect_CreateTablesObjects:" & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Adds non-history tables to the collect list. Feed Inventory is offered for every family.
    ''' Poultry Count is offered for every family but BROILER, and Animal Count only for PIG, each
    ''' using the Ver13 class from minor 13. Exceptions are rethrown, wrapped with this method's
    ''' name.
    ''' </summary>
    Protected Overridable Sub Collect_CreateNoneHistoryTablesObjects(ByRef ListCollectTables As List(Of Object))
        Try
            If IsTableSelectForCollect("Feed Inventory") Then
                AddCollectTableToCollectList(ListCollectTables, "Feed Inventory", New AC2000_Broiler.ManagementFeedInventory())
            End If
            If CtrlVerMinor >= 13 Then

                If Not m_enumACType = AC2000Type.BROILER Then
                    If IsTableSelectForCollect("Poultry Count") Then
                        ' The poultry initiation table is added to the related list only when the
                        ' count table was actually placed in the collect list.
                        If (AddCollectTableToCollectList(ListCollectTables, "Poultry Count", New AC2000_Broiler.PoultryCountVer13())) Then
                            _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
                        End If
                    End If
                End If

                If m_enumACType = AC2000Type.PIG Then
                    If IsTableSelectForCollect("Animal Count") Then
                        If (AddCollectTableToCollectList(ListCollectTables, "Animal Count", New AC2000_Broiler.AnimalCountVer13)) Then
                            _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
                        End If
                    End If
                End If
            Else
                If Not m_enumACType = AC2000Type.BROILER Then


                    If IsTableSelectForCollect("Poultry Count") Then
                        If (AddCollectTableToCollectList(ListCollectTables, "Poultry Count", New AC2000_Broiler.PoultryCount)) Then
                            _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
                        End If
                    End If
                End If
                If m_enumACType = AC2000Type.PIG Then
                    If IsTableSelectForCollect("Animal Count") Then
                        If (AddCollectTableToCollectList(ListCollectTables, "Animal Count", New AC2000_Broiler.AnimalCount)) Then
                            _TableRelatedObjectList.Add(New AC2000_Broiler.InitiatePoultry)
                        End If
                    End If
                End If
            End If
            ' Every collected table is initialized with the same related list built above, which
            ' is prepared again before each table.
            For i As Integer = 0 To ListCollectTables.Count - 1
                InitiateRelatedTable()
                ListCollectTables(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Next
        Catch ex As Exception
            Throw New Exception("in cController_AC2000Broiler,Collect_CreateNoneHistoryTablesObjects:" & vbNewLine & ex.ToString)
        End Try
    End Sub
    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Dim ret_val As New List(Of Object)
        Collect_CreateTablesObjects(ret_val)
        Return ret_val
    End Function
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)
        Dim ret_val As New List(Of Object)
        Collect_CreateNoneHistoryTablesObjects(ret_val)
        Return ret_val
    End Function

#End Region
    ''' <summary>
    ''' Returns the flock number, or 0 when the read fails. This method has no Try, so exceptions
    ''' reach the caller.
    ''' </summary>
    Public Function Collect_ReadFlockNumber() As Integer
        Dim t As New AC2000_Broiler.ManagementFlockNumber

        t.InitializeTable(m_objTablesConfigurator)
        If (t.ReadData(Me.ControlNumber, 0)) Then
            t.CopyData(DalnoMex.DataDirection.FromControllerToPC)
            Return t.m_structFlock.Flock
        End If
        Return 0
    End Function


    ''' <summary>
    ''' On a successful read the flock number is stored and returned. On a failed read the
    ''' previously stored number is returned unchanged. An exception is logged and returns 0 without
    ''' touching the stored number.
    ''' </summary>
    Public Overrides Function ReadFlocknumberFromController() As Integer

        Try
            Dim tbl As New AC2000_Broiler.ManagementFlockNumber
            tbl.InitializeTable(m_objTablesConfigurator)
            Dim ret_val As Boolean = True
            ret_val = tbl.ReadData(m_intControllerNumber, 0)
            If (ret_val) Then
                tbl.CopyData(DalnoMex.DataDirection.FromControllerToPC)
                m_intFlockNumber = tbl.Flock
            End If
            Return m_intFlockNumber
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController_AC2000Broiler", "ReadFlocknumberFromController", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Reads the controller clock into m_strControllerTime and returns it. The string is cleared
    ''' first, so a failed read returns an empty string.
    ''' </summary>
    Public Function ReadControllerTime() As String
        Dim tbl As New AC2000_Broiler.ACTimeTable()
        m_strControllerTime = ""
        tbl.InitializeTable(m_objTablesConfigurator)
        Dim retval As Boolean = True
        retval = tbl.ReadData(m_intControllerNumber, 0)
        If (retval) Then
            tbl.CopyData(DalnoMex.DataDirection.FromControllerToPC)
            m_strControllerTime = tbl.FotmatedTime
        End If
        Return m_strControllerTime
    End Function

    ''' <summary>
    ''' Returns one filter value, AC, for the save and load query on the controller type column.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        'SELECT * FROM tbls_variables where fld_controller_type LIKE '%AC%'
        Return New List(Of String)(New String() {"AC"})
    End Function
    Public Overrides Function TablesAssemblyName() As String
        Return "AC2000_Broiler"
    End Function

    Private Sub CreateCalibrationTypeTable(ByRef tables_list As List(Of cTable))
    End Sub

    ''' <summary>
    ''' Writes the alarm text to the main screen. Empty house mode shows its own text in place of
    ''' the alarm status. Otherwise the language key is COMMON_Alarm_Status followed by the global
    ''' status value. CheckAlarm runs in both cases.
    ''' </summary>
    Protected Sub load_alarm_value_to_main_screen_array()
        If (m_enumEmptyHouse = YES_NO.YES_ENABLE) Then 'empty house
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ALARMS, modGlobals.Language("COMMON_Empty_House"), m_intControllerNumber)
        Else
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.ALARMS, modGlobals.Language("COMMON_Alarm_Status" & m_objAlarms.Global_Alarm_Status), m_intControllerNumber)
        End If

        CheckAlarm(m_objAlarms.NetAlarm)
    End Sub
    ''' <summary>
    ''' Reads the alarm table into a new NetAlarm. It returns False on a failed read or an
    ''' exception, and the exception is logged. The main screen read stops with READ_ERROR in that
    ''' case.
    ''' </summary>
    Protected Function ReadAlaramsFromController() As Boolean
        Try

            m_objAlarms = New NetAlarm
            m_objAlarms.InitializeTable(m_objTablesConfigurator)

            If m_objAlarms.ReadAlarm(m_intControllerNumber) Then       'read the alarm
                m_objAlarms.CopyData(DalnoMex.DataDirection.FromControllerToPC)
                Return True
            End If
            Return False
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl_AC2000", "ReadAlaramsFromController", ControlNumber, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overriding Base class function to read the Short name for the relay by it's code
    ''' </summary>
    ''' <param name="DevicesList"></param>
    ''' <param name="ZonesList"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub SetLanguageForDevices(ByVal DevicesList As List(Of List(Of String)), ByVal ZonesList As List(Of List(Of String)))
        ' Both lists are rebuilt from scratch on each call.
        m_listACRelaysNames.Clear()
        m_listStrRelaysEnglishNames.Clear()
        For i As Integer = 0 To DevicesList.Count - 1
            Try
                ' Only rows whose first column contains RelayCode are kept. A duplicate key makes
                ' Add throw, and the empty Catch skips that row. The first row for a key therefore
                ' wins, and its name is not listed twice.
                If (DevicesList(i)(0).Contains("RelayCode")) Then
                    m_listACRelaysNames.Add(DevicesList(i)(0), DevicesList(i))
                    m_listStrRelaysEnglishNames.Add(DevicesList(i)(1))
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Returns the relay name in the current language. The row still holds its key in column 0, so
    ''' the language index selects a column directly. An unknown relay code throws
    ''' KeyNotFoundException.
    ''' </summary>
    Protected Function GetRelayLanguageString(ByVal RelayCode As Integer) As String

        Dim RelayList As List(Of String) = m_listACRelaysNames("AC_RelayCode" & CStr(RelayCode))
        Return RelayList(modGlobals.config_set.global_set.languageIndex)
    End Function
    ''' <summary>
    ''' Opens the relay test window. It builds the relay test table with relay status as related
    ''' data, closes any earlier test form, and shows the communication info form. It then marks the
    ''' test pass in progress and starts the relays timer. UpdateRelays fills the window on each
    ''' tick.
    ''' </summary>
    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
        ClearTableRelatedObjectsList()
        g_objRelaysTest = New AC2000_Broiler.RelaysTest
        _TableRelatedObjectList.Add(New AC2000_Broiler.RelaysStatus())

        InitiateRelatedTable()
        g_objRelaysTest.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
        CloseRelayTestForm()
        m_frmRelaysTestLayout = New frmRelays
        g_frmMainForm.ShowCommunicationInfoForm(DalnoMex.DataDirection.FromControllerToPC)
        m_frmRelaysTestLayout.load_tabs = load_tab
        _RelayTestStatus = RelayTestStaus.timerRelayTestTick_in_process
        ApplicationTimersClassObj.relaysTableTimer.Start()
    End Sub
    Public Overrides Sub Set_Refernce(ByVal table_caption As String)


    End Sub

#Region "Update Specail Form items"
    ''' <summary>
    ''' Update the items in the main screen 
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateVariables()
        ' Copies values from the table just handled back into controller state, depending on the
        ' table type. Relay layout updates the relay names. System variables update the pressure
        ' unit. Configuration updates units, empty house mode and levels. Time and growth day, and
        ' new flock, update the growth day.
        If (TypeOf TableObj Is AC2000_Broiler.InstRelayLayout) Then
            Dim tableValues As New List(Of Object)
            ' The layout is cleared first, so slots past the new list stay Nothing, which the
            ' group counts skip.
            Array.Clear(_RelaysLayout, 0, _RelaysLayout.Length)
            CType(TableObj, AC2000_Broiler.InstRelayLayout).UpdateVariables(tableValues)
            Array.Copy(tableValues.ToArray, 0, _RelaysLayout, 0, tableValues.Count)
        End If
        If (TypeOf TableObj Is AC2000_Broiler.InstSystemVariables) Then
            Dim tableValues(0) As Byte
            CType(TableObj, AC2000_Broiler.InstSystemVariables).UpdateVariables(tableValues)
            m_objTablesConfigurator.PressureUnit = tableValues(0)
        End If
        If (TypeOf TableObj Is AC2000_Broiler.Configuration) Then

            Dim tableValues As New List(Of Object)
            CType(TableObj, AC2000_Broiler.Configuration).UpdateVariables(tableValues)
            ' Configuration values come in a fixed order: temperature unit, empty house, length
            ' unit, capacity unit, vent level, tunnel level. The main screen table data is then
            ' rebuilt with the new units.
            m_objTablesConfigurator.TemperatureUnit = tableValues(0)
            m_enumEmptyHouse = tableValues(1)
            m_objTablesConfigurator.LengthUnit = tableValues(2)
            m_objTablesConfigurator.CapacityUnit = tableValues(3)
            m_objTablesConfigurator.VentLevel = tableValues(4)
            m_objTablesConfigurator.TunnelLevel = tableValues(5)
            InitMainScreenTableData()
        End If
        If (TypeOf TableObj Is AC2000_Broiler.ManagementTimeAndGrowthDay) Then
            Dim tableValues As New List(Of Object)
            CType(TableObj, AC2000_Broiler.ManagementTimeAndGrowthDay).UpdateVariables(tableValues)
            m_objTablesConfigurator.GrowthDay = tableValues(0)
        End If

        If (TypeOf TableObj Is AC2000_Broiler.ManagementNewFlock) Then
            Dim tableValues As New List(Of Object)
            CType(TableObj, AC2000_Broiler.ManagementNewFlock).UpdateVariables(tableValues)
            ' Starting a new flock resets the growth day to 1 when the first value is 1.
            If (tableValues(0) = 1) Then
                Dim v As Short = 1
                m_objTablesConfigurator.GrowthDay = v

            End If
        End If
    End Sub
    ''' <summary>
    ''' update the status of the relays in both the table and schema
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateRelays(Optional ByVal WithCurrentSense As Boolean = False)
        ' Refreshes the relay test window from the relay test table. It fills labels, names,
        ' normally-closed colouring, relay images and lights for each group of five relays. The
        ' status is set to finished even after an exception, which is logged.
        Dim x As Integer
        Dim card_index As Integer = 0
        Dim relay_on As String = ""
        Dim relay_Auto As String = ""
        Dim relay_Manual As String = ""
        Try
            CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).ReadRelatedTables()
            Dim n As Integer = 1
            Dim tmpPicture As PictureBox = Nothing
            ' AC_Pro_2 shows 7 groups of five relays (35), other types 6 (30). Two groups share a
            ' GroupBox: i of 1 or 2 uses GroupBox1, 3 or 4 uses GroupBox2, and 7 uses GroupBox4.
            For i As Integer = 1 To IIf(ControlType = ControllerType.AC_Pro_2, 7, 6)
                If (i Mod 2) = 0 Then
                    card_index = i \ 2
                Else
                    card_index = i \ 2 + 1
                End If
                CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).SetCardLabels(i, relay_on, relay_Auto, relay_Manual)
                If (m_frmRelaysTestLayout IsNot Nothing) Then CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblOn" & i), Label).Text = relay_on
                If (m_frmRelaysTestLayout IsNot Nothing) Then CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblOff" & i), Label).Visible = False
                If (m_frmRelaysTestLayout IsNot Nothing) Then CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblAuto" & i), Label).Text = relay_Auto
                For j As Integer = 1 To 5
                    ' x starts at 0 and n at 1, and both advance once per relay across all groups.
                    ' Relay n therefore always uses controls numbered x + 1, which equals n.
                    If (m_frmRelaysTestLayout IsNot Nothing) Then CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblSwitchNo" & (x + 1)), Label).Text = String.Format("{0:00}", n)
                    If (m_frmRelaysTestLayout IsNot Nothing) Then CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblName" & (x + 1)), Label).Text = CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).RelayName(n)
                    If (m_frmRelaysTestLayout IsNot Nothing) Then
                        If CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).IsNormallyClosed(n) Then
                            CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblName" & (x + 1)), Label).BackColor = Color.Yellow
                        Else
                            CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblName" & (x + 1)), Label).BackColor = Color.White
                        End If
                    End If

                    If (m_frmRelaysTestLayout IsNot Nothing) Then
                        CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).SetRelayLabels(n, i, m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblRelayDown" & (x + 1)), m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("lblRelayUp" & (x + 1)))
                    End If
                    tmpPicture = Nothing
                    If (m_frmRelaysTestLayout IsNot Nothing) Then tmpPicture = CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("PB" & (x + 1)), PictureBox)

                    If Not CType(g_objRelaysTest, AC2000_Broiler.InstRelayLayout).RelayExist(x) Then
                        If (m_frmRelaysTestLayout IsNot Nothing) Then tmpPicture.Visible = False
                    Else
                        If (m_frmRelaysTestLayout IsNot Nothing) Then tmpPicture.Visible = True
                        ' The relay picture uses the opposite image index of the light:
                        ' RelayLight(n) Xor 1 turns 1 into 0 and 0 into 1.
                        If (m_frmRelaysTestLayout IsNot Nothing) Then frmRelays.SetImage(tmpPicture, CType(m_frmRelaysTestLayout, frmRelays).ImgListRelay.Images(CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).RelayLight(n) Xor 1))
                    End If
                    tmpPicture = Nothing

                    ' Light pictures are set only up to relay 32 on AC_Pro_2 and up to relay 28 on
                    ' other types.
                    If ControlType = ControllerType.AC_Pro_2 Then

                        If (x + 1) <= 32 Then
                            If (m_frmRelaysTestLayout IsNot Nothing) Then tmpPicture = CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("Light" & (x + 1)), PictureBox)
                            If (m_frmRelaysTestLayout IsNot Nothing) Then frmRelays.SetImage(tmpPicture, CType(m_frmRelaysTestLayout, frmRelays).ImgListLight.Images(CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).RelayLight(n)))
                        End If
                    Else
                        If (x + 1) <= 28 Then

                            If (m_frmRelaysTestLayout IsNot Nothing) Then tmpPicture = CType(m_frmRelaysTestLayout.controls("MainPanel").Controls("GroupBox" & card_index).Controls("Light" & (x + 1)), PictureBox)

                            If (m_frmRelaysTestLayout IsNot Nothing) Then frmRelays.SetImage(tmpPicture, CType(m_frmRelaysTestLayout, frmRelays).ImgListLight.Images(CType(g_objRelaysTest, AC2000_Broiler.RelaysTest).RelayLight(n)))
                        End If
                    End If
                    n += 1
                    x += 1
                Next j
                If (m_frmRelaysTestLayout IsNot Nothing) Then CType(m_frmRelaysTestLayout, frmRelays).ShowHideEmergencyLable(i, False)
            Next i
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl-AC2Bro", "UpdateRelays", ControlNumber, 0, ex.ToString, 0, False, "", False)
        End Try

        ' Reached even after a logged exception, so the relay test timer is never left waiting
        ' in the in-process state.
        _RelayTestStatus = RelayTestStaus.timerRelayTestTick_finished
    End Sub
    ''' <summary>
    '''check for device on the computer that its data we may need
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateVision()
        ' Copies main screen values and the Vision table into the global vision object, then
        ' writes its data file. Non-numeric main screen values reach it as 0.0 through
        ' GetMainScreenValue.
        If oVision Is Nothing Then Exit Sub
        g_objVision.Init_Items_Values()
        g_objVision.Set_Value(AC_VISION_ITEMS.OUTSIDE_TEMP, GetMainScreenValue(MainScreenParametersKeys.OUT_SIDE_TEMP))
        g_objVision.Set_Value(AC_VISION_ITEMS.OUTSIDE_HUM, "") 'Not in use at the moment
        g_objVision.Set_Value(AC_VISION_ITEMS.STATIC_PRESSURE, GetMainScreenValue(MainScreenParametersKeys.PRESSURE, True)) 'static pressure
        g_objVision.Set_Value(AC_VISION_ITEMS.DIFF_PRESSURE, GetMainScreenValue(MainScreenParametersKeys.DIFF_PRESSURE, True)) 'diff pressure
        g_objVision.Set_Value(AC_VISION_ITEMS.CO2, GetMainScreenValue(MainScreenParametersKeys.CO2, True))
        g_objVision.Set_Value(AC_VISION_ITEMS.INSIDE_HUM, GetMainScreenValue(MainScreenParametersKeys.INSIDE_RH, True)) 'relative humidity %
        g_objVision.Set_Value(AC_VISION_ITEMS.OUTSIDE_TEMP, GetMainScreenValue(MainScreenParametersKeys.OUT_SIDE_TEMP))
        g_objVision.Set_Value(AC_VISION_ITEMS.INSIDE_TEMP, GetMainScreenValue(MainScreenParametersKeys.INSIDE_TEMP))
        g_objVision.Set_Value(AC_VISION_ITEMS.WIND_CHILL, GetMainScreenValue(MainScreenParametersKeys.WIND_CHILL))

        ' The extra system is reported as on (1) only when its status text equals the
        ' Ac2_Extra_sys_Col4 language text. Any other text reports 0.
        If GetMainScreenValue(MainScreenParametersKeys.EXTRA_SYSTEM_RELAY_STATUS, True) = m_objLanguageControl("Ac2_Extra_sys_Col4") Then
            g_objVision.Set_Value(AC_VISION_ITEMS.EXTRA_SYSTEM_ON, 1)
        Else
            g_objVision.Set_Value(AC_VISION_ITEMS.EXTRA_SYSTEM_ON, 0)
        End If

        ' Each vision item maps to an array slot by its distance from the first item of the range,
        ' so FREE_COOL_FAN takes fans(0) and the next item takes fans(1).
        For i As AC_VISION_ITEMS = AC_VISION_ITEMS.FREE_COOL_FAN To AC_VISION_ITEMS.FLOOR_FAN_2
            g_objVision.Set_Value(i, CType(oVision.VisionStructer.fans(i - AC_VISION_ITEMS.FREE_COOL_FAN), String))
        Next
        Dim _item_to As AC_VISION_ITEMS = AC_VISION_ITEMS.NOTUSED_51_46
        ' When the minor version is below 4, the heater range ends at HEATER_ELC1 instead of
        ' NOTUSED_51_46, so fewer heater slots are copied.
        If CtrlVerMinor < 4 Then _item_to = AC_VISION_ITEMS.HEATER_ELC1
        For i As AC_VISION_ITEMS = AC_VISION_ITEMS.HEATER_GAS1 To _item_to
            g_objVision.Set_Value(i, oVision.VisionStructer.heaters(i - AC_VISION_ITEMS.HEATER_GAS1))
        Next

        For i As AC_VISION_ITEMS = AC_VISION_ITEMS.RIGHT_CURTAIN_CLOSE_LEFT_CLOSE_FRONT_OPEN_REAR_CLOSE To AC_VISION_ITEMS.CURTAIN_FRONT_REAR
            g_objVision.Set_Value(i, CType(oVision.VisionStructer.curtains(i - AC_VISION_ITEMS.RIGHT_CURTAIN_CLOSE_LEFT_CLOSE_FRONT_OPEN_REAR_CLOSE), String))
        Next
        g_objVision.Set_Value(AC_VISION_ITEMS.CURTAIN_LEFT_FRONT, CType(oVision.VisionStructer.curtains(POS_LEFT_F), Byte))  'CURTAIN_LEFT_FRONT
        g_objVision.Set_Value(AC_VISION_ITEMS.CURTAIN_RIGHT_FRONT, CType(oVision.VisionStructer.curtains(POS_RIGHT_F), Byte))  'CURTAIN_RIGHT_FRONT

        g_objVision.Set_Value(AC_VISION_ITEMS.LIGHT_BULB_STATUS, oVision.VisionStructer.light)
        ' Silo inventory is rounded to a whole number, with midpoints going to the even neighbour:
        ' 12.5 becomes 12 and 13.5 becomes 14.
        g_objVision.Set_Value(AC_VISION_ITEMS.SILO_INVENTORY, Math.Round(oVision.VisionStructer.silo_inventory, MidpointRounding.ToEven))
        g_objVision.Set_Value(AC_VISION_ITEMS.SPEED, oVision.VisionStructer.speed)
        ' The alarm item is set to 1 only when a current alarm exists. Otherwise it keeps the
        ' value Init_Items_Values gave it.
        If (m_objControllerAlarms.Global_Alarm_Status = Alarm_Status.current_alarm) Then
            g_objVision.Set_Value(AC_VISION_ITEMS.ALARM_STATUS, 1)
        End If
        g_objVision.UpdateDataFile()
    End Sub
    ''' <summary>
    ''' Returns the stored main screen value for this controller. When CheckNumeric is True, which
    ''' is the default and the case for every call here, a non-numeric value such as --- is returned
    ''' as the string 0.0.
    ''' </summary>
    Private Function GetMainScreenValue(ByVal MainScreenParameterKey As MainScreenParametersKeys, Optional ByVal CheckNumeric As Boolean = True) As Object
        Dim ret_val As Object
        ret_val = m_objMainScreenParametersManager.GetItemValueByKey(MainScreenParameterKey, m_intControllerNumber)
        If (CheckNumeric) Then
            If (Not IsNumeric(ret_val)) Then Return "0.0"
        End If
        Return ret_val
    End Function
#End Region
    ''' <summary>
    ''' Loads configuration in a fixed order: main screen data, then base receive, configuration,
    ''' pressure unit, communication settings and flock check. Each later step runs only if the
    ''' previous read succeeded. The relay layout is loaded only when all of them passed, and the
    ''' success flag is then forced True.
    ''' </summary>
    Public Overrides Sub ReceiveOnce()

        InitMainScreenTableData()
        MyBase.ReceiveOnce()
        LoadControllerConfigData()

        If (Not m_boolLoadConfigProcessSucceded) Then Exit Sub
        GetControllerPressureUnit()

        If (Not m_boolLoadConfigProcessSucceded) Then Exit Sub
        GetControllerCommSettingData()

        If (Not m_boolLoadConfigProcessSucceded) Then Exit Sub
        CheckFlockNumber()


        LoadRelaysLayout()
        m_boolLoadConfigProcessSucceded = True
    End Sub
    ''' <summary>
    ''' Reads the configuration table through late binding. It sets the success flag from the read,
    ''' and on success stores the temperature and length units, empty house mode, and vent and
    ''' tunnel levels.
    ''' </summary>
    Private Sub LoadControllerConfigData()
        Dim controller_configuration As Object = New AC2000_Broiler.Configuration
        controller_configuration.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = controller_configuration.ReadData(ControlNumber, 0)
        If (Not m_boolLoadConfigProcessSucceded) Then Exit Sub
        controller_configuration.CopyData(DalnoMex.DataDirection.FromControllerToPC)

        m_objTablesConfigurator.TemperatureUnit = controller_configuration.ConfigTempUnit
        m_enumEmptyHouse = CType(controller_configuration.EmptyHouse, YES_NO)
        m_objTablesConfigurator.LengthUnit = controller_configuration.lengthunit
        m_objTablesConfigurator.VentLevel = controller_configuration.Levels
        m_objTablesConfigurator.TunnelLevel = controller_configuration.TunnelsLevel
    End Sub
    ''' <summary>
    ''' Reads the system variables table and stores the pressure unit on success. Later tables and
    ''' main screen conversions pick it up from the configurator.
    ''' </summary>
    Private Sub GetControllerPressureUnit()
        Dim controller_system_variables As Object = New AC2000_Broiler.InstSystemVariables
        controller_system_variables.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = controller_system_variables.ReadData(ControlNumber, 0)
        If (Not m_boolLoadConfigProcessSucceded) Then Exit Sub
        controller_system_variables.CopyData(DalnoMex.DataDirection.FromControllerToPC)
        m_objTablesConfigurator.PressureUnit = controller_system_variables.PressureUnitValue
    End Sub


    ''' <summary>
    ''' On major 8 or more, the sensor temperature limit is always ENABLED. On earlier AC_Pro_2 and
    ''' AC_Pro_2_Plus firmware it comes from the controller. For other types the configurator keeps
    ''' its previous value. The min/max mode is always stored and logged.
    ''' </summary>
    Private Sub GetControllerCommSettingData()
        Dim controller_communicatin_sensors_limit As Object = New AC2000_Broiler.CommSetting
        controller_communicatin_sensors_limit.InitializeTable(m_objTablesConfigurator)
        m_boolLoadConfigProcessSucceded = controller_communicatin_sensors_limit.ReadData(ControlNumber, 0)
        If (Not m_boolLoadConfigProcessSucceded) Then Exit Sub
        controller_communicatin_sensors_limit.CopyData(DalnoMex.DataDirection.FromControllerToPC)
        If m_intControllerVerMajor >= 8 Then
            m_objTablesConfigurator.SensorTemperatureLimit = AC2000_Broiler.SensorsTemperatureLimits.ENABLED
        ElseIf ControlType = ControllerType.AC_Pro_2 Or ControlType = ControllerType.AC_Pro_2_Plus Then
            m_objTablesConfigurator.SensorTemperatureLimit = controller_communicatin_sensors_limit.DefSensorTemperatureLimit
        End If

        m_objTablesConfigurator.MinMaxMode = controller_communicatin_sensors_limit.DefMinMax
        WriteLoggerFile("cController_AC2000Broiler-ReceiveOnce", "GetControllerCommSettingData", m_intControllerNumber, 0, "Mi / Max Mode: " & m_objTablesConfigurator.MinMaxMode.ToString(), 0, False, False, "", False, False)

    End Sub
    Private Sub LoadSensorsLayout()
        Dim sensors_layout_table As New AC2000_Broiler.InstRelayLayout
        Try
            sensors_layout_table.InitializeTable(m_objTablesConfigurator)
            sensors_layout_table.ReadData(ControlNumber, 0)
            sensors_layout_table.CopyData(DalnoMex.DataDirection.FromControllerToPC)
            m_listIntRelaysLayout.AddRange(sensors_layout_table.InstalledRelaysFuncs)
        Catch ex As Exception
            WriteErrorToFile("AC2000_Broiler", "LoadRelaysLayout", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Appends the installed relay function codes to m_listIntRelaysLayout. The read result is not
    ''' checked here. An exception is logged and leaves the list as it was.
    ''' </summary>
    Private Sub LoadRelaysLayout()
        Dim relay_layout_table As New AC2000_Broiler.InstRelayLayout
        Try
            relay_layout_table.InitializeTable(m_objTablesConfigurator)
            relay_layout_table.ReadData(ControlNumber, 0)
            relay_layout_table.CopyData(DalnoMex.DataDirection.FromControllerToPC)
            m_listIntRelaysLayout.AddRange(relay_layout_table.InstalledRelaysFuncs)
        Catch ex As Exception
            WriteErrorToFile("AC2000_Broiler", "LoadRelaysLayout", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' These overrides return fixed values: no setpoint button, no hot key table, no hot key
    ''' removal, and an empty group name.
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        Return False
    End Function

    Public Overrides Function CreateHotKey(ByVal HotKeyNumber As Byte, ByVal HotKeyReadCompleteOK As Action(Of Integer()), ByVal HotKeyReadCompleteFailed As Action(Of Integer()), ByVal HotKeyRemoved As Action(Of Integer())) As Object
        Return Nothing
    End Function

    Public Overrides Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean
        Return False
    End Function
    Public Overrides Function GetDeviceGroupName(ByVal GroupId As Byte) As String
        Return ""
    End Function

    ''' <summary>
    ''' Counts installed relays of a group by matching upper-cased substrings of the names in
    ''' _RelaysLayout, skipping empty slots. For example, HEAT 1 LOW counts for Heat. Heat adds the
    ''' LOW and HIGH counts, so a name containing both words counts twice. Unknown groups return 0.
    ''' </summary>
    Protected Overrides Function GetTotalInstalledDevicesForGroup(ByVal DeviceGroupName As String, Optional ByVal _TypeOfIO As DalnoMex.TypeOfIO = DalnoMex.TypeOfIO.Relay) As Integer
        Select Case DeviceGroupName
            Case "Heat"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("HEAT") And x.ToUpper.Contains("LOW")) + CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("HEAT") And x.ToUpper.Contains("HIGH"))
            Case "RadiantLow"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("LOW"))
            Case "RadiantHigh"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("HIGH"))
            Case "TunnelFan"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("GROUP"))
            Case "StirFan"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("CIRCULATION"))
            Case "Cool"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("COOL"))
            Case "Fogger"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("FOGGER"))
            Case "TunnelOpen"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("TUNNEL") And x.ToUpper.Contains("OPEN"))
            Case "CurtainOpen"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("CURT") And x.ToUpper.Contains("OPEN"))
            Case "InletOpen"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("INLET") And x.ToUpper.Contains("OPEN"))
            Case "ExtraSystem"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("EXTRA"))
            Case "Feed"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("FEED"))
            Case "Light"
                Return CType(_RelaysLayout, Object()).Where(Function(y) y IsNot Nothing).Count(Function(x) x.ToUpper.Contains("LIGHT"))
        End Select
        Return 0
    End Function
    ''' <summary>
    ''' Get the max number of device that supported by the controller for the device group that request
    ''' </summary>
    ''' <param name="DeviceGroupName"></param>
    ''' <returns>-1 in the case that the controller not supported unliimt number of devices in the type that requested
    ''' number of max devices for the device type that requested (not includes the not connected devices)</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetMaxDevicesForGroup(ByVal DeviceGroupName As String, Optional ByVal _TypeOfIO As DalnoMex.TypeOfIO = DalnoMex.TypeOfIO.Analog) As Integer
        ' Temperature is a fixed 6 sensors. Every other group counts names in
        ' m_listStrRelaysEnglishNames with the same substring rules as
        ' GetTotalInstalledDevicesForGroup. The maximum is therefore the number of relay codes of
        ' that kind that the language data defines.
        Select Case DeviceGroupName
            Case "Temperature"
                Return 6           'Max sensors
            Case "Heat"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("HEAT") And x.ToUpper.Contains("LOW")) + m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("HEAT") And x.ToUpper.Contains("HIGH"))
            Case "RadiantLow"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("LOW"))
            Case "RadiantHigh"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("RADIANT") And x.ToUpper.Contains("HIGH"))

            Case "TunnelFan"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("GROUP"))
            Case "StirFan"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("CIRCULATION"))
            Case "Cool"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("COOL"))

            Case "Fogger"

                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("FOGGER"))
            Case "TunnelOpen"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("TUNNEL") And x.ToUpper.Contains("OPEN"))
            Case "CurtainOpen"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("CURT") And x.ToUpper.Contains("OPEN"))
            Case "InletOpen"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("INLET") And x.ToUpper.Contains("OPEN"))

            Case "ExtraSystem"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("EXTRA"))

            Case "Feed"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("FEED"))
            Case "Light"
                Return m_listStrRelaysEnglishNames.AsEnumerable.Count(Function(x) x.ToUpper.Contains("LIGHT"))
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Reads the controller clock table, sets its time to 23:59 and writes it back. This moves the
    ''' controller clock just before midnight for the test run.
    ''' </summary>
    Protected Overrides Sub UpdateControllerTimeToMidnightForBITest()
        'this timer will change the next alarm test if it happmens during midnight
        Dim ACTimeTableBI As New AC2000_Broiler.ACTimeTable

        Dim t As cTable = ACTimeTableBI
        InitializeRequestedTableObject(t, "Time")
        ACTimeTableBI = CType(t, AC2000_Broiler.ACTimeTable)
        ACTimeTableBI.ReadData(m_intControllerNumber, 0)
        ACTimeTableBI.CopyData(DalnoMex.DataDirection.FromControllerToPC)
        ACTimeTableBI.Time = FromTimeToNum("23:59")
        ACTimeTableBI.CopyData(DalnoMex.DataDirection.FromPCToController)
        ACTimeTableBI.TransmitData(m_intControllerNumber, 0)
        DisposeObject(ACTimeTableBI)
    End Sub

    ''' <summary>
    ''' Reads the mortality update table, adds random mortality and culled counts, and transmits it
    ''' back. Random.Next(1, 199) excludes its upper bound, so each count is between 1 and 198.
    ''' </summary>
    Protected Overrides Sub UpdateMortalityForBITest()
        Dim Rnd As New Random
        Dim MortalityTable As New AC2000_Broiler.NewMortalityUpdate
        MortalityTable.InitializeTable(m_objTablesConfigurator)
        MortalityTable.ReadData(m_intControllerNumber, 0)
        MortalityTable.CopyData(DalnoMex.DataDirection.FromControllerToPC)
        MortalityTable.AddMortality = Rnd.Next(1, 199)
        MortalityTable.AddedCulled = Rnd.Next(1, 199)
        MortalityTable.CopyData(DalnoMex.DataDirection.FromPCToController)

        MortalityTable.TransmitData(m_intControllerNumber, 0)
        DisposeObject(MortalityTable)
        DisposeObject(Rnd)
    End Sub

End Class
