' Scans a site's house IDs and builds a controller object for each house that answers. A house
' that stays silent is rebuilt from the saved house image, and the result is then handed on to
' configuration loading and the main screen. PingControllersProcess runs a polling state machine
' kept in m_enumPingProcessState, walking m_intPingTargetControllerID node by node through
' m_structSiteHousesImage.HousesIDs. Each answer goes through CreateControllerObject, which picks
' a class from the device type in m_structDeviceProtocolInfo, and AddNodeToList, which keeps
' controllers_list sorted by number. DonePing sets m_enumSreachProcessState to
' LOAD_CONTROLLERS_CONFIGURATION when there are controllers, and
' LoadControllerConfigurationProcess then runs a second state machine for
' m_objControllerInProcess. RunMainScreen needs a non-empty controllers_list before it starts the
' main screen thread.
Imports DalnoMex.Utilities
Imports Communication.CommunicationManager
Imports Ralsator
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports DalnoMex
Imports PlatinumPro
Imports SensorsDBManager
Imports System.Drawing

Partial Friend Class clsSite

    ''' <summary>
    ''' Loop condition for PingControllersProcess. An enum Xor is non-zero, and so True, exactly
    ''' when the state differs from NoPingProcess. The loop therefore runs until DonePing sets
    ''' NoPingProcess. A stop request or a new image whose houses have all been found only forces
    ''' GO_TO_FINISH_STATE, so the next pass still runs DonePing before the loop ends.
    ''' </summary>
    Private Function PingToAllControllersNotFinished() As Boolean
        If m_boolStopSearchProcess Then
            If (m_enumPingProcessState Xor PingControllersStates.NoPingProcess) Then
                m_enumPingProcessState = PingControllersStates.GO_TO_FINISH_STATE
                Return True
            End If
        End If
        ' Any state other than NoPingProcess returns True here, so the code in the Else branch is
        ' reached only in NoPingProcess, where it returns False.
        If m_enumPingProcessState Xor PingControllersStates.NoPingProcess Then
            If m_structSiteHousesImage.NewImage And
                controllers_list.Count = m_structSiteHousesImage.NumberOfHousesToSearch Then
                m_enumPingProcessState = PingControllersStates.GO_TO_FINISH_STATE
                Return True
            End If
            Return True
        Else
            'we are in state PingControllersStates.NoPingProcess
            If m_enumPingProcessState = PingControllersStates.NoPingProcess Then
                'no ping process at all
                Return False
            End If
            'ping process has done but maybe not done for all system controllers
            If m_intPingTargetControllerID.Next Is Nothing Then
                Return True
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Polls the state every 10 ms on the calling thread. Each handler does one step and chooses
    ''' the next state; the usual cycle is set next ID, ping, found or not found, set next ID again,
    ''' ending in finish.
    ''' </summary>
    Private Sub PingControllersProcess()
        WriteLoggerFile("clsSite", "PingControllersProcess", Nothing, Nothing,
                        "START PING PROCESS (" & m_enumPingProcessState.ToString & ")", 0, True, True, "", False, True)

        Do While PingToAllControllersNotFinished()
            WriteLoggerFile("", "", Nothing, Nothing, "PING STATE: " & m_enumPingProcessState.ToString, 0,
                            config_set.DebugSet.LogScanProcess, True, "", False, False)
            Select Case m_enumPingProcessState
                ' Nothing changes the state here, so the loop spins until another caller moves the
                ' shared state on from this value.
                Case PingControllersStates.WAIT_FOR_START_PING_STATE
                    'Do Nothing Wait For Start Ping Process
                Case PingControllersStates.SET_NEXT_CONTROLLER_ID_NUMBER_STATE
                    SetNextControllerIDToPingTo()
                Case PingControllersStates.PING_CONTROLLER_STATE
                    PingController()
                Case PingControllersStates.CONTROLLER_FOUND_STATE
                    ControllerFound()
                Case PingControllersStates.CONTROLLER_NOT_FOUND_STATE
                    ControllerNotFound()
                Case PingControllersStates.GO_TO_FINISH_STATE
                    DonePing()
            End Select
            Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' Steps through HousesIDs. The first call, with no target yet, takes the first node, and each
    ''' later call takes the next. After the last node the target is cleared and the machine goes to
    ''' finish. For IDs {3, 5} the sequence is ping 3, ping 5, then finish.
    ''' </summary>
    Private Sub SetNextControllerIDToPingTo()
        If m_intPingTargetControllerID Is Nothing Then
            m_intPingTargetControllerID = m_structSiteHousesImage.HousesIDs.First
        Else
            If m_intPingTargetControllerID.Next Is Nothing Then
                m_intPingTargetControllerID = Nothing
                m_enumPingProcessState = PingControllersStates.GO_TO_FINISH_STATE
                Exit Sub
            Else
                m_intPingTargetControllerID = m_intPingTargetControllerID.Next
            End If
        End If
        m_enumPingProcessState = PingControllersStates.PING_CONTROLLER_STATE
    End Sub

    ''' <summary>
    ''' Pings one house and records the reply's protocol details in m_structDeviceProtocolInfo,
    ''' which CreateControllerObject reads next. Any exception counts as no answer.
    ''' </summary>
    Private Sub PingController()
        Dim PingRes As Boolean = False
        Try
            WriteLoggerFile("clsSite", "PingController", Nothing, Nothing,
                            "Ping to Controller: " & m_intPingTargetControllerID.Value, 0,
                            config_set.DebugSet.LogScanProcess, True, "", False, False)
            ' DeviceType is reset before each ping, and the value it holds after the call is what
            ' the Pigs check below and CreateControllerObject act on.
            m_structDeviceProtocolInfo.DeviceSubType = 1
            m_structDeviceProtocolInfo.DeviceType = 0
            PingRes = m_objCommunication.Ping(CInt(m_intPingTargetControllerID.Value), m_structDeviceProtocolInfo.ProtocolVersion, m_structDeviceProtocolInfo.DeviceType, m_structDeviceProtocolInfo.IsBigEndian)

            ' An answer from this type is treated as no answer, so such a house goes through
            ' ControllerNotFound, where it may be rebuilt from the image.
            If m_structDeviceProtocolInfo.DeviceType = ControllerType.Platinum3_23_AC2000Pigs Then
                PingRes = False
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "PingController", Nothing, Nothing, ex.ToString, 0, False, "", False)
            PingRes = False
        End Try

        If PingRes Then
            m_enumPingProcessState = PingControllersStates.CONTROLLER_FOUND_STATE
        Else
            m_enumPingProcessState = PingControllersStates.CONTROLLER_NOT_FOUND_STATE
        End If
    End Sub

    ''' <summary>
    ''' Adds the answering house, records its info in the image only when a node was created, and
    ''' reports the ID together with that flag. The uploader is created and the scan moves to the
    ''' next ID whether or not the add succeeded.
    ''' </summary>
    Private Sub ControllerFound()
        Dim ControllerAddded As Boolean = AddFoundControllerToSite()
        If ControllerAddded Then
            ' Node is looked up by the target ID, so this depends on AddFoundControllerToSite
            ' having just put that controller into controllers_list.
            m_structSiteHousesImage.AddControllerFoundInScan(Node(m_intPingTargetControllerID.Value).Value.ControllerInfo)
        End If
        EventManagerObj.Raise_Event(clsEventsManager.Events.PingControllersStateFound,
                                    New List(Of Object) From {m_intPingTargetControllerID.Value, ControllerAddded})
        SYDANIX_CreateUploader()
        m_enumPingProcessState = PingControllersStates.SET_NEXT_CONTROLLER_ID_NUMBER_STATE
    End Sub

    ''' <summary>
    ''' Creates and lists the controller for the current target ID. With ControllerNeedToReconnect
    ''' the house is built from saved data rather than from a live answer: it is flagged for
    ''' validation and given status USB_Ready instead of USB_Connected. Returns False when no
    ''' controller class fits the type or an exception is thrown.
    ''' </summary>
    Private Function AddFoundControllerToSite(Optional ControllerNeedToReconnect As Boolean = False) As Boolean
        Dim new_node As LinkedListNode(Of cController)

        Try
            If m_listIntSiteExistControllersIDs Is Nothing Then
                m_listIntSiteExistControllersIDs = New List(Of Integer)
            End If
            ' Added before the count is read below, so the count includes this ID: the third ID
            ' recorded passes 3 to MainScreenIndex. The ID is dropped again when no handler can
            ' be created, so a refused house takes no grid column.
            m_listIntSiteExistControllersIDs.Add(m_intPingTargetControllerID.Value)

            ' MainScreenIndex receives the target ID and the running count of recorded IDs; its
            ' result becomes the controller's grid column.
            new_node = CreateControllerObject(m_intPingTargetControllerID.Value,
                                          m_structSiteHousesImage.MainScreenIndex(m_intPingTargetControllerID.Value,
                                                                                  m_listIntSiteExistControllersIDs.Count))
            If new_node IsNot Nothing Then
                new_node.Value.ControllerNeedToValidate = ControllerNeedToReconnect
                If ControllerNeedToReconnect Then
                    ' In reconnect mode the column is recomputed with a count of 1 whenever an
                    ' image exists, replacing the index chosen above.
                    If m_structSiteHousesImage.ImageExist Then
                        new_node.Value.ColumnIndexInMainScreenGrid = m_structSiteHousesImage.MainScreenIndex(
                                                        m_intPingTargetControllerID.Value, 1)
                    End If
                    new_node.Value.StatusItem = DalnoMex.ConnectionStatus.USB_Ready
                Else
                    new_node.Value.StatusItem = DalnoMex.ConnectionStatus.USB_Connected
                End If

                ' Counts every controller added in this scan, whether it answered or was rebuilt.
                m_intFirstLoadIndicator += 1
                Return True
            Else
                m_listIntSiteExistControllersIDs.Remove(m_intPingTargetControllerID.Value)
                Return False
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "AddFoundControllerToSite", Nothing, Nothing, ex.ToString, 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles a house that did not answer. If a saved image exists, the house is rebuilt with the
    ''' type stored for it and counted in m_intCountControllersInReconnectState, a count that
    ''' DonePing and the finish handler compare with the image's house count. The state always moves
    ''' on to the next ID, even when an exception is thrown.
    ''' </summary>
    Private Sub ControllerNotFound()
        Try
            If m_structSiteHousesImage.ImageExist Then
                m_intCountControllersInReconnectState += 1
                ' Enum.Parse throws when the stored type name is not a ControllerType member. The
                ' Catch then only advances the state, so the house is neither rebuilt nor removed.
                m_structDeviceProtocolInfo.DeviceType =
                    [Enum].Parse(GetType(ControllerType),
                                 m_structSiteHousesImage.ControllerImageAttribute(m_intPingTargetControllerID.Value).strControllerType)
                ' The rebuilt house keeps its place in the image: its ID goes in with its attributes.
                If AddFoundControllerToSite(True) Then m_structSiteHousesImage.AddControllerFoundInScan(Node(CStr(m_intPingTargetControllerID.Value)).Value.ControllerInfo)
            End If

            ' Runs for every unanswered ID, including one just rebuilt from the image.
            config_set.CollectSetting.RemoveHouse(m_strFarmName, m_intPingTargetControllerID.Value)

            ' The event carries the ID minus one (house 5 is reported as 4) and whether an image
            ' exists.
            EventManagerObj.Raise_Event(clsEventsManager.Events.PingControllersStateNotFound,
                                        New List(Of Object) From {m_intPingTargetControllerID.Value - 1, m_structSiteHousesImage.ImageExist})
            ' When the unanswered house is ID 64 the search is marked done here. Once the ping
            ' list ends, DonePing still raises PingControllerProcessCompleted, because its early
            ' exit applies only after a stop.
            If m_intPingTargetControllerID.Value = MAXIMUM_CONTROLLER_NUM Then
                m_enumSreachProcessState = SearchProcessStates.DONE_SEARCH_PROCESS
            End If
            ' Next ID, or finish when the list is exhausted.
            m_enumPingProcessState = PingControllersStates.SET_NEXT_CONTROLLER_ID_NUMBER_STATE
        Catch ex As Exception
            m_enumPingProcessState = PingControllersStates.SET_NEXT_CONTROLLER_ID_NUMBER_STATE
            WriteErrorToFile("clsSite", "ControllerNotFound", Nothing, Nothing, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Ends the ping machine and chooses the search state that follows.
    ''' </summary>
    Private Sub DonePing()
        Try
            ' Early exit for a search finished by stop. The ping state is cleared, but no completion
            ' event is raised and configuration loading is not started.
            If m_enumPingProcessState = PingControllersStates.GO_TO_FINISH_STATE AndAlso
                m_enumSreachProcessState = SearchProcessStates.DONE_SEARCH_PROCESS AndAlso
                m_boolStopSearchProcess Then
                'No happend when stop was pressed during the ping process
                m_enumPingProcessState = PingControllersStates.NoPingProcess
                Exit Sub
            End If

            'MAIN FOCUS OF NEXT IF CONTINUE SEARCH ONLY FOR THOSE HOUSE ID WE HAVE NOT CONTROLLERID FOR OUR SITE
            If m_boolStopSearchProcess Then
                WriteLoggerFile("", "", Nothing, Nothing, "SEARCH PROCESS      A B O R T E D!!", 0,
                                True, True, "", False, True)
                m_enumSreachProcessState = SearchProcessStates.DONE_SEARCH_PROCESS
                m_enumPingProcessState = PingControllersStates.NoPingProcess
                If (controllers_list.Count = 0) Or (m_intCountControllersInReconnectState =
                        m_structSiteHousesImage.HousesIDs.Count) Then
                    Exit Sub
                End If
            End If

            'GO SEARCH DONE
            If (controllers_list.Count = 0) Or (m_intCountControllersInReconnectState =
               m_structSiteHousesImage.HousesIDs.Count) Then
                m_enumSreachProcessState = SearchProcessStates.DONE_SEARCH_PROCESS
            Else
                m_structSiteHousesImage.SaveImage = True
            End If
            ' Houses rebuilt from the image are loaded as well, so that the main screen reconnects
            ' them; only an empty list ends the search here.
            If controllers_list.Count > 0 Then m_enumSreachProcessState = SearchProcessStates.LOAD_CONTROLLERS_CONFIGURATION
            ' NoPingProcess ends the loop in PingControllersProcess after this pass.
            m_enumPingProcessState = PingControllersStates.NoPingProcess
            EventManagerObj.Raise_Event(clsEventsManager.Events.PingControllerProcessCompleted, Nothing)
        Catch ex As Exception
            ' On an error the loop still ends and loading is still requested, but no completion
            ' event is raised.
            m_enumPingProcessState = PingControllersStates.NoPingProcess
            m_enumSreachProcessState = SearchProcessStates.LOAD_CONTROLLERS_CONFIGURATION
            WriteErrorToFile("clsSite", "DonePing", Nothing, Nothing, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after a scan. It restores the status bar and main-screen tools and clears
    ''' FirstPassword. The settings button is enabled only when at least one house answered; an
    ''' empty list also opens the communication form. It then saves the recorded house IDs to the
    ''' configuration.
    ''' </summary>
    Private Sub PingToAllControllersFinishedEventHandler()
        Try
            ShowCommStatus("", AppImages.Images.Empty, Color.Green)
            UpdateStatusBar(Language("COMMON_SystemConnect"), Color.Green, 1)
            EnableDisableMainScreenTools(True)
            FirstPassword = -1
            ' Same test as DonePing: no controllers, or every listed house rebuilt from the image.
            If (controllers_list.Count = 0) Or (m_intCountControllersInReconnectState =
               m_structSiteHousesImage.HousesIDs.Count) Then
                ' Over a modem the idle status is shown with the error image; every other
                ' connection shows it with no image.
                If config_set.comm_set.conn_type = TransportDevices.Modem Then
                    ShowCommStatus(Language("COMMON_SystemIdle"), AppImages.Images.Error_Images, Color.Green)
                Else
                    ShowCommStatus(Language("COMMON_SystemIdle"), AppImages.Images.Empty, Color.Green)
                End If

                g_frmMainForm.SetUIControlsFields("btnSetting", "Enabled", False)
                If controllers_list.Count = 0 Then
                    OpenCommunicationForm(ConnectionFormsType.None)
                End If
            Else
                g_frmMainForm.SetUIControlsFields("btnSetting", "Enabled", True)
            End If

            ' m_listIntSiteExistControllersIDs holds answered and rebuilt IDs; refused IDs were
            ' removed from it in AddFoundControllerToSite.
            config_set.CollectSetting.UpdateHousesList(m_strFarmName, m_listIntSiteExistControllersIDs)
            config_set.Save()
        Catch ex As Exception
            WriteErrorToFile("clsSite", "PingToAllControllersFinishedEventHandler", Nothing, Nothing, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Loads configuration for the controller in m_objControllerInProcess, which must be set before
    ''' this call. When StartConfigurationLoadProcess returns True the chain is system config,
    ''' device groups, device map, install data, done. Otherwise only install data is read. A failed
    ''' step jumps straight to DONE.
    ''' </summary>
    Private Sub LoadControllerConfigurationProcess()
        WriteLoggerFile("clsSite", "LoadControllerConfigurationProcess", Nothing, Nothing,
                        "START LOAD HOUSE " & m_objControllerInProcess.Value.ControlNumber.ToString &
                        " CONFIGURATION ", 0, True, True, "", False, True)
        If m_objControllerInProcess.Value.StartConfigurationLoadProcess() Then
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.LOAD_SYSTEM_CONFIG
        Else
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.LOAD_CONTROLLER_INSTALL_DATA
        End If
        Do While LoadControllerConfigProcessInProcess()
            WriteLoggerFile("", "", Nothing, Nothing, "STATE: " & m_enumLoadControllerConfigState.ToString, 0,
                            config_set.DebugSet.LogScanProcess, True, "", False, False)
            Select Case m_enumLoadControllerConfigState
                Case LoadControllerConfigurationStates.LOAD_SYSTEM_CONFIG
                    LoadSystemConfig()
                Case LoadControllerConfigurationStates.LOAD_DEVICES_GROUP
                    LoadDevicesGroupDefinition()
                Case LoadControllerConfigurationStates.LOAD_DEVICES_MAP
                    LoadDevicesMap()
                Case LoadControllerConfigurationStates.LOAD_CONTROLLER_INSTALL_DATA
                    LoadControllerInstallData()
                ' DoneLoadControllerConfig always sets NO_LOAD_CONFIG_PROCESS, so this is the
                ' loop's last pass. The focus house's table is rebuilt and the processed
                ' controller's extra data is read after it.
                Case LoadControllerConfigurationStates.DONE
                    DoneLoadControllerConfig()
                    If m_objHouseInFocus IsNot Nothing Then
                        m_objHouseInFocus.Value.InitMainScreenTableData()
                        m_objControllerInProcess.Value.ReadControllerExtraConfigurationData()
                    End If
            End Select
            Thread.Sleep(1)
        Loop
    End Sub

    ''' <summary>
    ''' Device-group step. On success it goes to the device map; on failure it skips the remaining
    ''' steps to DONE.
    ''' </summary>
    Private Function LoadDevicesGroupDefinition() As Boolean
        WriteLoggerFile("clsSite", "LoadDevicesGroupDefinition", Nothing, Nothing,
                        "Get Controller " & m_objControllerInProcess.Value.ControlNumber.ToString &
                        " System Config Data.", 0, config_set.DebugSet.LogScanProcess, True, "", False, False)
        m_objControllerInProcess.Value.LoadDevicesGroupDefinition()
        If m_objControllerInProcess.Value.ConfigurationLoadSucceded Then
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.LOAD_DEVICES_MAP
        Else
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.DONE
        End If
    End Function

    ''' <summary>
    ''' First step of the full chain: reads the hardware map, then goes to device groups or, on
    ''' failure, to DONE.
    ''' </summary>
    Private Function LoadSystemConfig() As Boolean
        WriteLoggerFile("clsSite", "LoadSystemConfig", Nothing, Nothing,
                        "Get Controller " & m_objControllerInProcess.Value.ControlNumber.ToString &
                        " System Config Data.", 0, config_set.DebugSet.LogScanProcess, True, "", False, False)
        m_objControllerInProcess.Value.LoadControllerHardwareMap()
        If m_objControllerInProcess.Value.ConfigurationLoadSucceded Then
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.LOAD_DEVICES_GROUP
        Else
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.DONE
        End If
    End Function

    ''' <summary>
    ''' Reads the IO map, then goes to install data or, on failure, to DONE.
    ''' </summary>
    Private Function LoadDevicesMap() As Boolean
        WriteLoggerFile("clsSite", "LoadDeviceMap", Nothing, Nothing,
                        "Get Controller " & m_objControllerInProcess.Value.ControlNumber.ToString & " Device Map.", 0,
                        config_set.DebugSet.LogScanProcess, True, "", False, False)
        m_objControllerInProcess.Value.LoadIOMap()
        If m_objControllerInProcess.Value.ConfigurationLoadSucceded Then
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.LOAD_CONTROLLER_INSTALL_DATA
        Else
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.DONE
        End If
    End Function

    ''' <summary>
    ''' Same Xor test as the ping loop: True for every state except NO_LOAD_CONFIG_PROCESS.
    ''' </summary>
    Private Function LoadControllerConfigProcessInProcess() As Boolean
        If m_enumLoadControllerConfigState Xor LoadControllerConfigurationStates.NO_LOAD_CONFIG_PROCESS Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' A failed ReceiveOnce is only logged; the state goes to DONE either way.
    ''' </summary>
    Private Sub LoadControllerInstallData()
        Try
            m_objControllerInProcess.Value.ReceiveOnce()
        Catch ex As Exception
            WriteErrorToFile("clsSite", "GetReconnectedControllerReceiveOnceData", Nothing, Nothing, ex.ToString, 0, False, "", False)
        End Try
        m_enumLoadControllerConfigState = LoadControllerConfigurationStates.DONE
    End Sub

    ''' <summary>
    ''' Ends the load. When the main-screen table read has already finished, it resets the
    ''' main-screen and reconnect states, returns True and leaves the search state untouched.
    ''' Otherwise it records success or failure in the reconnect state, when a reconnect is running,
    ''' and in the search state, then returns False, because Nothing converts to False for Boolean.
    ''' </summary>
    Private Function DoneLoadControllerConfig() As Boolean
        If m_enumMainScreenProcessState = MainScreenTableReadProcessStates.MainTableFinished Then
            m_enumLoadControllerConfigState = LoadControllerConfigurationStates.NO_LOAD_CONFIG_PROCESS
            m_enumMainScreenProcessState = MainScreenTableReadProcessStates.WaitToCommand
            m_enumReconnectState = ReconnectStates.LoadTableFinished
            Return True
        End If

        If m_enumReconnectState <> ReconnectStates.NoReconnectProcess Then
            If m_objControllerInProcess.Value.LoadConfigProcessSucceded Then
                m_enumReconnectState = ReconnectStates.LoadTableFinished
            Else
                m_enumReconnectState = ReconnectStates.LoadTableError
            End If
        End If

        If m_objControllerInProcess.Value.LoadConfigProcessSucceded Then
            m_enumSreachProcessState = SearchProcessStates.LOAD_SUCCEDED
            WriteLoggerFile("clsSite", "DoneLoadControllerConfig", Nothing, Nothing,
                            "LOAD CONFIGURATION DATA SUCCEDED!!", 0, True, True, "", False, True)
        Else
            m_enumSreachProcessState = SearchProcessStates.LOAD_FAILED
            WriteLoggerFile("clsSite", "DoneLoadControllerConfig", Nothing, Nothing,
                            "LOAD CONFIGURATION DATA FAILED!!", 0, True, True, "", False, True)
        End If

        m_enumLoadControllerConfigState = LoadControllerConfigurationStates.NO_LOAD_CONFIG_PROCESS
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the controller class that matches the device type from the last ping or from the
    ''' image, and copies the protocol details into it. With add_to_list the controller is inserted
    ''' into controllers_list in number order; without it a detached node is returned.
    ''' </summary>
    Private Function CreateControllerObject(control_num As Byte,
                                            IndexInMainScreen As Byte,
                                            Optional add_to_list As Boolean = True) As LinkedListNode(Of cController)
        Dim control As cController = Nothing

        Select Case m_structDeviceProtocolInfo.DeviceType
            Case ControllerType.Classic_Platinum_23
                control = New cControl2_23(m_objCommunication.MessageAssembly)
            Case ControllerType.HighLayerPlatinum4_03
                control = New cControl_PlatinumPro(m_objCommunication.MessageAssembly)
            Case ControllerType.HighLayerPlatinum, ControllerType.PlatinumProFirst To ControllerType.PlatinumProLast
                control = New cControl_PlatinumPro(m_objCommunication.MessageAssembly)
            Case ControllerType.Platinum3_23_AC2000Pigs
                ' The Pigs controller wraps a basic 2_23 controller instead of building its own.
                control = New cControl2_23(m_objCommunication.MessageAssembly)
                control = New cControl_PlatinumPigs(control)
            Case ControllerType.Platinum3_082_AC2000CO2
                control = New cControl2_82(m_objCommunication.MessageAssembly)
            Case ControllerType.AC2000Broiler, ControllerType.ValidController22, _
                    ControllerType.ValidController23, ControllerType.ValidController32, _
                    ControllerType.ValidController222
                control = New cControl_AC2000Broiler(m_objCommunication.MessageAssembly)
            Case ControllerType.AC2000Breeder, ControllerType.Rawabi_Classic_Breeder
                control = New cControl_AC2000Breeder(m_objCommunication.MessageAssembly)
            Case ControllerType.Smart
                control = New cControl_Smart(m_objCommunication.MessageAssembly)
            Case ControllerType.ValidControllerRSW2
                control = New cControl_Rsw2(m_objCommunication.MessageAssembly)
            Case ControllerType.ValidControllerRFS6
                control = New cControl_RFS6(m_objCommunication.MessageAssembly)
            Case ControllerType.NoController
                ' The name set here is replaced below once ControlNumber has been assigned.
                control = New EmptyController
                control.ControllerNeedToValidate = True
                control.NameItem = config_set.global_set.ControllerName(config_set.comm_set.conn_type,
                                                                            control.ControlNumber)
            Case Else
                ' An unsupported type shows a modal message box, so the scan waits until the user
                ' closes it, and no node is created. The site's threads call this: the box is the
                ' UI thread's.
                g_frmMainForm.Invoke(Sub() MessageBox.Show("House " & control_num &
                                " controller type is " & m_structDeviceProtocolInfo.DeviceType.ToString &
                                ". This type of controller currently not supported by FarmNet",
                                My.Application.Info.ProductName,
                                MessageBoxButtons.OK))
                Return Nothing
        End Select

        If control Is Nothing Then
            Return Nothing
        End If
        ' These shared fields are set after the Select, so every branch that builds a controller
        ' gets them; only the unsupported-type branch returns before this.
        control.ColumnIndexInMainScreenGrid = IndexInMainScreen
        control.ControlNumber = control_num
        control.ControlType = m_structDeviceProtocolInfo.DeviceType
        control.ProtocolVersion = m_structDeviceProtocolInfo.ProtocolVersion
        control.IsBigEndian = m_structDeviceProtocolInfo.IsBigEndian
        control.IsWriteOffLineMode = config_set.DebugSet.WriteOffLineMode
        control.NameItem = config_set.global_set.ControllerName(config_set.comm_set.conn_type,
                                                                    control.ControlNumber)
        If add_to_list Then
            Return AddNodeToList(control)
        Else
            Return New LinkedListNode(Of cController)(control)
        End If
    End Function

    ''' <summary>
    ''' Selects Platinum 3.00 and older: major version up to 3 with minor 23 or 0, so 3.23 and 2.00
    ''' qualify but 3.05 does not. The only case is Case Else, so this runs for any type, and the
    ''' cast needs the object to be a cControl2_23.
    ''' </summary>
    Private Function ControllerIsPlatinum3_00AndDown(control As cController) As Boolean
        Select Case control.ControlType
            Case Else
                Dim MajorVersion As Integer = CType(control, cControl2_23).CtrlVerMajor
                Dim MinorVersion As Integer = CType(control, cControl2_23).CtrlVerMinor
                If (MajorVersion <= 3 And (MinorVersion = 23 Or MinorVersion = 0)) Then
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Minor 3 or 4 with major at least 3, for example 3.03 or 4.04.
    ''' </summary>
    Private Function ControllerIsPlatinum4_03(control As cController) As Boolean
        Dim MajorVersion As Integer = CType(control, cControl2_23).CtrlVerMajor
        Dim MinorVersion As Integer = CType(control, cControl2_23).CtrlVerMinor
        If MajorVersion >= 3 And MinorVersion >= 3 And
                MinorVersion < 5 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Minor version exactly 5 with major at least 3.
    ''' </summary>
    Private Function ControllerIsPlatinum4_05(control As cController) As Boolean
        Dim MajorVersion As Integer = CType(control, cControl2_23).CtrlVerMajor
        Dim MinorVersion As Integer = CType(control, cControl2_23).CtrlVerMinor
        If MajorVersion >= 3 And MinorVersion = 5 Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Minor version exactly 8 with major at least 3.
    ''' </summary>
    Private Function ControllerIsPlatinum4_08(control As cController) As Boolean
        Dim MajorVersion As Integer = CType(control, cControl2_23).CtrlVerMajor
        Dim MinorVersion As Integer = CType(control, cControl2_23).CtrlVerMinor
        If MajorVersion >= 3 And MinorVersion = 8 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Any minor of 9 or above counts, so 4.23 matches here.
    ''' </summary>
    Private Function ControllerIsPlatinum4_09(control As cController) As Boolean
        Dim MajorVersion As Integer = CType(control, cControl2_23).CtrlVerMajor
        Dim MinorVersion As Integer = CType(control, cControl2_23).CtrlVerMinor
        If MajorVersion >= 3 And MinorVersion >= 9 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' True only for PLATINUM_PLUS with major version 5 or higher.
    ''' </summary>
    Private Function ControllerIsPlatinumLayers(control As cController) As Boolean
        Select Case control.ControlType
            Case ControllerType.PLATINUM_PLUS
                Dim MajorVersion As Integer = CType(control, cControl2_23).CtrlVerMajor
                Dim MinorVersion As Integer = CType(control, cControl2_23).CtrlVerMinor
                If Not MajorVersion < 5 Then
                    Return True
                End If
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Replaces a 2_23-style controller with a version-specific subclass. The checks run in order
    ''' and the first True case wins. Worked cases: 3.23 stays as it is, 4.04 becomes 403, 4.23
    ''' fails the first check because its major is above 3 and becomes 409, and 3.06 matches none
    ''' and falls to 406. Passed ByRef, so the caller's variable receives the new object.
    ''' </summary>
    Private Sub SetPlatinumSupportObject(ByRef control As cController)
        Select Case True
            Case (TypeOf control Is cControl_PlatinumPro),
                 (TypeOf control Is cControl_PlatinumPigs)
                'no need to convert
            Case ControllerIsPlatinum3_00AndDown(control)
                'just leave it like that. most of the tables are the same
                'There is no difference in extra find out how controllers reacts
            Case ControllerIsPlatinum4_03(control)
                ConvertPlatinumController(control, GetType(cControl_403))
            Case ControllerIsPlatinum4_05(control)
                ConvertPlatinumController(control, GetType(cControl_405))
            Case ControllerIsPlatinum4_08(control)
                ConvertPlatinumController(control, GetType(cControl_408))
            Case ControllerIsPlatinum4_09(control)
                ConvertPlatinumController(control, GetType(cControl_409))
            Case Else
                ConvertPlatinumController(control, GetType(cControl_406))
        End Select
    End Sub

    ''' <summary>
    ''' Builds the new class around the old object and copies the state that the new object does not
    ''' get from its own initialisation. Only the five types SetPlatinumSupportObject passes are
    ''' handled.
    ''' </summary>
    Private Sub ConvertPlatinumController(ByRef ObjControl As cController, ControlTypeToConvert As Type)
        Dim pointer_size As Integer
        Dim newPlatinumControl As cController

        pointer_size = 0 'invalid value if no case will hit
        Select Case ControlTypeToConvert.Name
            Case GetType(cControl_403).Name
                newPlatinumControl = New cControl_403(ObjControl)
            Case GetType(cControl_405).Name
                newPlatinumControl = New cControl_405(ObjControl)
            Case GetType(cControl_406).Name
                newPlatinumControl = New cControl_406(ObjControl)
            Case GetType(cControl_408).Name
                newPlatinumControl = New cControl_408(ObjControl)
            Case GetType(cControl_409).Name
                newPlatinumControl = New cControl_409(ObjControl)
        End Select

        newPlatinumControl.InitTablePreferencesBasicData()
        newPlatinumControl.ControllerNeedToValidate = ObjControl.ControllerNeedToValidate
        newPlatinumControl.PasswordLevel = ObjControl.PasswordLevel
        newPlatinumControl.MainPassword = ObjControl.MainPassword
        newPlatinumControl.ControllerActualVersion = ObjControl.ControllerActualVersion
        newPlatinumControl.ColumnIndexInMainScreenGrid = ObjControl.ColumnIndexInMainScreenGrid
        newPlatinumControl.TablesPreferencesInitiatorObj =
            ObjControl.TablesPreferencesInitiatorObj
        ' A controller still waiting for validation gets default main-screen parameters whenever a
        ' manager exists.
        If ObjControl.ControllerNeedToValidate Then
            If m_objMainScreenParametersManager IsNot Nothing Then
                newPlatinumControl.DefaultMainScreen(m_objMainScreenParametersManager)
            End If
        End If
        ObjControl = newPlatinumControl
        newPlatinumControl = Nothing
        ' The node in process is pointed at the new object, so callers should pass the controller
        ' held by m_objControllerInProcess; any other node would have its value replaced.
        If m_objControllerInProcess IsNot Nothing Then
            m_objControllerInProcess.Value = ObjControl
        End If
    End Sub

    ''' <summary>
    ''' Inserts the controller in ascending ControlNumber order and returns its node. Equal numbers
    ''' go after existing ones, because only a strictly smaller number inserts before: adding 5 to
    ''' 2, 5, 9 gives 2, 5, 5, 9. On an empty list the loop never runs and the controller becomes
    ''' the first node.
    ''' </summary>
    Private Function AddNodeToList(control As cController) As LinkedListNode(Of cController)
        Dim node As LinkedListNode(Of cController)
        Dim add_control As Boolean

        node = controllers_list.First
        add_control = True
        Do While add_control And node IsNot Nothing
            If control.ControlNumber < node.Value.ControlNumber Then
                controllers_list.AddBefore(node, control)
                ' Find locates the node AddBefore just created so it can be returned.
                node = controllers_list.Find(control)
                add_control = False
            Else
                If node.Next Is Nothing Then
                    controllers_list.AddLast(control)
                    node = controllers_list.Last
                    add_control = False
                Else
                    node = node.Next
                End If
            End If
        Loop
        If controllers_list.Count = 0 Then
            controllers_list.AddFirst(control)
        End If
        If node IsNot Nothing Then
            Return node
        Else
            Return controllers_list.First
        End If
    End Function

    ''' <summary>
    ''' Starts the main-screen thread when MainScreenCanStart allows it, first choosing the focus
    ''' house and selecting its grid column. With no valid house it starts the lost-connection
    ''' countdown, or, when no password has been entered, focuses the first house and disables
    ''' settings. The thread starts in every case past the initial check.
    ''' </summary>
    Public Sub RunMainScreen()
        If MainScreenCanStart() = False Then
            Exit Sub
        End If

        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.NeedToInitEntireScreen

        If m_objHouseInFocus Is Nothing Then
            m_objHouseInFocus = FirstValidControllerInSite
        End If
        If m_objHouseInFocus IsNot Nothing Then
            m_objHouseInFocus.Value.SetHotKeysCaption()
            g_frmMainForm.grdMainShow.Columns(m_objHouseInFocus.Value.ColumnIndexInMainScreenGrid).Selected = True
        Else
            If LostConnectionToSite Then
                ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.LostSiteConnection,
                                                        1,
                                                        Nothing)
            ElseIf NoPasswordEnteredForHouses Then
                m_objHouseInFocus = controllers_list.First
                g_frmMainForm.btnSetting.Enabled = False
                UpdateUserMessage(Language("COMMON_PasswordRequiredForAllControllers"), 30, False, False, False)
            End If
        End If
        RunThread(AddressOf MainScreenThread)

    End Sub

    ''' <summary>
    ''' Requires a non-empty list whose first node holds a controller, and no network error.
    ''' </summary>
    Private Function MainScreenCanStart() As Boolean
        If controllers_list Is Nothing Then
            Return False
        ElseIf controllers_list.Count = 0 Then
            Return False
        ElseIf controllers_list.First Is Nothing Then
            Return False
        ElseIf controllers_list.First.Value Is Nothing Then
            Return False
        ElseIf m_boolNetworkError Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Moves to the next member of MainScreenTableReadProcessStates by number, so the sequence
    ''' depends on the order in which the enum declares its members.
    ''' </summary>
    Private Sub GO_TO_NEXT_MAIN_SCREEN_STATE()
        m_enumMainScreenProcessState += 1
    End Sub

    Private Sub GO_TO_RECONNECT_STATE()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.CheckReconnect
    End Sub

    Private Sub GO_TO_CHECK_SIRAN_STATE()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.CheckSiran
    End Sub

    Private Sub DONE_MAIN_SCREEN_PROCESS()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.MainScreenProcessFinished
    End Sub

    ''' <summary>
    ''' Returns the main-screen machine to its starting state, the same one RunMainScreen sets.
    ''' </summary>
    Private Sub SET_NEXT_CONTROLLER_STATE()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.NeedToInitEntireScreen
    End Sub

    Private Sub WAIT_FOR_SAVE_LOAD_PROCESS_TO_FINISH()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.WAIT_FOR_SAVE_LOADING_PROCESS_TO_FINISH
    End Sub

End Class
