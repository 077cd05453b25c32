' Reads a Platinum Pro controller's hardware setup and stores it in the shared configurator and
' the tables configurator. The setup covers the system configuration, the output and input device
' group definitions, the IO map and the unit and ventilation settings. Each read follows one
' sequence: build a command object, call InitializeTable on m_objTablesConfigurator, call
' GetCommandSize, call ReadData for m_intControllerNumber, then call CopyData. Most steps report
' through the shared flag m_boolLoadConfigProcessSucceded, which later steps check before they go
' on. Signatures kept by m_objConfigurator decide whether the controller is read again, and a
' signature is saved only after a successful read.
Imports DalnoMex
Imports SolnoLio
Imports PlatinumPro
Imports ControllerConfiguration
Imports DevicesGroupsManager

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController

    ''' <summary>
    ''' Built again on each LoadControllerHardwareMap call. If the constructor throws, the field
    ''' keeps whatever value it held before.
    ''' </summary>
    Private m_objTablesFactory As PlatinumPro.PlatinumProTableFactory
    ''' <summary>
    ''' Holds the cached configurations and their signatures. It must be set before any load method
    ''' runs, and only LoadControllerHardwareMap checks it for Nothing.
    ''' </summary>
    Private m_objConfigurator As ControllerConfiguration.clsControllerConfiguratorManager
    ''' <summary>
    ''' Replaced only when both the output and the input group definitions were read successfully.
    ''' </summary>
    Private m_objDevicesGroupsDefinition As DevicesGroup

    ''' <summary>
    ''' Returns False only when the configurator is missing or the system config read fails. A
    ''' failure to create the factory is logged but does not stop the load.
    ''' </summary>
    Public Overrides Function LoadControllerHardwareMap() As Boolean
        Dim objSystemConfig As ControllerSystemConfigurationCommand

        Try
            m_objTablesFactory = New PlatinumPro.PlatinumProTableFactory(m_enumControllerType, ControllerInfo.ControllerMemoryVersion, m_objProgramConfigData)
        Catch ex As Exception
            WriteErrorToFile("Platinum Pro", "LoadControllerHardwareMap", m_intControllerNumber, 0, "Failed To Create 'PlatinumProTableFactory' object: " & vbNewLine & ex.ToString())
        End Try
        If m_objTablesFactory Is Nothing Then
            WriteErrorToFile("Platinum Pro", "LoadControllerHardwareMap", m_intControllerNumber, 0, "Failed To Create 'PlatinumProTableFactory' object: m_objTablesFactory is nothing")
        End If

        ' Reset here so that a failure left by an earlier step does not carry over;
        ' ReadSystemConfig may clear it again.
        m_boolLoadConfigProcessSucceded = True
        If m_objConfigurator Is Nothing Then
            WriteErrorToFile("Platinum Pro", "LoadControllerHardwareMap", m_intControllerNumber, 0, "Object: m_objConfigurator is nothing")
            m_boolLoadConfigProcessSucceded = False
            Return m_boolLoadConfigProcessSucceded
        End If

        'Load Configuration
        If (m_objConfigurator.SignatureHasChanged(SignatureType.HardwareMapSignature)) Then

            ' An exception thrown here, outside ReadSystemConfig, is logged but leaves the flag
            ' unchanged.
            Try
                objSystemConfig = New ControllerSystemConfigurationCommand
                ReadSystemConfig(objSystemConfig)     'Read Configuration from Controller
                ' The configurator is updated only from a successful read, so a failed read keeps
                ' the previously cached system configuration.
                If m_boolLoadConfigProcessSucceded Then
                    m_objConfigurator.UpdateConfiguration(ConfigurationType.SystemConfigurationType, objSystemConfig.GetConfiguration(ConfigurationData.ConfigurationType.SystemConfigurationType))
                End If
            Catch ex As Exception
                WriteErrorToFile("Platinum Pro", "LoadControllerHardwareMap", m_intControllerNumber, 0, "Failed To get System Config")
            End Try
        End If

        'Assign The Configurator To the tables
        m_objTablesConfigurator.Configurator = m_objConfigurator

        ' Also returns True when the signature is unchanged and no read took place.
        Return m_boolLoadConfigProcessSucceded
    End Function

#Region "Read System Config"
    ''' <summary>
    ''' Follows the common read sequence and reports only through m_boolLoadConfigProcessSucceded,
    ''' which any exception sets to False.
    ''' </summary>
    Private Sub ReadSystemConfig(ByRef SystemConfig As ControllerSystemConfigurationCommand)
        Try
            SystemConfig.InitializeTable(m_objTablesConfigurator)
            ' If GetCommandSize returns False, the load is marked failed without attempting a
            ' read.
            If GetCommandSize(SystemConfig) Then
                m_boolLoadConfigProcessSucceded = SystemConfig.ReadData(m_intControllerNumber)
                If (m_boolLoadConfigProcessSucceded) Then
                    ' Runs only after ReadData succeeds, so a failed read copies nothing.
                    SystemConfig.CopyData()
                End If
            Else
                m_boolLoadConfigProcessSucceded = False
            End If
        Catch ex As Exception
            WriteErrorToFile(Me.GetType().Name, "ReadSystemConfig", m_intControllerNumber, 0, ex.ToString())
            m_boolLoadConfigProcessSucceded = False
        End Try
    End Sub
#End Region

#Region "Load DevicesGroups Definition Functions"
    ''' <summary>
    ''' Load Devices Group Definition
    ''' </summary>
    Public Overrides Function LoadDevicesGroupDefinition() As Boolean
        Dim objDevicesGroupsDefinition As DevicesGroup

        m_boolLoadConfigProcessSucceded = True
        ' Skips the read only when the signature is unchanged and the new DB file exists. If
        ' either condition fails, the definitions are read again. `And` evaluates both operands.
        If (Not m_objConfigurator.SignatureHasChanged(SignatureType.HardwareMapSignature)) And m_objDevicesGroupsManager.NewDBFileExist Then
            Return m_boolLoadConfigProcessSucceded
        End If


        ' The signature is saved only after both definitions were read, so a failed read is
        ' retried on the next load.
        objDevicesGroupsDefinition = New DevicesGroup

        'Load Ouput Devices Group definition
        LoadOutputDevicesGroupDefinition(objDevicesGroupsDefinition)
        ' The input definition is read only if the output read succeeded. It is written into the
        ' same DevicesGroup object.
        If m_boolLoadConfigProcessSucceded Then
            'Load Input Device Group definition
            LoadInputDevicesGroupDefinition(objDevicesGroupsDefinition)
        End If

        If m_boolLoadConfigProcessSucceded Then
            ' The new definition and the saved signature are committed together, so a partial read
            ' leaves the previous definition in place.
            m_objDevicesGroupsDefinition = objDevicesGroupsDefinition
            m_objConfigurator.SaveSignature(SignatureType.HardwareMapSignature)
        End If

        ' Assigned even when the read failed.
        m_objTablesConfigurator.Configurator = m_objConfigurator
        Return m_boolLoadConfigProcessSucceded
    End Function

    ''' <summary>
    '''     Load Ouput Devices Group definition
    ''' </summary>
    Public Overrides Function LoadOutputDevicesGroupDefinition(ByRef DevicesGroupsDefinition As DevicesGroup) As Boolean
        Dim objDevicesGroupsDefinition As ControllerOutputDevicesGroupsDefinition

        objDevicesGroupsDefinition = New ControllerOutputDevicesGroupsDefinition
        ' This helper sets m_boolLoadConfigProcessSucceded, and the next line checks it.
        ReadControllerOutputGroupDefinition(objDevicesGroupsDefinition)
        If m_boolLoadConfigProcessSucceded Then
            DevicesGroupsDefinition.OutputDevicesGroupMap = objDevicesGroupsDefinition.GetConfiguration(ConfigurationData.ConfigurationType.OutputDevicesGroupType)
        End If

        Return m_boolLoadConfigProcessSucceded
    End Function


    ''' <summary>
    ''' Load Output Devices Definition
    ''' </summary>
    Private Sub ReadControllerOutputGroupDefinition(ByRef objGrouDef As ControllerOutputDevicesGroupsDefinition)
        Try
            objGrouDef.InitializeTable(m_objTablesConfigurator)
            If GetCommandSize(objGrouDef) Then
                m_boolLoadConfigProcessSucceded = objGrouDef.ReadData(m_intControllerNumber)
                If (m_boolLoadConfigProcessSucceded) Then
                    objGrouDef.CopyData()
                End If
            Else
                m_boolLoadConfigProcessSucceded = False
            End If
        Catch ex As Exception
            ' Logs the table command of the failing object together with the exception.
            WriteErrorToFile(Me.GetType().Name, "ReadControllerobjGrouDef", m_intControllerNumber, objGrouDef.TableCmd, ex.ToString())
            m_boolLoadConfigProcessSucceded = False
        End Try
    End Sub
    ''' <summary>
    '''     Load Input Devices Group definition
    ''' </summary>
    Public Overrides Function LoadInputDevicesGroupDefinition(ByRef DevicesGroupsDefinition As DevicesGroup) As Boolean
        Dim objDevicesGroupsDefinition As ControllerInputDevicesGroupsDefinition

        objDevicesGroupsDefinition = New ControllerInputDevicesGroupsDefinition
        ReadControllerInputGroupDefinition(objDevicesGroupsDefinition)
        If m_boolLoadConfigProcessSucceded Then
            ' The input group map is stored in InoutDevicesGroupMap.
            DevicesGroupsDefinition.InoutDevicesGroupMap = objDevicesGroupsDefinition.GetConfiguration(ConfigurationData.ConfigurationType.InputDevicesType)
        End If
        Return m_boolLoadConfigProcessSucceded
    End Function

    Private Sub ReadControllerInputGroupDefinition(ByRef objGrouDef As ControllerInputDevicesGroupsDefinition)
        Try
            objGrouDef.InitializeTable(m_objTablesConfigurator)
            If GetCommandSize(objGrouDef) Then
                m_boolLoadConfigProcessSucceded = objGrouDef.ReadData(m_intControllerNumber)
                If (m_boolLoadConfigProcessSucceded) Then
                    objGrouDef.CopyData()
                End If
            Else
                m_boolLoadConfigProcessSucceded = False
            End If
        Catch ex As Exception
            WriteErrorToFile(Me.GetType().Name, "ReadControllerobjGrouDef", m_intControllerNumber, objGrouDef.TableCmd, ex.ToString())
            m_boolLoadConfigProcessSucceded = False
        End Try
    End Sub
#End Region

#Region "Load IO MAP"
    ''' <summary>
    ''' Load Ouput Devices Map
    ''' </summary>
    Public Overrides Function LoadIOMap() As Boolean
        ' Returns True only when a fresh map was read and saved. An unchanged signature gives
        ' False, meaning nothing new was loaded.
        If m_objConfigurator.SignatureHasChanged(SignatureType.IOMapSignature) Then
            Dim objIOMap As IOMap = New IOMap()
            ' The result is not checked here; the check for Nothing below decides whether the map
            ' is saved.
            LoadOutputDevicesMap(objIOMap)
            ' For example, with memory version 7 the inputs come from a separate read. With
            ' version 8 or higher, LoadOutputDevicesMap fills them from the output device map
            ' command.
            If (m_intControllerMemoryVersion < 8) Then
                If Not LoadInputDevicesMap(objIOMap) Then
                    Return False
                End If
            End If


            If Not objIOMap Is Nothing Then
                With m_objConfigurator
                    .UpdateConfiguration(ConfigurationType.IOMapType, objIOMap)
                    m_objDevicesGroupsManager.LoadIOMap(.GetConfiguration(ConfigurationType.IOMapType))
                    ' Runs after the devices groups manager has taken the new map, so the relay
                    ' test layout is built from it.
                    InitRelaysTestLayout()
                    ' The signature is saved last, so a failure at any earlier step causes a new
                    ' read on the next call.
                    .SaveSignature(SignatureType.IOMapSignature)
                End With
                Return True

            End If
        ElseIf m_ObjRelayTestLayoutManager Is Nothing Then
            ' The first load of this object (a restart) with the signature unchanged: the devices
            ' groups manager and the relay test take the IO map saved under it.
            m_objDevicesGroupsManager.LoadIOMap(m_objConfigurator.GetConfiguration(ConfigurationType.IOMapType))
            InitRelaysTestLayout()
        End If
        ' Reached when the signature is unchanged, and also when objIOMap is Nothing.
        Return False
    End Function


    'Load Outputs IO MAP
    Public Overrides Function LoadOutputDevicesMap(ByRef IOMap As IOMap) As Boolean
        Dim objControllerOutputDeviceMap As ControllerOutputDeviceMap

        ' When the signature is unchanged, the passed map is handed to DisposeObject and False is
        ' returned.
        If m_objConfigurator.SignatureHasChanged(SignatureType.IOMapSignature) Then
            objControllerOutputDeviceMap = New ControllerOutputDeviceMap()
            If ReadControllerDeviceMapFromController(objControllerOutputDeviceMap) Then
                'Copy Configuration Data to IO Map 
                IOMap.OutputDevicesMap = objControllerOutputDeviceMap.GetConfiguration(ConfigurationData.ConfigurationType.OutputDevicesType)

                If Not (m_intControllerMemoryVersion < 8) Then
                    ' For memory version 8 or higher, this command also carries the input devices
                    ' map.
                    IOMap.InoutDevicesMap = objControllerOutputDeviceMap.GetConfiguration(ConfigurationData.ConfigurationType.InputDevicesType)
                End If

                Return True
            End If
        End If
        ' Reached when the signature is unchanged or the read failed.
        DisposeObject(IOMap)
        Return False

    End Function

    ''' <summary>
    ''' Does not touch m_boolLoadConfigProcessSucceded; the result is given only by its return
    ''' value.
    ''' </summary>
    Private Function ReadControllerDeviceMapFromController(ByRef DeviceMap As ControllerOutputDeviceMap) As Boolean
        Dim objOutputDeviceMap As ControllerOutputDeviceMap
        Try
            objOutputDeviceMap = DeviceMap
            objOutputDeviceMap.InitializeTable(m_objTablesConfigurator)
            If GetCommandSize(objOutputDeviceMap) Then
                If objOutputDeviceMap.ReadData(m_intControllerNumber) Then
                    objOutputDeviceMap.CopyData()
                    Return True
                End If
            Else
                ' Only a GetCommandSize failure is logged here. A ReadData that returns False
                ' falls through to return False without a log entry.
                WriteErrorToFile(Me.GetType().Name, "ReadControllerDeviceMap", m_intControllerNumber, objOutputDeviceMap.TableCmd, "Failed To load Controller IO Mapping")
            End If
        Catch ex As Exception
            WriteErrorToFile(Me.GetType().Name, "ReadControllerDeviceMap", m_intControllerNumber, objOutputDeviceMap.TableCmd, ex.ToString())
        End Try
        Return False


    End Function

    ' Load Inputs IO Map
    Public Overrides Function LoadInputDevicesMap(ByRef IOMap As IOMap) As Boolean
        Dim objControllerSensorsMap As ControllerInputDevicesMap

        ' When the signature is unchanged, returns the flag as earlier steps left it.
        If m_objConfigurator.SignatureHasChanged(SignatureType.IOMapSignature) Then
            'Load Sensors Map
            objControllerSensorsMap = New ControllerInputDevicesMap()
            ' The table is initialized here, not inside ReadControllerSensorsMap as in the other
            ' readers, so that helper expects an initialized table.
            objControllerSensorsMap.InitializeTable(m_objTablesConfigurator)
            ReadControllerSensorsMap(objControllerSensorsMap)

            If m_boolLoadConfigProcessSucceded Then
                'Copy Configuration Data to IO Map 
                Try
                    ' An exception here is ignored. The IO map keeps its previous input map and
                    ' the flag stays True.
                    IOMap.InoutDevicesMap = objControllerSensorsMap.GetConfiguration(ConfigurationData.ConfigurationType.InputDevicesType)
                Catch ex As Exception

                End Try

            End If
        End If

        Return m_boolLoadConfigProcessSucceded
    End Function

    Private Sub ReadControllerSensorsMap(ByRef SensorsMap As ControllerInputDevicesMap)


        Try
            If GetCommandSize(SensorsMap) Then
                m_boolLoadConfigProcessSucceded = SensorsMap.ReadData(m_intControllerNumber)

                If (m_boolLoadConfigProcessSucceded) Then
                    SensorsMap.CopyData()
                End If

            Else
                m_boolLoadConfigProcessSucceded = False
            End If

        Catch ex As Exception
            ' The log entry uses 0 for the table command.
            WriteErrorToFile(Me.GetType().Name, "ReadControllerDeviceMap", m_intControllerNumber, 0, ex.ToString())
            m_boolLoadConfigProcessSucceded = False
        End Try

    End Sub
