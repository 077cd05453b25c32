' Defines serializable settings structures for communication, controller search images, main
' screen display, global application options and column widths. Most of them pair an Initialize
' that writes defaults with a copy_exist_set that merges a loaded instance into the current one.
' The merge copies a field only when Utilities.has_valid_value accepts it, so rejected fields keep
' their defaults. control_settings holds one controllers_image_settings per transport device and
' forwards copies to each. GlobalSettings hands controller names to SiteControllersNames. Every
' copy_exist_set catches its own exceptions and logs them through Utilities.WriteErrorToFile, so a
' failed merge leaves the instance partly updated instead of throwing.
Imports System.IO.Ports
Imports System.Xml
Imports DalnoMex
Imports Communication
Imports SharedMemory
Imports DevicesGroupsManager
Imports SensorsDBManager
Imports System.Security

''' <summary>
''' Communication options: serial port and modem parameters, per-transport delay times, block size,
''' protocol choice and the inbox, outbox and error folders.
''' </summary>
<Serializable()> Public Structure comm_settings
    Public baud_rate As Integer
    Public port_name As String
    Public modem_name As String
    Public conn_type As DalnoMex.Utilities.TransportDevices
    Public block_size As Integer
    Public LocalDeviceDelayTime As Integer
    Public ModemDeviceDelayTime As Integer
    Public InternetDeviceDelayTime As Integer
    Public modem_handshake As Handshake
    Public modem_hi_speed_connection As Boolean
    Public ReloadProtocolConfig As Boolean
    Public TimeToWaitForNetworkToRecoverInHours As Integer
    Public SelectedProtocol As Communication.Protocols
    Public InBoxFolder As String
    Public OutBoxFolder As String
    Public ErrorFolder As String

