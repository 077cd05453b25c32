' Loads every controller (house) found on a site by driving a state machine on a search thread:
' SearchProcessMainThread runs one step per pass, and each step handler writes the next state into
' m_enumSreachProcessState. PrepareForSearch must run first to reset the flags, counters and
' current node and to open the splash form. A node walk over controllers_list, held in
' m_objControllerInProcess, takes each house in turn through version, signature, init, password
' and configuration steps, and ends in success or failure. When the list is exhausted,
' DoneLoadAllControllers checks the results against the site image and starts the main-screen
' countdown. Password prompting, communicator pings and the stop request share the same site
' fields.
Imports System.Threading
Imports Communication
Imports System.Xml.Serialization
Imports DalnoMex
Imports SolnoLio

Partial Friend Class clsSite

#Region "Constant parameters"


#Region "Search Controller parameters"


#End Region

#Region "Connect To Communicator Parameters"

#End Region

#End Region

#Region "Site Main Timer"

    ''' <summary>
    ''' Main Site timer.
    ''' Find all existing controllers and if necessary added new controllers calculation to the list
    ''' </summary>
    Private Sub SearchProcessMainThread()

        ' The loop below keeps going until a handler, or a connection shutdown, sets the state to
        ' Done.
        Utilities.WriteLoggerFile("clsSite", "SearchProcessMainThread", 0, 0, "Start SEARCH (" & m_enumSreachProcessState.ToString & ")", 0, config_set.DebugSet.LogScanProcess)

        ' Only the state field drives the loop. A handler that leaves the state unchanged makes
        ' the same step run again on the next pass.
        Do Until m_enumSreachProcessState = SearchProcessStates.Done


            ' Each pass runs one state step. This is the search thread: the UI thread keeps pumping
            ' the window messages, so the splash form and the user input stay responsive.

            Utilities.WriteLoggerFile("", "", 0, 0, "SEARCH STATE: " & m_enumSreachProcessState.ToString, 0, config_set.DebugSet.LogScanProcess, True, , , False)

            ' A shutdown overrides any pending step. The state is forced to Done, so the Select
            ' does nothing on this pass and the loop exits at its next test, which means the close
            ' event is raised only once.
            If m_boolConnectionShutdown Then
                m_enumSreachProcessState = SearchProcessStates.Done
                Utilities.WriteLoggerFile("", "", 0, 0, "CONNECTION SHUTDOWN,  SEARCH STATE: " & m_enumSreachProcessState.ToString, 0, config_set.DebugSet.LogScanProcess, True, , , False)
                EventManagerObj.Raise_Event(clsEventsManager.Events.CloseFarmManualy, Nothing)
            End If

            ' Typical path for one house: GetNextController, GetControllerVersion,
            ' GetControllerSignature, InitController, CheckController, optionally AskForPassword,
            ' LoadControllerData, FinishWithControllerSucceded, then back to GetNextController.
            ' This repeats until NextControllerToLoad runs past the last node and sets
            ' DoneLoadAllControllers, which ends in Done.
            Select Case m_enumSreachProcessState
                Case SearchProcessStates.Done

                Case SearchProcessStates.PingProcess
                    PingControllersProcess()

                Case SearchProcessStates.GetNextController
                    NextControllerToLoad()

                Case SearchProcessStates.GetControllerVersion
                    SetControllerVersion()

                Case SearchProcessStates.GetControllerSignature
                    GetControllerSignature()

                Case SearchProcessStates.InitController
                    ' The current node must already be set here; NextControllerToLoad assigns it
                    ' before it moves the state to GetControllerVersion.
                    InitController(m_objControllerInProcess.Value)

                Case SearchProcessStates.CheckController
                    CheckControllerPassword()

                Case SearchProcessStates.AskForPassword
                    AskUserForControllerPassword()

                Case SearchProcessStates.LoadControllerData
                    LoadControllerConfigurationProcess()

                Case SearchProcessStates.FinishWithControllerSucceded
                    LoadControllerSucceded()

                Case SearchProcessStates.FinishWithControllerFailure
                    FailedToLoadController()

                Case SearchProcessStates.DoneLoadAllControllers
                    DoneLoadAllControllers()

            End Select

            ' Pauses 50 ms between steps so the thread does not spin on a step that leaves the
            ' state unchanged. The seven success steps of one house without a password prompt add
            ' at least 350 ms of sleep (7 × 50 ms).
            Thread.Sleep(50)

        Loop

    End Sub

    ''' <summary>
    ''' Prepare all search variables and classes  to a new search processes
    ''' </summary>
    Private Sub PrepareForSearch()

        ' The ping state is first set to PreparePingProcess and is only switched to the
        ' first-house state at the end, after the splash form is open.
        Utilities.WriteLoggerFile("clsSite", "PrepareForSearch", 0, 0, "PREPARE FOR SEARCH", 0)

        ' Runs before the explicit assignments below, so those assignments have the final word for
        ' the fields they set.
        SetClassMainMembersToThereDefaults()

        ' Tools stay disabled for the whole search; LoadMainScreen later calls
        ' EnableDisableTools(True).
        EnableDisableMainScreenTools(False)

        m_enumSreachProcessState = SearchProcessStates.PingProcess
        m_enumPingProcessState = PingControllersStates.PreparePingProcess

        ' The reconnect count is read by LoadMainScreen to decide whether to start the reconnect
        ' timer. AddValidateController decrements the first-load indicator but never below zero.
        m_intCountControllersInReconnectState = 0
        m_intFirstLoadIndicator = 0

        ' Both flags must be cleared here. A shutdown left from a previous search would otherwise
        ' end the new loop on its first pass, and a stale stop request would remain raised.
        m_boolConnectionShutdown = False
        m_boolStopSearchProcess = False

        ' Releases the node left from an earlier search. NextControllerToLoad starts from the list
        ' head only when this field is Nothing.
        Utilities.DisposeObject(m_objControllerInProcess)

        Try

            ' A failure to open the splash form is only logged, and preparation continues.
            g_frmMainForm.OpenForm(m_frmSearch, New frmSplash)


        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "PrepareForSearch", 0, 0, "While attempt to open search form: " & vbCrLf & ex.ToString, 0)

        End Try

        m_frmSearch.Refresh()

        ' Lets pending window messages, such as the splash form's paint, be processed before the
        ' ping process is released.
        Application.DoEvents()

        ' The search form now takes the ping events: the ping starts with the first house.
        m_enumPingProcessState = PingControllersStates.SET_NEXT_CONTROLLER_ID_NUMBER_STATE

    End Sub

#End Region

#Region "SetControllerVersion steps"

    ''' <summary>
    ''' Controller First Step Read Version Data
    ''' </summary>
    Private Sub SetControllerVersion()

        ' First per-house step. An exception while reading the version, preparing table data or
        ' updating the site image sends the house to FinishWithControllerFailure instead of the
        ' signature step.
        Try

            Utilities.WriteLoggerFile("clsSite", "GetControllerVersion", 0, 0, "Get Controller " & m_objControllerInProcess.Value.ControlNumber.ToString & " Version Data.", 0, config_set.DebugSet.LogScanProcess, True, "", False, False)


            g_frmMainForm.DisplayUserMessage(Language.Item("COMMON_MSG_ReceiveControllerData") & " Loading House: " & m_objControllerInProcess.Value.ControlNumber, 0, True, True, True)

            m_objControllerInProcess.Value.SetControllerVersion(False)

            m_objControllerInProcess.Value.InitTablePreferencesBasicData()

            ' The site image records the found controller's info. For connections other than Comm,
            ' SearchResultCompatibleWithImage later checks each controller's type and version
            ' against this same image.
            m_structSiteHousesImage.UpdateFoundControllerAttribute(m_objControllerInProcess.Value.ControllerInfo)

            m_enumSreachProcessState = SearchProcessStates.GetControllerSignature

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "GetControllerVersion", 0, 0, ex.ToString, 0, False, "", False)
            m_enumSreachProcessState = SearchProcessStates.FinishWithControllerFailure

        End Try

    End Sub

    ''' <summary>
    ''' Controller Second Step Read Signature Data
    ''' </summary>
    Private Sub GetControllerSignature()

        Dim done As Boolean = False

        ' The signature is requested only when StartConfigurationLoadProcess returns True.
        ' Whatever either call returns, the next state is InitController.
        If m_objControllerInProcess.Value.StartConfigurationLoadProcess() Then
            done = m_objControllerInProcess.Value.GetControllerSignature(False, True)
        End If

        m_enumSreachProcessState = SearchProcessStates.InitController

    End Sub

    ''' <summary>
    ''' Controller Third Step Read Signature Data
    ''' </summary>
    Private Function ReadControllerSignature(ByRef SignatureObj As cSignature) As Boolean

        Try

            ' Copies data with DataDirection.Read only after ReadData succeeds for the current
            ' house. A failed read or an exception returns False and leaves the data uncopied.
            If SignatureObj.ReadData(m_objControllerInProcess.Value.ControlNumber, 0) Then
                SignatureObj.CopyData(DataDirection.Read)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "ReadControllerSignature", 0, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Controller  Fourth Step Read System Property
    ''' Not implement yat
    ''' </summary>
    Private Function ReadControllerSystemProperty() As Boolean

        Try

            m_enumSreachProcessState = SearchProcessStates.InitController

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "ReadControllerSystemProperty", 0, 0, ex.ToString, 0, False, "", False)
            m_enumSreachProcessState = SearchProcessStates.InitController
        End Try

    End Function

    ''' <summary>
    ''' Controller secondary Step after receiving controller version  and before sending first main screen request 
    ''' </summary>
    ''' <param name="control"></param>
    Private Sub InitController(ByRef control As cController)

        Dim history_set As SitesHistoryViewItemsSets = config_set.GetSiteHistoryViewItemsSet(config_set.comm_set.conn_type, m_strFarmName)

        Utilities.WriteLoggerFile("clsSite", "InitController", 0, 0, "Start Init Controller", 0)

        ' Platinum-family controllers get their support object before the controller becomes
        ' ControlData.
        If Utilities.IsPLatinumFamily(control.ControlType) Then

            SetPlatinumSupportObject(control)

        End If

        ' LoadControllerCommandsData reads m_objControllerInProcess rather than the control
        ' argument. This method therefore relies on being passed the current node's value, as the
        ' main loop does.
        ControlData = control

        DoneFirstLoadSession = False

        LoadControllerCommandsData()

        If config_set.comm_set.conn_type = Utilities.TransportDevices.Comm Then
            config_set.global_set.LastFarmConnected_ID = "None"
        End If

        ' Status is set to Connect before the main-screen object and sensor DB are created. If the
        ' house later fails, FailedToLoadController overwrites it with Fail.
        control.StatusItem = ConnectionStatus.Connect

        control.CreateMainScreenObject()

        InitSensorDBProcess(control)

        Try

            ' The name comes from the configuration, keyed by connection type and controller
            ' number. If the lookup throws, the number text is used instead, so house 5 is named
            ' "5".
            control.NameItem = config_set.global_set.ControllerName(config_set.comm_set.conn_type, control.ControlNumber)

        Catch ex As Exception
            control.NameItem = control.ControlNumber.ToString
        End Try

        m_enumSreachProcessState = SearchProcessStates.CheckController

        Utilities.WriteLoggerFile("clsSite", "InitController", 0, 0, "End Init Controller", 0)

    End Sub

    ''' <summary>
    ''' Load Auxiliary controller Data like CSV doc and Paramters doc
    ''' </summary>
    Private Sub LoadControllerCommandsData()

        Const xelementName As String = "CommandsSet"

        ' Builds a CommandsSet root and has Utilities fill it from the controller type plus major,
        ' minor, revision and memory versions. CommandsData is assigned only if the fill
        ' completes; on an exception it keeps its previous value and the search goes on.
        With m_objControllerInProcess.Value.ControllerInfo
            Try

                Dim root = New XElement(xelementName)

                Utilities.GetControllerCommandsData(root, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)

                m_objControllerInProcess.Value.CommandsData = root
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsSite", "LoadControllerCommandsData", 0, 0, ex.ToString, 0, False, "", False)
            End Try
        End With

    End Sub

    ''' <summary>
    ''' Check the controller password and ask to have the entry code in more then one level 
    ''' </summary>
    Private Sub CheckControllerPassword()
        Try

            ' CheckPassword sets AskUserForPWD, which chooses the branch. If it throws, the prompt
            ' is skipped and the house goes straight to loading data.
            m_objControllerInProcess.Value.CheckPassword()

            If m_objControllerInProcess.Value.AskUserForPWD Then
                m_enumSreachProcessState = SearchProcessStates.AskForPassword
            Else
                m_enumSreachProcessState = SearchProcessStates.LoadControllerData
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "CheckReconnectedControllerPassword", 0, 0, ex.ToString, 0, False, "", False)
            m_enumSreachProcessState = SearchProcessStates.LoadControllerData

        End Try

    End Sub

    ''' <summary>
    ''' Ask User to enter the exist password.
    ''' </summary>
    Private Sub AskUserForControllerPassword()

        Try

            ' The login form gets a display time of 30. Whatever LoadPassword returns is mapped
            ' directly: True leads to loading data, False to the failure step, including the case
            ' where the controller's first password entry is 0.
            If LoadPassword(m_objControllerInProcess.Value, 30) Then
                m_enumSreachProcessState = SearchProcessStates.LoadControllerData

            Else
                m_enumSreachProcessState = SearchProcessStates.FinishWithControllerFailure
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "AskUserForPassword", 0, 0, ex.ToString, 0, False, "", False)
            m_enumSreachProcessState = SearchProcessStates.FinishWithControllerFailure
        End Try

    End Sub

    ''' <summary>
    ''' Controller successfully passed has been entered the system and The load controller configuration success.
    ''' now we can do some changes in the controller and build the new menu according to the Controller configuration 
    ''' </summary>
    Private Sub LoadControllerSucceded()

        Try

            ' Post-load setup runs in this order: language CSV, table preferences, extra
            ' configuration, special members, main-screen table data, and the menu last. An
            ' exception anywhere sends the house to the failure step even though its configuration
            ' loaded.
            m_objControllerInProcess.Value.LoadControlLanguageFromCSV()

            m_objControllerInProcess.Value.InitiateTablePreferences()

            m_objControllerInProcess.Value.ReadControllerExtraConfigurationData()

            m_objControllerInProcess.Value.InitControlerSpecailMembers()

            m_objControllerInProcess.Value.InitMainScreenTableData()

            m_objControllerInProcess.Value.BuildMenu()

            ' The loaded house gets its setting tab, as a reconnected house does; a house taken
            ' from the site image (still to validate) gets it when its reconnect succeeds.
            If Not m_objControllerInProcess.Value.ControllerNeedToValidate Then
                UpdateSettingTabs(m_objControllerInProcess.Value.ControlNumber, _AddRemoveSettingTab.AddTab)
            End If

            ' A successful house goes straight back to pick the next node; no extra state lies
            ' between houses.
            m_enumSreachProcessState = SearchProcessStates.GetNextController

        Catch ex As Exception
            m_enumSreachProcessState = SearchProcessStates.FinishWithControllerFailure
            Utilities.WriteErrorToFile("clsSite", "LoadControllerSucceded", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' Failed to load Controller configuration from controller.
    ''' </summary>
    Private Sub FailedToLoadController()
        Try

            ' The next state is set first so the loop still advances to the next house even if
            ' marking the controller below throws.
            m_enumSreachProcessState = SearchProcessStates.GetNextController

            ' A failed house stays in the list, flagged for validation and with status Fail. It
            ' does not get the setting tab that LoadControllerSucceded adds.
            m_objControllerInProcess.Value.ControllerNeedToValidate = True

            m_objControllerInProcess.Value.StatusItem = ConnectionStatus.Fail

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "FailedToLoadController", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    ''' <summary>
    ''' All exist controllers has been loaded to the controllers list .
    ''' start main screen build and start Rs232 cycle query.
    ''' </summary>
    Private Sub DoneLoadAllControllers()

        Try

            ' With no controllers, only the communication form is opened; the final Done
            ' assignment still ends the loop.
            If controllers_list.Count = 0 Then
                OpenCommunicationForm(ConnectionFormsType.None)
            Else

                ' If any controller's type or version is missing from the image, the image is
                ' marked as not existing. Main-screen parameters are cleared only when ClearSet is
                ' on.
                If Not SearchResultCompatibleWithImage() Then

                    Utilities.WriteLoggerFile("clsSite", "DoneLoadAllControllers", 0, 0, "Search Result Compatible With Image", 0, True, False, "", False, True)

                    m_structSiteHousesImage.ImageExist = False
                    If config_set.MainScreenParameters.ClearSet Then

                        config_set.MainScreenParameters.Clear(config_set.comm_set.conn_type)

                    End If

                End If

                ' The flag is cleared before saving, so one request produces one save.
                If m_structSiteHousesImage.SaveImage Then
                    m_structSiteHousesImage.SaveImage = False
                    SaveSiteImage()
                End If


                ' Focus moves to the first valid controller only when no house already has it, and
                ' it can stay Nothing if none qualifies.
                If m_objHouseInFocus Is Nothing Then

                    m_objHouseInFocus = FirstValidControllerInSite


                    If Not m_objHouseInFocus Is Nothing Then

                        m_objHouseInFocus.Value.SetHotKeysCaption()

                    End If

                End If

                ' The guard flag allows a single LoadMainScreen countdown per search, and marks
                ' the site connection as no longer in process.
                If Not m_boolMainScreenLoadCountdown Then
                    m_boolMainScreenLoadCountdown = True
                    m_boolConnectToSiteInProcess = False
                    ApplicationTimersClassObj.StartCoundown("Site", CountdownEventsID.LoadMainScreen, 1, Nothing)
                End If

                ' CByte throws for more than 255 controllers. The Catch below then logs it, and
                ' the state still becomes Done.
                m_intMainScreenFirstPass = CByte(controllers_list.Count)
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "DoneLoadAllControllers", 0, 0, ex.ToString, 0, False, "", False)
        End Try

        ' Set outside the Try, so the loop ends even if any step above throws.
        m_enumSreachProcessState = SearchProcessStates.Done

    End Sub

    ''' <summary>
    ''' Check if all controllers in current site has configuration that match to 
    ''' the site picture 
    ''' </summary>
    ''' <returns></returns>
    Private Function SearchResultCompatibleWithImage()

        Dim info As ControllerInfo

        ' Returns False at the first controller whose type or version is absent. An empty list
        ' returns True. Comm connections check the local-connection image from the configuration;
        ' other connections check the in-memory site image.
        For Each control In controllers_list

            info = control.ControllerInfo

            If config_set.comm_set.conn_type = Utilities.TransportDevices.Comm Then


                ' Enum.Parse throws if strControllerType is not a ControllerType name. The
                ' exception reaches the Catch in DoneLoadAllControllers, which skips the image
                ' save, focus and countdown.
                If Not config_set.SiteHousesImageForLocalConnection_Set.ControllerTypeExistInImage([Enum].Parse(GetType(ControllerType), info.strControllerType)) Then

                    Return False

                End If

                ' The version is checked as a three-element major, minor, revision array; the
                ' memory version plays no part.
                If Not config_set.SiteHousesImageForLocalConnection_Set.ControllerVersionExistInImage({info.ControllerVersionMajor, info.ControllerVersionMinor, info.ControllerVersionRevision}) Then

                    Return False
                End If

            Else

                If Not m_structSiteHousesImage.ControllerTypeExistInImage([Enum].Parse(GetType(ControllerType), info.strControllerType)) Then
                    Return False
                End If

                If Not m_structSiteHousesImage.ControllerVersionExistInImage({info.ControllerVersionMajor, info.ControllerVersionMinor, info.ControllerVersionRevision}) Then

                    Return False
                End If

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Find the next controller to load 
    ''' </summary>
    Private Sub NextControllerToLoad()

        ' This is called only in the GetNextController state, so the state test is true there. The
        ' branch depends on whether a current node exists.
        If (m_objControllerInProcess Is Nothing) And (m_enumSreachProcessState <> SearchProcessStates.DoneLoadAllControllers) Then

            m_objControllerInProcess = controllers_list.First

        Else

            ' Past the last node the field is reset to Nothing and the Exit skips the version
            ' step. With three houses, calls one to three select head, second and third, and the
            ' fourth call finds no Next and finishes.
            If m_objControllerInProcess.Next Is Nothing Then

                m_enumSreachProcessState = SearchProcessStates.DoneLoadAllControllers
                m_objControllerInProcess = Nothing

                Exit Sub

            Else
                m_objControllerInProcess = m_objControllerInProcess.Next

            End If

        End If

        m_enumSreachProcessState = SearchProcessStates.GetControllerVersion

    End Sub

    ''' <summary>
    ''' Main screen has been loaded and communication opened 
    ''' Now upload the hocuse configuration to the server and start the RS232 cycle query.
    ''' </summary>
    Private Sub LoadMainScreen()

        Try

            Utilities.WriteLoggerFile("clsSite", "LoadMainScreen", 0, 0, " START MAIN SCREEN BUILD", 0, True, False, "", False, False)

            LoadMainScreenData()

            ' The site configuration is uploaded only when the sensors DB manager is registered.
            If g_objSensorsDBManager.ISRegister Then

                g_objSensorsDBManager.UploadSiteConfigurationToServer(SiteControllersList)

            End If


            g_frmMainForm.SetGrid(False)


            ' The grid is rebuilt only when its selection mode is not full-column select.
            If g_frmMainForm.grdMainShow.SelectionMode <> DataGridViewSelectionMode.FullColumnSelect Then
                g_frmMainForm.buildDataGrid()
            End If

            SetMainScreenTab()

            g_frmMainForm.TabMainScreen.Dock = DockStyle.Fill
            ' The grid is moved into the first tab page and filled, and selecting index 0 shows
            ' it.
            g_frmMainForm.grdMainShow.Parent = g_frmMainForm.TabMainScreen.TabPages(0)
            g_frmMainForm.grdMainShow.Dock = DockStyle.Fill

            g_frmMainForm.TabMainScreen.SelectedIndex = 0

            SetMainScreenColsHeadersTextAndVisible()

            g_frmMainForm.MainScreenPanel.Dock = DockStyle.Fill
            g_frmMainForm.SettingTablesScreenPanel.Dock = DockStyle.Fill

            UpdateMainScreenPanel(True)

            EnableDisableTools(True)
            EnableDisableMainScreenMenuButton()

            Debug.WriteLine("End LOAD DATA BASE:" & My.Computer.Clock.LocalTime.ToLongTimeString & ":" & My.Computer.Clock.LocalTime.Millisecond)


            Utilities.WriteLoggerFile("SearchControllerTimer", "LoadMainScreen", 0, 0, "START MAIN TIMER", 0, True, False, "", False, False)
            ' The reconnect timer starts only if some controller is counted as reconnecting;
            ' PrepareForSearch resets that count to 0.
            If (m_intCountControllersInReconnectState > 0) Then ApplicationTimersClassObj.StartReconnectTimer()

            ' Runs last, after the grid, tabs, panels and tools are all set up.
            RunMainScreen()

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsTimers", "LoadMainScreen", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