#End Region

#Region "ReciveOnce Functions"
    ''' <summary>
    ''' Loads the install data, then copies the unit, zone, ventilation and feed settings from the
    ''' program config to the tables configurator. The copy happens only when the install data load
    ''' leaves the flag True.
    ''' </summary>
    Public Overrides Sub ReceiveOnce()
        ' Reset first so that only the install data load decides whether the settings are copied.
        m_boolLoadConfigProcessSucceded = True
        Try
            LoadControllrtInstallData()
            If m_boolLoadConfigProcessSucceded Then
                VentAndCurtainsLevelBL()
                m_objTablesConfigurator.LengthUnit = m_objProgramConfigData.LengthUnit
                m_objTablesConfigurator.CapacityUnit = m_objProgramConfigData.CapacityUnit
                m_objTablesConfigurator.WeightUnit = m_objProgramConfigData.WeightUnit
                m_objTablesConfigurator.TemperatureUnit = m_objProgramConfigData.TemperatureUnit
                m_objTablesConfigurator.SpeedUnit = m_objProgramConfigData.SpeedUnit
                m_objTablesConfigurator.PressureUnit = m_objProgramConfigData.PressureUnit

                m_objTablesConfigurator.GrowingZone = m_objProgramConfigData.GrowingZone

                m_objTablesConfigurator.FeedCycleInCycle = m_objProgramConfigData.FeedCycleInCycle
                m_objTablesConfigurator.FirstTunnelLevel = m_objProgramConfigData.FirstTunnelLevel
                m_objTablesConfigurator.NaturalVentilation = m_objProgramConfigData.NaturalVentilation
                m_objTablesConfigurator.MinimumVentilation = m_objProgramConfigData.MinimumVentilation
                m_objTablesConfigurator.TunnelVentilation = m_objProgramConfigData.TunnelVentilation
                m_objTablesConfigurator.FeedScaleFlag = m_objProgramConfigData.FeedScaleFlag
                m_objTablesConfigurator.FeedArea = m_objProgramConfigData.FeedArea
                m_objTablesConfigurator.EnableChill = m_objProgramConfigData.EnableChill
                m_objTablesConfigurator.AdvanceFeed = m_objProgramConfigData.AdvanceFeed
            End If

            ' Assigned even when the install data load failed.
            m_objTablesConfigurator.Configurator = m_objConfigurator

        Catch ex As Exception
            WriteErrorToFile("PlatinumPro", "ReceiveOnce", m_intControllerNumber, 0, ex.ToString())
            ' An exception clears the flag, so callers see the load as failed.
            m_boolLoadConfigProcessSucceded = False
        End Try

    End Sub

#End Region


End Class