#Region "Public Functions"
    ''' <summary>
    ''' Sets defaults only for the delays, block size, recovery wait, protocol and folders.
    ''' baud_rate, port_name, modem_name, conn_type, modem_handshake and modem_hi_speed_connection
    ''' are not touched here, so they keep whatever value the instance already held.
    ''' </summary>
    Public Sub Initialize()
        LocalDeviceDelayTime = 2500
        ModemDeviceDelayTime = 3500
        InternetDeviceDelayTime = 7500
        ReloadProtocolConfig = False
        block_size = 256
        TimeToWaitForNetworkToRecoverInHours = 1
        SelectedProtocol = Communication.Protocols.GW_Protocol
        InBoxFolder = "C:\_Velvono_GWCM\GW_Inbox"
        OutBoxFolder = "C:\_Velvono_GWCM\GW_Outbox"
        ErrorFolder = "C:\_Velvono_GWCM\GW_Dumped"
    End Sub

    Public Sub copy_exist_set(ByVal exist_set As comm_settings)
        Try
            ' Defaults are written first, so any field the source fails to supply through
            ' has_valid_value ends up at its Initialize value rather than a stale one.
            Initialize()
            If Utilities.has_valid_value(exist_set.baud_rate, 0, 9600) Then baud_rate = exist_set.baud_rate
            If Utilities.has_valid_value(exist_set.block_size, 0, 256) Then block_size = exist_set.block_size
            If Utilities.has_valid_value(exist_set.conn_type) Then conn_type = exist_set.conn_type
            If Utilities.has_valid_value(exist_set.LocalDeviceDelayTime, , LocalDeviceDelayTime) Then LocalDeviceDelayTime = exist_set.LocalDeviceDelayTime
            If Utilities.has_valid_value(exist_set.modem_handshake) Then modem_handshake = exist_set.modem_handshake
            If Utilities.has_valid_value(exist_set.modem_name, Nothing) Then modem_name = exist_set.modem_name
            If Utilities.has_valid_value(exist_set.ModemDeviceDelayTime, , ModemDeviceDelayTime) Then ModemDeviceDelayTime = exist_set.ModemDeviceDelayTime
            If Utilities.has_valid_value(exist_set.InternetDeviceDelayTime, , InternetDeviceDelayTime) Then InternetDeviceDelayTime = exist_set.InternetDeviceDelayTime
            If Utilities.has_valid_value(exist_set.port_name, Nothing) Then port_name = exist_set.port_name
            If Utilities.has_valid_value(exist_set.modem_hi_speed_connection) Then modem_hi_speed_connection = exist_set.modem_hi_speed_connection
            If Utilities.has_valid_value(exist_set.ReloadProtocolConfig) Then ReloadProtocolConfig = exist_set.ReloadProtocolConfig
            If Utilities.has_valid_value(exist_set.TimeToWaitForNetworkToRecoverInHours, , 1) Then TimeToWaitForNetworkToRecoverInHours = exist_set.TimeToWaitForNetworkToRecoverInHours
            If Utilities.has_valid_value(exist_set.SelectedProtocol) Then SelectedProtocol = exist_set.SelectedProtocol
            If Utilities.has_valid_value(exist_set.InBoxFolder) Then InBoxFolder = exist_set.InBoxFolder
            If Utilities.has_valid_value(exist_set.OutBoxFolder) Then OutBoxFolder = exist_set.OutBoxFolder
            If Utilities.has_valid_value(exist_set.ErrorFolder) Then ErrorFolder = exist_set.ErrorFolder

            ' Keeps block_size inside 24 through C_DAFAULT_MODEM_CONN_BLOCK_SIZE by falling back
            ' to that constant at either end. A loaded value of 10 is below 24, and one above the
            ' constant is too large, so both become the constant. Values inside the range are
            ' kept.
            If block_size > C_DAFAULT_MODEM_CONN_BLOCK_SIZE Or block_size < 24 Then block_size = C_DAFAULT_MODEM_CONN_BLOCK_SIZE
            ' A protocol value of zero would survive the has_valid_value check above, so it is
            ' mapped back to GW_Protocol here.
            If SelectedProtocol = 0 Then SelectedProtocol = Communication.Protocols.GW_Protocol
        Catch ex As Exception
            ' Fields copied before the exception keep their new values, and the rest stay as
            ' Initialize left them. The error goes to the log file and is not rethrown.
            Utilities.WriteErrorToFile("clsXML", "comm_settings - copy_exit_set", 0, 0, ex.ToString, 0, False)
        End Try
    End Sub

#End Region

End Structure

''' <summary>
''' Search image for one transport device: the controller type, how many controllers were found, a
''' value in exist_controllers and their ID records.
''' </summary>
<Serializable()> Public Structure controllers_image_settings
    Public control_type As Byte
    Public comm_type_image_setting As String
    Public num_of_controllers As Integer
    Public exist_controllers As ULong
    Public exist_controllers_IDs As exist_controller_ID_Number

#Region "Public Functions"
    ''' <summary>
    ''' Stores the transport enum's name as text, so each slot of control_settings carries the name
    ''' of the device it belongs to.
    ''' </summary>
    Public Sub Initialize(ByVal comm_type_name As DalnoMex.Utilities.TransportDevices)
        comm_type_image_setting = comm_type_name.ToString()
        exist_controllers_IDs.Initialize()
    End Sub

    ''' <summary>
    ''' Does not call Initialize, so comm_type_image_setting is never overwritten and keeps the
    ''' transport name set for this slot.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As controllers_image_settings)
        Try
            If Utilities.has_valid_value(exist_set.control_type) Then _
                    control_type = exist_set.control_type
            If Utilities.has_valid_value(exist_set.num_of_controllers) Then _
                    num_of_controllers = exist_set.num_of_controllers
            If Utilities.has_valid_value(exist_set.exist_controllers) Then _
                    exist_controllers = exist_set.exist_controllers

            ' The ID records merge through their own copy_exist_set instead of replacing the whole
            ' value.
            If Not IsNothing(exist_set.exist_controllers_IDs) Then
                exist_controllers_IDs.copy_exist_set(exist_set.exist_controllers_IDs)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("clsXML", "controllers_image_settings - copy_exit_set", 0, 0, ex.ToString, 0, False)
        End Try
    End Sub

