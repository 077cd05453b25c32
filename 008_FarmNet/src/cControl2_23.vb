Imports FarmNet.modGlobals
Imports Ralsator
Imports DalnoMex
Imports Communication
Imports SolnoLio

Partial Public Class cControl2_23
    Inherits BasePlatinumController


#Region ":::::::::::::::::::::: define Variables :::::::::::::::::::::::::::::::::::"

    Public password As Password
    Protected default_nof_status_rows As Int16 = 14
    Protected default_nof_sensors_rows As Int16 = 23
    Protected default_nof_relays_rows As Int16 = 30
    Protected NOF_TEMPRATURE_SENSOR As Int16 = 18 'Rel 2.65
    Protected Const HIDEN As Boolean = False
    Protected Const DISPLAYED As Boolean = True

    Protected _PCI As Object
    Protected m_objRelaysLanguage As DalnoMex.MyCol

    ''' <summary>
    ''' List of Setting tables per different controller types
    ''' That list's used to add this tables ,that is not IN the siecialcontroller MAIN tables list
    ''' </summary>
    ''' <remarks>Because by CSV there is no real structure in database,
    ''' to be able to know the right Setting table per same controller type,
    ''' im use matrix's col and in order to init the current contriller setting part,
    ''' using this list will do the job
    ''' </remarks>
    Protected m_strListSettingTablesList As New List(Of String)

    Protected m_enumSideVentSelection As SIDE_VENT

    ''' <summary>
    ''' Gets a value indicating whether this instance is breeder.
    ''' </summary>
    ''' <value>
    ''' true if this instance is breeder; otherwise, false.
    ''' </value>
    Public Overrides ReadOnly Property IsBreeder As Boolean
        Get
            ' Only these four controller types report as breeder; every other type returns
            ' False.
            Select Case m_enumControllerType
                Case CType(1102, ControllerType),
                     CType(1109, ControllerType),
                     CType(1113, ControllerType),
                     CType(1116, ControllerType)
                    Return True
            End Select
            Return False
        End Get

    End Property

#End Region


    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)

        ' Both arrays have 81 slots (0 to 80); RelaysTable reads only slots 1 to 80.
        _RelaysLayout = New Object(80) {}
        _RelaysStatus = New RelayStatus(80) {}
        m_objTablesConfigurator = New PP2_23TablesPreferencesInitiatorObj(_objCommincationMessageAssembly)
        m_listStrHotHeysCaptionKeys.Add(3, "HK_ScalesAndFeed")

        '======================== BH5 ==================================
        m_listLightMainScreenKeyToLightDeviceID = New Dictionary(Of MainScreenParametersKeys, Int16)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LIGHT1_ON_OFF_BH5, 144)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LIGHT2_ON_OFF_BH5, 145)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LIGHT3_ON_OFF_BH5, 146)
        m_listLightMainScreenKeyToLightDeviceID.Add(MainScreenParametersKeys.LIGHT4_ON_OFF_BH5, 147)
        '======================== BH5 ==================================

        'Ver 4.03
        m_objTablesConfigurator.ProductionType = PP_ProductionType.PRODUCTION_BROILER
        CreateMainScreenObject()
    End Sub

    Protected Overrides Sub SetLanguageForDevices()
        ' The previous relay-name collection is disposed before a new one is built for the
        ' current language.
        DisposeObject(m_objRelaysLanguage)

        m_objRelaysLanguage = New DalnoMex.MyCol(config_set.global_set.languageIndex)
        m_objRelaysLanguage.RemoveAll()
        For index = 1 To m_objLanguageControl.Count()
            ' Each entry is tried on its own, so an exception on one key is swallowed and the
            ' rest are still processed.
            Try
                ' Only keys containing "RelayCode_" are kept as relay names.
                If m_objLanguageControl.GetKey(index).Contains("RelayCode_") Then
                    m_objRelaysLanguage.Add(m_objLanguageControl.Item(index), m_objLanguageControl.GetKey(index))
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

    Protected Overrides Sub SetLanguageForDevices(DevicesList As List(Of List(Of String)), ZonesList As List(Of List(Of String)))
        ' Builds the same relay-name list as the parameterless overload.
        DisposeObject(m_objRelaysLanguage)

        m_objRelaysLanguage = New DalnoMex.MyCol(config_set.global_set.languageIndex)
        m_objRelaysLanguage.RemoveAll()
        For index = 1 To m_objLanguageControl.Count()
            Try
                If m_objLanguageControl.GetKey(index).Contains("RelayCode_") Then
                    m_objRelaysLanguage.Add(m_objLanguageControl.Item(index), m_objLanguageControl.GetKey(index))
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub

#Region " ::::::::::::::::::MESSAGE ASSAMBBLY :::::::::::::::::::::: "

    Public ReadOnly Property MessageAssembly() As Object
        Get
            Return m_objCommincationMessageAssembly
        End Get
    End Property

#End Region ' MESSAGE ASSAMBBLY 

#Region " ::::::::::::::::::::: MAIN_SCREEN ::::::::::::::::::::::::::"

    Public Overrides ReadOnly Property RelaysTable() As Object()
        Get
            ' If no relay qualifies, ReDim never runs and the property returns Nothing rather
            ' than an empty array, so callers must check for Nothing.
            Dim _Output() As Object
            Dim index2 As Integer = 0

            For index As Integer = 1 To _RelaysLayout.Length - 1

                ' Any nonzero relay code counts as active; slot 0 is never read because the
                ' loop starts at 1.
                If CShort(_RelaysLayout(index)) Then
                    ReDim Preserve _Output(index2)
                    _Output(increase(index2)) = _RelaysLayout(index)
                End If
            Next
            Return _Output
        End Get
    End Property
    ''' <summary>
    ''' Mains the screen relays table.
    ''' </summary>
    ''' <value>The main screen relays table.</value>
    Public Overrides ReadOnly Property RelaysTable(ByVal temperature_relayted_relays_only As Boolean) As Object()
        Get
            Dim _Output() As Object
            If temperature_relayted_relays_only Then
                Dim j As Integer = 0
                For i As Integer = 1 To _RelaysLayout.Length - 1
                    ' And evaluates both operands, so IsTemperatureRelaytedRelay is called for
                    ' every slot, including slots whose relay code is zero.
                    If CShort(_RelaysLayout(i)) <> 0 And IsTemperatureRelaytedRelay(i) Then
                        ReDim Preserve _Output(j)
                        _Output(increase(j)) = _RelaysLayout(i)
                    End If
                Next
                Return _Output
            Else
                ' Returns every slot with a nonzero relay code, not only temperature-related
                ' ones.
                Return Me.RelaysTable
            End If
        End Get
    End Property


    Public Overrides ReadOnly Property NumberOfAnalogInoutCards As Byte
        Get
            ' CByte throws OverflowException if the configurator reports more than 255 cards.
            Return CByte(m_objTablesConfigurator.NofAnalogInputCards)
        End Get
    End Property

    Public Overrides ReadOnly Property AvgTempIndex() As Integer
        Get
            Return m_intAverageTemperatureGridIndex
        End Get
    End Property


    ''' <summary>
    ''' Gets or sets a value indicating whether this instance is arm type.
    ''' For ARM types we need to check the Historical tables of ARMs special way in readhostorical table of recorders
    ''' ONLY ANOTHER LIMITED HIS TABLES ADDED FOR HIS. 
    ''' </summary>
    ''' <value>
    ''' true if this instance is arm type; otherwise, false.
    ''' </value>
    Friend Property IsArmType() As Boolean
        Get
            Return m_objTablesConfigurator.ArmControllerType
        End Get
        Set(value As Boolean)
            m_objTablesConfigurator.ArmControllerType = value
        End Set

    End Property

    ''' <summary>
    ''' Reads and displays main screen table and displays in main screen
    ''' </summary>
    ''' <returns>True if operation succeed, False othrwsie</returns>
    ''' <remarks>
    ''' Must be overridden in specific controller to read and display the main screen content
    ''' This function is executed in MainScreen thread
    ''' </remarks>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        WriteLoggerFile("2.23", "ReadAndDisplayMainScreenData", , , "START", , config_set.DebugSet.LogMainScreenThread)

        ' A major version of 0 is reported as unsupported and no read is attempted.
        If m_intControllerVerMajor = 0 Then
            WriteLoggerFile("2.23", "ReadAndDisplayMainScreenData", , , "END", , config_set.DebugSet.LogMainScreenThread)
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_NOT_SUPPORTED_BY_DEVICE
        End If

        Try
            ' On read failure this returns before the reset below, so parameter values from
            ' the previous pass are not cleared here.
            If Not ReadMainScreenTable() Then Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_FAILED 'Not Connected
        Catch ex As Exception
            WriteErrorToFile("2.23 Controller", "ReadAndDisplayMainScreenData", m_intControllerNumber, , ex.ToString())
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_FAILED ' Not Connected
        End Try

        Try

            'Reset all parameters values
            WriteLoggerFile("2.23", "ReadAndDisplayMainScreenData", , , "m_objMainScreenParametersManager.ResetAllParametersValues", , config_set.DebugSet.LogMainScreenThread)
            ' Values are reset before the Show calls so any key not updated in this pass is
            ' left blank instead of keeping a value from an earlier pass.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)

            'Added Rel 4.64
            _RelaysStatus = m_objMainScreen.Outputs

            ShowAlarmAndEmptyHouseStatusInMainScreen()

            ShowStatusParametersValuesInMainScreen()
            ShowSensorsParametersValuesInMainScreen()
            ShowRelaysParametersValuesInMainScreen()

            ' The grid is loaded last so it reflects all the updates made above.
            LoadMainScreenParametersToGrid()

            WriteLoggerFile("2.23", "ReadAndDisplayMainScreenData", , , "END", , config_set.DebugSet.LogMainScreenThread)
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED
        Catch ex As Exception
            WriteErrorToFile("2.23", "ReadAndDisplayMainScreenData", m_intControllerNumber, , ex.ToString())
            ' A distinct result from the read failure lets the caller tell a communication
            ' failure from a display failure.
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_DISPLAY_FAILED
        End Try
    End Function

    ''' <summary>
    ''' Reads the main screen table.
    ''' </summary>
    ''' <returns>
    ''' True/False if main screen table was read successfully
    ''' </returns>
    Protected Overridable Function ReadMainScreenTable() As Boolean
        Dim success As Boolean = True
        If m_objMainScreen.ReadMainScreen(m_intControllerNumber, config_set.comm_set.ReloadProtocolConfig) <> Communication.ProtocolError.PROTOCOL_OK Then
            success = False
        End If
        ' The reload request is cleared whether or not the read succeeded, so it is passed to
        ' one read attempt only.
        If config_set.comm_set.ReloadProtocolConfig Then
            config_set.comm_set.ReloadProtocolConfig = False
        End If
        If Not success Then
            WriteLoggerFile("2.23", "ReadMainScreenTable", , , "END", , config_set.DebugSet.LogMainScreenThread)
            Return False
        End If
        ' Data is copied only after a successful read, so a failed read leaves the previous
        ' values in the main screen object.
        m_objMainScreen.CopyData(DataDirection.READ_DATA)

        Return True
    End Function

    Public Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New MainScreen
    End Sub


#Region "::::::::::::::::::::::: Sub Functions :::::::::::::::::::::::::::::::::::"

    Protected Sub ShowAlarmAndEmptyHouseStatusInMainScreen()
        If m_enumEmptyHouse = YES_NO.YES Then
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EMPTY_HOUSE, Language("COMMON_Empty_House"), m_intControllerNumber)
        Else
            ' The alarm caption key is built by appending the status value, so status 2 looks
            ' up "COMMON_Alarm_Status2"; each status the controller can send needs a matching
            ' language key.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.EMPTY_HOUSE, Language("COMMON_Alarm_Status" & m_objMainScreen.Global_Alarm_Status), m_intControllerNumber)
        End If
        'Update Alarm led
        CheckAlarm(m_objMainScreen.Net_Alarm)


    End Sub

    Protected Overridable Sub ShowStatusParametersValuesInMainScreen()
        ' Exceptions are caught here so that sensors and relays are still shown even if a
        ' status value fails.
        Try
            'Day
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.GROWTH_DAY, m_objMainScreen.Day, m_intControllerNumber)
            ' CShort throws OverflowException if Day is beyond the Short range; the Catch
            ' below then skips every later status update in this pass.
            m_objTablesConfigurator.GrowthDay = CShort(m_objMainScreen.Day)
            'Time
            Dim _objTmp = m_objMainScreen.Time
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TIME, _objTmp, m_intControllerNumber)
            'Temprature Profile (curve)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_CURVE, m_objMainScreen.TemperatureCurve, m_intControllerNumber)
            'House Mode
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.GROWTH_MODE, m_objMainScreen.HouseMode, m_intControllerNumber)
            'Vent Mode
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.VENT_MODE, m_objMainScreen.Vent_Mode, m_intControllerNumber)

            ' The precision level is shown only in vent mode 0; in every other mode the cell
            ' is set to an empty string.
            _objTmp = ""
            If Me.m_enumVentMode = CType(0, VentMode) Then
                _objTmp = m_objMainScreen.PrecisionLevel
            End If
            'Precision Level
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PRECISION_LEVEL, _objTmp, m_intControllerNumber)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SET_POINT, m_objMainScreen.Set_Temperature, m_intControllerNumber)
            'Added Ver 4.36 There was a problem with reminders due to have vent temp in main sccren. Keep the orignal temp wen vent temp has occurred
            m_objTablesConfigurator.SetTemperature = m_objMainScreen.Set_Temperature_ForReminder  'Set_Temperature_ForReminder contains the orignal temp
            'Offset Temperature
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SET_POINT_OFFSET,
                                                                  m_objMainScreen.OffsetTemperature, m_intControllerNumber)
            'Target Pressure
            m_floatTargetPressure = m_objMainScreen.Target_Pressure
            ' The displayed target pressure is converted against ZeroPressure, while
            ' m_floatTargetPressure keeps the unconverted value.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TARGET_PRESSURE_VALUE,
                m_objMainScreen.TargetPressureConverted(m_objTablesConfigurator.ZeroPressure), m_intControllerNumber)

            'Control Flags 
            ParseMainScreenStatusFlags()

            'Cycle
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.CYCLE_COUNT, m_objMainScreen.Cycle, m_intControllerNumber)

            ' Only when this flag is set is the flock number taken from the screen; otherwise
            ' m_intFlockNumber keeps its previous value.
            If m_boolControllerVersion301AndUp Then
                m_intFlockNumber = m_objMainScreen.Flock
            End If

        Catch ex As Exception
            WriteErrorToFile("2.23 Controller", "ShowStatusParametersValuesInMainScreen", m_intControllerNumber, , ex.ToString())
        End Try
    End Sub


    ''' <summary>
    ''' Parses the main screen status flags.
    ''' </summary>
    Protected Overridable Sub ParseMainScreenStatusFlags()
        'Filter Status
        If m_enumVentMode = CType(1, VentMode) Then
            ' Humidity treatment is blanked in vent mode 1 and shown in every other mode.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HUMIDITY_TREATMENT, "", m_intControllerNumber)
        Else
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.HUMIDITY_TREATMENT, m_objMainScreen.HumidityTreatment, m_intControllerNumber)
        End If

        'Cool Pad Flush
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.POND_FLUSH, m_objMainScreen.CoolPadFlush, m_intControllerNumber)
        'Neeple Flush
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.NIPPLE_FLUSH, m_objMainScreen.NippleFlush, m_intControllerNumber)
    End Sub

#End Region ' Sub Functions

#End Region ' MAIN_SCREEN 

End Class