#End Region

#Region "Get/Set member"


    Private Sub PrintThreads()

        Dim pname As String = Diagnostics.Process.GetCurrentProcess().ProcessName

        ' Lists every process with this process's name. Thread details come only from the first
        ' one returned, which need not be the current process.
        Dim sameNameProcesses() As Process = Diagnostics.Process.GetProcessesByName(pname)


        Utilities.WriteLoggerFile("", "", 0, 0, "START THREAD LIST:", 0, True, False, "", False, True)

        Utilities.WriteLoggerFile("", "", 0, 0, vbCrLf & vbCrLf & "        pp.count:   " & sameNameProcesses.Length, 0, True, False, "", False, False)
        Dim process As Process
        For Each process In sameNameProcesses
            Utilities.WriteLoggerFile("", "", 0, 0, "        p1 name:   " & process.ProcessName & "   number of thread " & process.Threads.Count, 0, True, False, "", False, False)
        Next


        Dim thread As ProcessThread
        For Each thread In sameNameProcesses(0).Threads

            Utilities.WriteLoggerFile("", "", 0, 0, vbCrLf, 0, True, False, "", False, False)
            Utilities.WriteLoggerFile("", "", 0, 0, "Thread Info:", 0, True, False, "", False, True)
            ' Each detail line is skipped for a thread in Terminated state, since such threads may
            ' not have these values to show.
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "thread       : " & thread.Id, 0, True, False, "", False, False)
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "Start Address: " & thread.StartAddress.ToString, 0, True, False, "", False, False)
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "started      : " & thread.StartTime.ToString, 0, True, False, "", False, False)
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "CPU time     : " & thread.TotalProcessorTime.ToString, 0, True, False, "", False, False)
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "priority     : " & thread.BasePriority, 0, True, False, "", False, False)
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "thread state : " & thread.ThreadState.ToString, 0, True, False, "", False, False)
            If (thread.ThreadState <> System.Diagnostics.ThreadState.Terminated) Then Utilities.WriteLoggerFile("", "", 0, 0, "Wait Reason  : " & thread.WaitReason.ToString, 0, True, False, "", False, False)

        Next

        Utilities.WriteLoggerFile("", "", 0, 0, vbCrLf, 0, True, False, "", False, True)
        Utilities.WriteLoggerFile("", "", 0, 0, "DONE THREAD LIST:", 0, True, False, "", False, True)

    End Sub

    ''' <summary>
    ''' Ask User to enter the Site Password
    ''' </summary>
    ''' <returns></returns>
    Public Function LoadPassword(controller As cController, Optional ByVal display_time As Integer = -1) As Boolean
        Dim reconnect_end As Boolean = False
        Dim pass As New frmLoginNew
        Dim PassBTN As DialogResult = System.Windows.Forms.DialogResult.No
        Dim ctrlnum As Integer = 0

        ' Return value, traced: False if the controller's first password entry is 0, if OK is
        ' pressed before the form's timer expires, or on an exception. True if OK is pressed after
        ' the timer expires, or if the result is anything but OK. That includes the paths where no
        ' dialog is shown, because PassBTN starts as No.
        ctrlnum = controller.ControlNumber

        pass.ControllerObj = controller

        ' Only a positive time is passed on; the default -1 leaves the form's own display time.
        If display_time > 0 Then
            pass.DisplayTime = display_time
        End If

        Try

            If Not controller.ControlPassword(0) = 0 Then

                ' A FirstPassword of -1 means no reference house is known yet, so the user is
                ' always asked.
                If FirstPassword = -1 Then

                    pass.controller_to_load = CByte(ctrlnum)

                    PassBTN = pass.ShowDialog()

                Else
                    If config_set.global_set.SamePassword Then

                        If FirstPassword = -1 Then

                            For i As Integer = 0 To m_listIntSiteExistControllersIDs.Count - 1

                                If Not Node(i).Value.ControllerNeedToValidate Then

                                    FirstPassword = i
                                    Exit For

                                End If

                            Next

                        End If

                        ' If no node exists at the stored index, the first index whose controller
                        ' does not need validation becomes the reference. The search is bounded by
                        ' the count of existing site controller IDs.
                        If Node(FirstPassword) Is Nothing Then

                            For i As Integer = 0 To m_listIntSiteExistControllersIDs.Count - 1

                                If Not Node(i).Value.ControllerNeedToValidate Then

                                    FirstPassword = i
                                    Exit For

                                End If

                            Next

                        End If

                        ' With a shared site password, a controller whose password at the
                        ' reference's level equals the reference's main password takes over that
                        ' password and level without any dialog.
                        If controller.ControlPassword(Node(FirstPassword).Value.PasswordLevel) <> Node(FirstPassword).Value.MainPassword Then

                            pass.controller_to_load = CByte(ctrlnum)

                            PassBTN = pass.ShowDialog()

                        Else

                            controller.MainPassword = Node(FirstPassword).Value.MainPassword
                            controller.PasswordLevel = Node(FirstPassword).Value.PasswordLevel

                        End If

                    Else

                        ' Without a shared password, only controllers that are not waiting for
                        ' validation are prompted.
                        If Not (controller.ControllerNeedToValidate) Then

                            pass.controller_to_load = CByte(ctrlnum)

                            PassBTN = pass.ShowDialog()

                        End If

                    End If

                End If

                If PassBTN = System.Windows.Forms.DialogResult.OK Then

                    controller.PasswordRequired = True

                    If pass.TimerExpire Then
                        reconnect_end = True
                    End If

                Else

                    ' After anything but OK, FirstPassword is set to this controller's number.
                    FirstPassword = ctrlnum

                    reconnect_end = True

                End If

            End If

            ' Table permissions are applied on every path that does not throw, including
            ' controllers with no password.
            controller.SetTablePermmision()

            Return reconnect_end

        Catch ex As Exception

            Utilities.WriteLoggerFile("clsSite", "ReadNextControllerData", 0, 0, " Add controller: " & controller.ControlNumber.ToString & " To Lost controller", 0)
            Return False

        Finally
            ' The login form is disposed on every path, including the returns above.
            pass.Dispose()
        End Try
    End Function

