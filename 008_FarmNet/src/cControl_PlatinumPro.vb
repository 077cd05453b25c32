' Drives a Platinum Pro controller: the constructor swaps the base tables configurator for a
' PP_ProTablesPreferencesInitiatorObj and maps setup menu titles to card kinds.
' CreateMainScreenObject must run before the main screen methods, because they call the late-bound
' m_objMain_Screen, which is Nothing until then. SetControllerSignatures builds the configurator
' and devices groups manager that UpdateAllSignatures and ControllerSignatureChanged then use. A
' main screen refresh reads the table, copies it from the device, resets the parameters, pushes
' status, temperature and feeder values, and fills the grid, reporting read failures apart from
' display failures.
Imports DalnoMex

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

    ''' <summary>
    ''' Only its VentMode is read here, to decide whether the precision level is shown.
    ''' </summary>
    Dim m_objProgramConfigData As cProgramConfigData
    ''' <summary>
    ''' Typed as Object, so every member call on it is late-bound and resolved at run time.
    ''' </summary>
    Private m_objMain_Screen As Object
    Dim m_listObjDataBlocksAttribute As List(Of CommunicationBlockAttribute)
    ''' <summary>
    ''' Set back to 0 whenever the main screen table is re-initialised.
    ''' </summary>
    Dim m_intCurrentMainScreenBlockIndex As Byte
    ''' <summary>
    ''' Sized by ReDim in InitMainScreenTableData from the table size.
    ''' </summary>
    Dim m_arrayByteMainScreenData() As Byte

    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
        m_boolSupportSignatureBL = True
        ' The base constructor's configurator is disposed before this model's configurator
        ' replaces it.
        Utilities.DisposeObject(m_objTablesConfigurator)
        m_objTablesConfigurator = New PP_ProTablesPreferencesInitiatorObj(_objCommincationMessageAssembly)
        m_listObjDataBlocksAttribute = New List(Of CommunicationBlockAttribute)
        m_listObjDevicesMultiLanguageNames = New List(Of List(Of String))
        m_listStrHistoryTablesName = New List(Of String)
        m_listByteCach = New List(Of Int16)
        ' Four menus, including Silo/Auger Layout, share SCALE_CARD, and each other menu has its
        ' own card kind; a repeated key here would make the Dictionary initializer throw.
        m_listenumCardsTypeMenus = New Dictionary(Of String, CARD_KIND) From {{"Scale Layout", CARD_KIND.SCALE_CARD}, {"Scale Test", CARD_KIND.SCALE_CARD}, {"Scale Calibration", CARD_KIND.SCALE_CARD}, {"Silo/Auger Layout", CARD_KIND.SCALE_CARD},
            {"Analog Sensors", CARD_KIND.ANALOG_IN_CARD}, {"Digital Sensors", CARD_KIND.DIGITAL_IN_CARD}, {"Analog Output", CARD_KIND.ANALOG_OUT_CARD}, {"Relay Layout", CARD_KIND.RELAY_CARD}}
    End Sub

    Public Overrides Sub CreateMainScreenObject()
        m_objMain_Screen = New PlatinumPro.MainScreen
    End Sub

    Protected Overrides ReadOnly Property MainScreen As Object
        Get
            Return m_objMain_Screen
        End Get
    End Property

    ''' <summary>
    ''' The configuration is loaded (system config, groups, IO map, install data) for this controller.
    ''' </summary>
    Public Overrides Function StartConfigurationLoadProcess() As Boolean
        ' Returns True at once; this override does no loading of its own.
        Return True
    End Function

    ''' <summary>
    ''' The first signature read: the configurator loads the configurations saved under these
    ''' signatures, and the devices groups of this hardware signature.
    ''' </summary>
    Public Overrides Sub SetControllerSignatures(ByVal SystemSignature As String, ByVal ProgramSignature As String, ByVal IOMapSignature As String)
        ' The farm name is chosen by the current connection type and becomes a subfolder of the
        ' settings folder.
        Dim strFarmName As String = config_set.global_set.FarmName(config_set.comm_set.conn_type)
        ' The signatures are passed in System, Program, IOMap order, the same order
        ' UpdateAllSignatures uses.
        m_objConfigurator = New ControllerConfiguration.clsControllerConfiguratorManager(DalnoMex.modConsts.SettingFolder, strFarmName, ControllerInfo, New List(Of String) From {SystemSignature, ProgramSignature, IOMapSignature})
        ' Only the system signature picks the groups file, e.g.
        ' SettingFolder\<farm>\DevicesGroups_<SystemSignature>.
        m_objDevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(IO.Path.Combine(DalnoMex.modConsts.SettingFolder, strFarmName, "DevicesGroups_" & SystemSignature))
    End Sub

    Public Overrides Sub UpdateAllSignatures(ByVal SystemSignature As String, ByVal ProgramSignature As String, ByVal IOMapSignature As String)
        ' Works on the configurator that SetControllerSignatures builds, so the list order must
        ' match the one used there.
        m_objConfigurator.CheckAndUpdateAllSignatures(New List(Of String) From {SystemSignature, ProgramSignature, IOMapSignature})
    End Sub

    ''' <summary>
    ''' True when a signature handed to the configurator differs from the saved configuration's
    ''' (cController.CheckControllerSignatureAfterTransmitTable then reloads the configuration).
    ''' </summary>
    Public ReadOnly Property ControllerSignatureChanged As Boolean
        Get
            Return m_objConfigurator.SignatureHasChanged()
        End Get
    End Property

    Public Overrides Sub InitMainScreenTableData()
        ' The table must be initialised with the configurator before its size can be queried.
        m_objMain_Screen.InitializeTable(m_objTablesConfigurator)
        ' When the size query fails, the block list, block index and buffer keep their earlier
        ' contents and only an error is logged.
        If GetCommandSize(m_objMain_Screen) Then
            m_listObjDataBlocksAttribute.Clear()
            m_listObjDataBlocksAttribute.AddRange(m_objCommincationMessageAssembly.GetBlocksData(m_objMain_Screen.TableSize))
            m_intCurrentMainScreenBlockIndex = 0
            ' VB ReDim takes an upper bound, so a TableSize of 100 gives 101 bytes, indexes 0 to
            ' 100.
            ReDim m_arrayByteMainScreenData(m_objMain_Screen.TableSize)
        Else
            Utilities.WriteErrorToFile("cControl_PlatinumPro", "InitMainScreenTableData", 0, 0, "Failed To get Main Screen Size from Controller.", 0, False, "", False)
        End If

    End Sub

    ''' <summary>
    ''' Reads the main screen table and shows its status, temperature and silo values.
    ''' </summary>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        Try
            ' A False read returns at once, so CopyData never runs on a failed read.
            If Not m_objMain_Screen.ReadData(m_intControllerNumber) Then Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_FAILED
            ' Moves the received data into the properties that the display steps read.
            m_objMain_Screen.CopyData(DataDirection.FromDevice)
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl_PlatinumPro", "ReadAndDisplayMainScreenData", m_intControllerNumber, 0, ex.ToString)
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_FAILED
        End Try
        Try
            ' Values are reset first, so a parameter this cycle does not set cannot keep last
            ' cycle's value.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)
            ShowStatusParametersValuesInMainScreen()
            UpdateTemperatureSensorsValue()
            UpdateFeedersValue()
            LoadMainScreenParametersToGrid()
            ' Success needs every display step to finish; an exception in any of them gives
            ' DISPLAY_FAILED, which callers can tell apart from a read failure.
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl_PlatinumPro", "ReadAndDisplayMainScreenData", m_intControllerNumber, 0, ex.ToString)
            Return MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_DISPLAY_FAILED
        End Try
    End Function

    Protected Sub ShowStatusParametersValuesInMainScreen()
        Try

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Growth_Day, m_objMain_Screen.Day, m_intControllerNumber)
            ' The day is stored as a Short and also handed to the tables configurator.
            m_intGrowthDay = CShort(m_objMain_Screen.Day)
            m_objTablesConfigurator.growthday = m_intGrowthDay
            Dim intCurrentTime As Object = m_objMain_Screen.Time
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Time, intCurrentTime, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Temperature_Curve, m_objMain_Screen.TemperatureCurve, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.House_Mode, m_objMain_Screen.HouseMode, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Vent_Mode, m_objMain_Screen.Vent_Mode, m_intControllerNumber)

            Dim strPrecisionLevel As Object = ""
            ' The precision level is shown only in Sealed vent mode and stays an empty string
            ' otherwise; a level of 0 is shown as a single space.
            If m_objProgramConfigData.VentMode = VentMode.Sealed Then
                strPrecisionLevel = m_objMain_Screen.PrecisionLevel
                If strPrecisionLevel = 0 Then
                    strPrecisionLevel = " "
                End If
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.PrecisionLevel, strPrecisionLevel, m_intControllerNumber)

            Dim strExtraStage As String = ""
            Dim intMemoryVersion As Object = m_objTablesConfigurator.MemoryVersion
            ' Memory versions from Core_2016 to Maxi_V18 inclusive never get the feeding suffix;
            ' for other versions, only the four FarmNet Pro types append " / " and the translated
            ' feeding word while feeding.
            If intMemoryVersion >= Memory_Version.Core_2016 AndAlso intMemoryVersion <= Memory_Version.Maxi_V18 Then
            Else
                Select Case m_enumControllerType
                    Case ControllerType.FarmNet_Pro, ControllerType.FarmNet_Pro2, ControllerType.FarmNet_Pro3, ControllerType.FarmNet_ProE

                        If m_objMain_Screen.IsFeeding = True Then
                            strExtraStage = " / " & Language("COMMON_Feeding")
                        End If
                End Select
            End If

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Set_Temperature, m_objMain_Screen.Set_Temperature & strExtraStage, m_intControllerNumber)

            ' The configurator and the current set temperature take Set_Temperature_ForReminder,
            ' not the displayed Set_Temperature text.
            m_objTablesConfigurator.SetTemperature = m_objMain_Screen.Set_Temperature_ForReminder
            m_intControllerCurrentSetTemperature = CShort(m_objMain_Screen.Set_Temperature_ForReminder)

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.TemperatureOffset, m_objMain_Screen.OffsetTemperature, m_intControllerNumber)
            m_floatTargetPressure = CSng(m_objMain_Screen.Target_Pressure)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Target_Pressure, m_objMain_Screen.Target_Pressure, m_intControllerNumber)
            ParseMainScreenStatusFlags()
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Cycle, m_objMain_Screen.Cycle, m_intControllerNumber)
            m_intFlockNumber = CInt(m_objMain_Screen.Flock)

        Catch ex As Exception
            ' The exception is logged and not rethrown, so the remaining updates are skipped while
            ' ReadAndDisplayMainScreenData still goes on and can report success.
            Utilities.WriteErrorToFile("PlatinumPro", "ShowStatusParametersValuesInMainScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)

        End Try
    End Sub

End Class