#End Region

End Structure
''' <summary>
''' Holds one controllers_image_settings per transport device, indexed by the TransportDevices
''' value.
''' </summary>
<Serializable()> Public Structure control_settings
    <VBFixedArray(5)> Public search_image_settings() As controllers_image_settings
    Public Sub Initialize()
        ' ReDim to Zigbee3x creates Zigbee3x + 1 slots, one for each enum value from 0 up to
        ' Zigbee3x. Each slot is then labelled with the name of its own enum value.
        ReDim search_image_settings(Utilities.TransportDevices.Zigbee3x)
        For ind As Byte = 0 To Utilities.TransportDevices.Zigbee3x Step 1
            search_image_settings(ind).Initialize(CType(ind, Utilities.TransportDevices))
        Next
    End Sub
    Public Sub copy_exist_set(ByVal exist_set As control_settings)
        Try
            ' With no source array there is nothing to merge, and the current slots stay as they
            ' are.
            If IsNothing(exist_set.search_image_settings) Then Return

            For ind As Byte = 0 To 5 Step 1
                ' Creates the target array on first use, so merging into a never-initialized
                ' instance still has slots to write into.
                If IsNothing(search_image_settings) Then Initialize()
                search_image_settings(ind).copy_exist_set(exist_set.search_image_settings(ind))
            Next

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsXML", "control_settings - copy_exit_set", 0, 0, ex.ToString, 0, False)
        End Try
    End Sub
End Structure

''' <summary>
''' Main screen display options. Only Initialize is defined here, so there is no field-by-field
''' merge for this structure.
''' </summary>
<Serializable()> Public Structure main_screen_settings
    Public CollectResolution As DalnoMex.COLLECT_RESULOTION
    Public CollectDir As String
    Public DoCollect As Boolean
    Public CollectWithTitle As Boolean
    'Cust main screen
    Public cust_main_screen() As Boolean
    Public hidden_columns() As Long
    'End Cust main screen
    'Normal main screen
    Public FirstColor() As Integer
    Public SecondColor() As Integer
    Public ThirdColor() As Integer
#Region "Public Functions"

    Public Sub Initialize()
        ' ReDim with 5 gives six elements (indices 0 to 5) for each color array and for
        ' cust_main_screen and hidden_columns.
        ReDim FirstColor(5)
        ReDim SecondColor(5)
        ReDim ThirdColor(5)

        ReDim cust_main_screen(5)
        ReDim hidden_columns(5)

        CollectResolution = COLLECT_RESULOTION.RESULOTION_1_HOUR
        CollectDir = modConsts.HistoryFolder
        DoCollect = False
        CollectWithTitle = True

    End Sub

#End Region

End Structure


''' <summary>
''' Application-wide options, including per-transport farm names, passwords, timing values, feature
''' flags and controller naming.
''' </summary>
<Serializable()> Public Structure GlobalSettings
    Public ActiveSiren As Boolean
    Public languageIndex As Lang
    Public CurrentFarmName As List(Of String)
    Public LastFarmConnected_ID As String
    Public SamePassword As Boolean
    Public VisionSetup As Boolean
    Public IsVisionEnable As Boolean
    Public ApplicationVersionCompileDate As String
    Public WaitTimeToInternetDisconnect As Integer
    Public WaitTimeForApplicationShutdown As Integer
    Public SearchControllerAtApplicationStart As Boolean
    Public SiteControllersNames As SiteControllersNames
    Public PrintPass As Boolean
    Public Pass As List(Of String)
    Public LastSiteDownloadFolder As String
    Public LastSiteUploadFolder As String
    Public DebugAcc1 As String
    Public CollectForSYDANIX As Boolean
    Public StopWatchTimer As Integer
    Public WaitTimeBetweenMainScreenRequestInMiliSeconds As Integer
    Public CollectThreadSleepTime As Integer
    Public CollectManagerThreadSleepTime As Integer
    Public ControllersMetadataLocation As String
    Public SwitchChangeFlag As Integer
    Public TempReminderFlag As List(Of Integer)

    Public FirstTunnelLevel As Byte
    Public ReadSwitchChangeThreadSleepTime As Integer
    Public UpdateHistoryTablesIntervalTime As Integer

    Public FeedScaleFlag As Boolean
    Public FeedAreaFlag As Boolean
    Public EnableChillFlag As Boolean
    Public AdvanceFeedFlag As Boolean