#End Region

#Region "Connect To Communicator"

    Private Sub SearchForCommunicator()

        Dim com_found As Boolean = False
        Dim ReadResult As Integer = 0
        Dim signal As Integer = 0
        Dim error_type As Boolean = True


        ' One-shot check: device 0 is pinged once per raised flag, and the flag is cleared
        ' whatever the result.
        If m_boolSearchCommunicator Then

            com_found = m_objCommunication.Ping(0, ReadResult, signal, error_type)

            If com_found Then

                ' ReadResult 7 after a successful ping is only logged.
                If ReadResult = 7 Then
                    Utilities.WriteLoggerFile("clsSite", "SearchForCommunicator", 0, 0, "Stop EOT Signal", 0, True, False, "", False, True)

                End If

            End If

            m_boolSearchCommunicator = False

        End If

    End Sub

    ''' <summary>
    ''' Ping the given device ID (the Communicator ID is 0) and read its protocol preferences
    ''' </summary>
    ''' <param name="DeviceID">the ID for ping request</param>
    ''' <param name="DeviceInfo">Device respond data Object</param>
    Private Function PingDevice(ByVal DeviceID As Integer, ByRef DeviceInfo As DeviceProtocolPreferences) As Boolean

        Dim com_found As Boolean = False

        Utilities.WriteLoggerFile("clsSite", "PingDevice", DeviceID, 0, "Get Device Protocol Version,Type,and big Endian ", 0, False, True, "", False, False)

        Try


            ' The ping receives DeviceInfo's ProtocolVersion, DeviceType and IsBigEndian as its
            ' result arguments. An exception returns False.
            com_found = m_objCommunication.Ping(DeviceID, DeviceInfo.ProtocolVersion, DeviceInfo.DeviceType, DeviceInfo.IsBigEndian)

            Return com_found

        Catch exp As Exception
            Utilities.WriteErrorToFile("clsSite", "PingDevice", 0, 0, exp.ToString, 0, False, "", False)
            Return False
        End Try


    End Function


    Private Function PingDeviceForNetworkTest(ByVal DeviceID As Integer) As Boolean

        Dim com_found As Boolean = False
        Dim ReadResult As Integer
        Dim signal As Integer
        Dim error_type As Boolean

        Utilities.WriteLoggerFile("clsSite", "PingDevice", DeviceID, 0, "Get Device Protocol Version,Type,and big Endian ", 0, False, True, "", False, False)

        Try

            ' The test connection is used only when a test is running, the test object exists and
            ' the main connection's status is not 0. Only the found flag is returned; the other
            ' ping results are discarded.
            If m_boolCommunicationTestInProcess And Not m_objTestCommunication Is Nothing Then

                If m_objCommunication.ConnectionStatus = 0 Then

                    com_found = m_objCommunication.Ping(DeviceID, ReadResult, signal, error_type)

                Else
                    com_found = m_objTestCommunication.Ping(DeviceID, ReadResult, signal, error_type)

                End If

            Else

                com_found = m_objCommunication.Ping(DeviceID, ReadResult, signal, error_type)

            End If


            Return com_found

        Catch exp As Exception
            Utilities.WriteErrorToFile("clsSite", "PingDevice", 0, 0, exp.ToString, 0, False, "", False)
            Return False
        End Try


    End Function


    Private Sub AddValidateController(ByRef controller As cController, Optional ByVal start_timer As Boolean = False)

        Try

            Utilities.WriteLoggerFile("clsSite", "AddValidateController", 0, 0, "controller: " & controller.ControlNumber.ToString, 0, True, False, "", False, False)

            ' This mirrors the successful load: the house is flagged for validation and its
            ' setting tab is removed. The reconnect timer starts only on request.
            controller.ControllerNeedToValidate = True

            UpdateSettingTabs(controller.ControlNumber, _AddRemoveSettingTab.RemoveTab)

            If start_timer Then

                ApplicationTimersClassObj.StartReconnectTimer()

            End If

            ' The first-load indicator is decremented but never below zero.
            If m_intFirstLoadIndicator > 0 Then
                m_intFirstLoadIndicator -= 1
            End If


        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "AddValidateController", 0, 0, ex.ToString, 0, False, "", False)

        End Try

    End Sub

    Private Sub HandleRequestToStopSearch()

        ' Under m_objSyncLockObject, the nullable ping target is logged if it is set, then the
        ' stop flag is raised. PrepareForSearch clears the flag again.
        SyncLock m_objSyncLockObject

            If Not m_intPingTargetControllerID Is Nothing Then

                Utilities.WriteLoggerFile("clsSite", "HandleRequestToStopSearch", 0, 0, "Receive request to abort scan process. controller how no in process: " & m_intPingTargetControllerID.Value.ToString & " Ping State: " & m_enumPingProcessState.ToString, 0, , True)

            End If


            m_boolStopSearchProcess = True

        End SyncLock

    End Sub

#End Region

End Class