#Region "Public Functions"

    Public Sub Initialize()
        languageIndex = Lang.English
        ' Six empty entries, one per transport index 0 to 5, so FarmName can index the list by
        ' TransportDevices value.
        CurrentFarmName = New List(Of String)(New String() {"", "", "", "", "", ""})


        ApplicationVersionCompileDate = ""
        WaitTimeToInternetDisconnect = 10
        WaitTimeForApplicationShutdown = 5
        SearchControllerAtApplicationStart = True

        SiteControllersNames.Initialize()


        PrintPass = False

        Pass = New List(Of String)(New String() {""})
        LastSiteDownloadFolder = ""
        LastSiteUploadFolder = ""

        DebugAcc1 = "velvono"
        CollectForSYDANIX = False

        WaitTimeBetweenMainScreenRequestInMiliSeconds = 100

    End Sub

    Public Sub copy_exist_set(ByVal exist_set As GlobalSettings)

        Try
            ' Initialize replaces CurrentFarmName and Pass with fresh lists. The later list copies
            ' therefore clear and fill those new lists, not the caller's previous ones.
            Initialize()
            If Utilities.has_valid_value(exist_set.ActiveSiren) Then ActiveSiren = exist_set.ActiveSiren
            If Utilities.has_valid_value(exist_set.languageIndex, Lang.English, Lang.French) Then _
               languageIndex = exist_set.languageIndex ' This is not the current, this is the xml configuration.


            If Utilities.has_valid_value(exist_set.LastFarmConnected_ID, Nothing) Then
                LastFarmConnected_ID = exist_set.LastFarmConnected_ID
            End If


            If Utilities.has_valid_value(exist_set.SamePassword) Then SamePassword = exist_set.SamePassword
            If Utilities.has_valid_value(exist_set.VisionSetup) Then VisionSetup = exist_set.VisionSetup

            ' New Integer(n) {} has n + 1 elements, so the list holds indices 0 through
            ' MAXIMUM_CONTROLLER_NUM and can be addressed by controller numbers starting at 1.
            If TempReminderFlag Is Nothing Then TempReminderFlag = New List(Of Integer)(New Integer(modGlobals.MAXIMUM_CONTROLLER_NUM) {})
            For i As Byte = 1 To modGlobals.MAXIMUM_CONTROLLER_NUM

                ' Index 0 is skipped, and flags are copied for controller numbers 1 to
                ' MAXIMUM_CONTROLLER_NUM. If the source list is Nothing or shorter, the exception
                ' is logged by the Catch and the remaining fields are not merged.
                If Utilities.has_valid_value(exist_set.TempReminderFlag(i)) Then TempReminderFlag(i) = exist_set.TempReminderFlag(i)

            Next
            ' Fields not named in this method, such as FeedAreaFlag, SwitchChangeFlag and the
            ' thread sleep times, are left as this instance held them.
            If Utilities.has_valid_value(exist_set.FirstTunnelLevel) Then FirstTunnelLevel = exist_set.FirstTunnelLevel

            If Utilities.has_valid_value(exist_set.FeedScaleFlag) Then FeedScaleFlag = exist_set.FeedScaleFlag
            If Utilities.has_valid_value(exist_set.EnableChillFlag) Then EnableChillFlag = exist_set.EnableChillFlag
            If Utilities.has_valid_value(exist_set.AdvanceFeedFlag) Then AdvanceFeedFlag = exist_set.AdvanceFeedFlag

            If Utilities.has_valid_value(exist_set.StopWatchTimer) Then StopWatchTimer = exist_set.StopWatchTimer

            If Utilities.has_valid_value(exist_set.IsVisionEnable) Then IsVisionEnable = exist_set.IsVisionEnable

            If Utilities.has_valid_value(exist_set.ApplicationVersionCompileDate, Nothing) Then ApplicationVersionCompileDate = exist_set.ApplicationVersionCompileDate
            If Utilities.has_valid_value(exist_set.WaitTimeToInternetDisconnect, , 5) Then WaitTimeToInternetDisconnect = exist_set.WaitTimeToInternetDisconnect
            If Utilities.has_valid_value(exist_set.WaitTimeForApplicationShutdown, , 5) Then WaitTimeForApplicationShutdown = exist_set.WaitTimeForApplicationShutdown
            ' Caps the shutdown wait after loading. A saved 12 becomes 5, while 9 is kept.
            If WaitTimeForApplicationShutdown >= 10 Then WaitTimeForApplicationShutdown = 5
            ' A source list that is Nothing or empty leaves the default six blank farm names from
            ' Initialize in place.
            If Not exist_set.CurrentFarmName Is Nothing Then
                If exist_set.CurrentFarmName.Count > 0 Then
                    CurrentFarmName.Clear()
                    CurrentFarmName.AddRange(exist_set.CurrentFarmName.ToArray())
                End If
            End If
            If Not exist_set.Pass Is Nothing Then
                If exist_set.Pass.Count > 0 Then
                    Pass.Clear()
                    Pass.AddRange(exist_set.Pass.ToArray())
                End If
            End If


            If Utilities.has_valid_value(exist_set.SearchControllerAtApplicationStart) Then SearchControllerAtApplicationStart = exist_set.SearchControllerAtApplicationStart

            If Utilities.has_valid_value(exist_set.PrintPass) Then PrintPass = exist_set.PrintPass
            If Utilities.has_valid_value(exist_set.LastSiteDownloadFolder, , LastSiteDownloadFolder) Then LastSiteDownloadFolder = exist_set.LastSiteDownloadFolder
            If Utilities.has_valid_value(exist_set.LastSiteUploadFolder, , LastSiteUploadFolder) Then LastSiteUploadFolder = exist_set.LastSiteUploadFolder
            If Utilities.has_valid_value(exist_set.DebugAcc1, , DebugAcc1) Then DebugAcc1 = exist_set.DebugAcc1
            If Utilities.has_valid_value(exist_set.CollectForSYDANIX, , CollectForSYDANIX) Then CollectForSYDANIX = exist_set.CollectForSYDANIX

            If Utilities.has_valid_value(exist_set.WaitTimeBetweenMainScreenRequestInMiliSeconds, , WaitTimeBetweenMainScreenRequestInMiliSeconds) Then WaitTimeBetweenMainScreenRequestInMiliSeconds = exist_set.WaitTimeBetweenMainScreenRequestInMiliSeconds


            ' Sets a floor of 100 ms between main screen requests. A saved 50 is raised to 100.
            If WaitTimeBetweenMainScreenRequestInMiliSeconds < 100 Then WaitTimeBetweenMainScreenRequestInMiliSeconds = 100

            ' Controller names are merged last, after Initialize has reset SiteControllersNames.
            SiteControllersNames.copy_exist_set(exist_set.SiteControllersNames)
        Catch ex As Exception
            Utilities.WriteErrorToFile("clsXML", "GlobalSettings - copy_exit_set", 0, 0, ex.ToString, 0, False)
        End Try

    End Sub

    ''' <summary>
    ''' Default indexed property that reads or writes CurrentFarmName at the slot for the given
    ''' transport. Values pass through as Object.
    ''' </summary>
    Default Property FarmName(ByVal ConnType As Utilities.TransportDevices) As Object
        Get
            Return CurrentFarmName(ConnType)
        End Get
        Set(value As Object)
            ' Writes only when the stored name differs from the new value.
            If CurrentFarmName(ConnType) <> value Then
                CurrentFarmName(ConnType) = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks up a controller's display name. Ethernet controllers use the farm list database
    ''' manager. Every other transport uses the names kept in SiteControllersNames.
    ''' </summary>
    Property ControllerName(ByVal ConnType As Utilities.TransportDevices, ControllerID As Integer) As String
        Get
            If (ConnType <> Utilities.TransportDevices.Ethernet) Then

                If ControllerID < 1 Then Return ""
                ' Controller IDs start at 1 and the names array starts at 0. For example, ID 3
                ' reads ControllersNames(2), and an ID of 0 or below returns an empty string.
                Return SiteControllersNames.ControllersNames(ControllerID - 1)

            End If

            ' For Ethernet the ID is passed unchanged, with no adjustment to start at 0.
            Return modGlobals.g_objFarmListDBManager.ControllerName(ControllerID)

        End Get
        Set(value As String)
            If (ConnType <> Utilities.TransportDevices.Ethernet) Then
                If ControllerID < 1 Then Return

                ' An empty name is ignored for non-Ethernet transports, so a stored name cannot be
                ' blanked this way. The Ethernet branch below passes any value through.
                If value = "" Then Return
                SiteControllersNames.ControllersNames(ControllerID - 1) = value
                Return
            End If

            modGlobals.g_objFarmListDBManager.ControllerName(ControllerID) = value
        End Set
    End Property


#End Region

End Structure

''' <summary>
''' Column widths for a grid, plus a flag for whether they should be saved.
''' </summary>
<Serializable()> Public Structure columns_width

    <VBFixedArray(63)> Public col_width() As Integer
    Public SaveWidthSetting As Boolean

#Region "Public Functions"
    Public Sub Initialize()
        ' ReDim with 63 gives 64 elements, and each is set to 300.
        ReDim col_width(63)

        For i As Int16 = 0 To col_width.Length - 1
            col_width(i) = 300
        Next
        SaveWidthSetting = False

    End Sub

    Public Sub copy_exist_set(ByVal exist_set As columns_width)
        Try
            If Not exist_set.col_width Is Nothing Then

                If exist_set.col_width.Length > 0 Then

                    If Utilities.has_valid_value(exist_set.col_width(0), 0, 300) Then col_width(0) = exist_set.col_width(0)


                    If Utilities.has_valid_value(exist_set.col_width(0), 82, 300) Then col_width(0) = exist_set.col_width(0)

                    ' Walks the full length of the source array and copies each width that
                    ' has_valid_value accepts. A saved array longer than the 64-entry target goes
                    ' out of range there, and the Catch logs it after the earlier widths have been
                    ' copied.
                    For index As Integer = 0 To exist_set.col_width.Length - 1

                        If Utilities.has_valid_value(exist_set.col_width(index)) Then _
                           col_width(index) = exist_set.col_width(index)

                    Next


                End If
            End If

            ' The save flag is merged even when the source has no width array.
            If Utilities.has_valid_value(exist_set.SaveWidthSetting, , False) Then _
                   SaveWidthSetting = exist_set.SaveWidthSetting
        Catch ex As Exception
            Utilities.WriteErrorToFile("clsXML", "columns_width - copy_exit_set", 0, 0, ex.ToString, 0, False)
        End Try
    End Sub
#End Region

End Structure
