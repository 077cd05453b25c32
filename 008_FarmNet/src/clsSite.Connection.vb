' Handles switching between transport types (local serial, remote serial, internet), connecting to
' a site, reacting to the transport's connect, disconnect, shutdown and error callbacks, and
' loading or saving the site's house image before a controller search thread starts.
' ChangeCommunicationDevice sends a type change to HandleRequestForChangeConnectionType. That
' either disconnects, leaving DisconnectionProccessCompleteCallback to finish the switch, or
' builds a new layer so that ConnectToSite can run, which then takes the local or the remote
' route. The methods share config_set.comm_set.conn_type, m_objCommunication,
' m_boolCommunicationDeviceChanged and m_listObjConnectionForms, and that list is indexed by the
' transport type value. SetCommunicationForms must therefore run before anything indexes the
' forms, which InitiateApplication ensures by calling it first.
Partial Friend Class clsSite
    ''' <summary>
    ''' Returns True when the caller must stop, because a disconnect now carries the change or the
    ''' user cancelled. Returns False when the new type was set up while disconnected, so
    ''' ChangeCommunicationDevice goes on to ConnectToSite.
    ''' </summary>
    Private Function HandleRequestForChangeConnectionType(ByVal NewConnectionTypeRequested As DalnoMex.Utilities.TransportDevices) As Boolean
        If CommunicationStatusIsConnect() Then
            ' A local link that found no controllers has nothing to lose, so the switch happens
            ' without asking for confirmation.
            If ((config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial) And (controllers_list.Count = 0)) Then
                config_set.comm_set.conn_type = NewConnectionTypeRequested
                Dim objButton As Windows.Forms.ToolStripButton
                objButton = Nothing
                ' The button argument is never read by SetMainScreenSelectedCommunicationButton,
                ' which rebuilds the toolbar from conn_type, so conn_type has to be assigned
                ' before this call.
                SetMainScreenSelectedCommunicationButton(objButton)
                ' Only a disconnect is started here, and the follow-up runs in
                ' DisconnectionProccessCompleteCallback once the transport reports back.
                DisconnectConnection()
                g_frmMainForm.Cursor = Cursors.Default
                Return True
            Else
                ' The "#" in the resource text becomes the farm name followed by a period and a
                ' line break.
                If MessageBox.Show(Language("COMMON_ChangeConnectionTypeMessage").ToString.Replace("#", m_strFarmName & "." & vbCrLf), My.Application.Info.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                    ' DisconnectionProccessCompleteCallback reads this flag to finish the switch,
                    ' and ActivateDisconnectionProcess reads it to decide whether to mark a
                    ' shutdown.
                    m_boolCommunicationDeviceChanged = True
                    WriteLoggerFile("", "", 0, 0, "Change connection from: " & config_set.comm_set.conn_type.ToString & " to: " & NewConnectionTypeRequested.ToString, 0, True, True, "", False, True)
                    config_set.comm_set.conn_type = NewConnectionTypeRequested
                    ' Farm names are stored per transport type, and only a switch to local serial
                    ' with no stored name opens the modal naming dialog.
                    If config_set.global_set.FarmName(config_set.comm_set.conn_type) = "" And NewConnectionTypeRequested = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                        Dim frmFarmNamesetting As New frmFarmName
                        frmFarmNamesetting.ShowDialog()
                        DisposeObject(frmFarmNamesetting)
                    End If
                    Dim objButton As Windows.Forms.ToolStripButton
                    objButton = Nothing
                    SetMainScreenSelectedCommunicationButton(objButton)
                    DisconnectConnection()
                    g_frmMainForm.Cursor = Cursors.Default
                    Return True
                Else
                    ' On Cancel, conn_type is left unchanged, and True still makes the caller exit
                    ' without connecting.
                    g_frmMainForm.Cursor = Cursors.Default
                    Return True
                End If
            End If
        Else
            ' Nothing is connected, so the type is applied directly, a layer is built for it and
            ' False lets the caller continue to ConnectToSite.
            config_set.comm_set.conn_type = NewConnectionTypeRequested
            If config_set.global_set.FarmName(config_set.comm_set.conn_type) = "" And NewConnectionTypeRequested = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                Dim frmFarmNamesetting As New frmFarmName
                frmFarmNamesetting.ShowDialog()
                DisposeObject(frmFarmNamesetting)
            End If
            Dim objButton As Windows.Forms.ToolStripButton
            objButton = Nothing
            SetMainScreenSelectedCommunicationButton(objButton)
            CreateCommunicationLayer()
            If config_set.comm_set.conn_type <> DalnoMex.Utilities.TransportDevices.LocalSerial Then
                OpenCommunicationForm(ConnectionFormsType.None)
            End If
            Return False
        End If
    End Function
    Public Sub ChangeCommunicationDevice(ByVal NewConnectionTypeRequested As DalnoMex.Utilities.TransportDevices, ByVal NumberOfHousesToSearch As Integer, Optional ByVal QAMode As Boolean = False)
        ' ChangeCommunicationDevice is the single entry for switching transport or reconnecting on
        ' the current one. Exceptions are logged, and the Finally block still runs.
        CloseCommunicationForm()
        Try
            My.Computer.Audio.Stop()
            m_boolCommunicationDeviceChanged = False
            ' There are three cases: a new type, the same type on a port that differs from the
            ' configured one, or the same type with nothing changed.
            If NewConnectionTypeRequested <> config_set.comm_set.conn_type Then
                Dim boolDoNotChangeConnectionFlow As Boolean
                boolDoNotChangeConnectionFlow = True
                boolDoNotChangeConnectionFlow = HandleRequestForChangeConnectionType(NewConnectionTypeRequested)
                If boolDoNotChangeConnectionFlow Then
                    Exit Sub
                End If
            ElseIf ((m_objCommunication.PortInUse <> config_set.comm_set.port_name) And (config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial)) Or ((m_objCommunication.PortInUse <> config_set.comm_set.modem_name) And (config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.RemoteSerial)) Then
                CreateCommunicationLayer()
            Else
                ' A remote serial link that is not connected goes through the modem farm list form
                ' and does not reach ConnectToSite.
                If (config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.RemoteSerial) And (Not CommunicationStatusIsConnect()) Then
                    OpenCommunicationForm(ConnectionFormsType.ModemFarmList)
                    Exit Sub
                End If
            End If
            g_frmMainForm.Cursor = Cursors.Default
            ConnectToSite(False, False)
        Catch ex As Exception
            WriteErrorToFile("clsSite", "ChangeCommunicationDevice", 0, 0, ex.ToString)

        Finally
            ' The Finally block also runs on each Exit Sub above, so after every call the
            ' auto-collect menu is shown only for local serial.
            If config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                g_frmMainForm.AutoCollectToolStripMenuItem.Visible = True
            Else
                g_frmMainForm.AutoCollectToolStripMenuItem.Visible = False
            End If
        End Try
    End Sub
    Public Function AbortConnectionAtempt() As Boolean
        ' Only remote serial has an abort action; the internet and local serial cases do nothing.
        Select Case config_set.comm_set.conn_type
            Case DalnoMex.Utilities.TransportDevices.RemoteSerial
                AbortDailingRemoteModem()
            Case DalnoMex.Utilities.TransportDevices.Internet
            Case DalnoMex.Utilities.TransportDevices.LocalSerial
        End Select
    End Function
    Public Function TestConnectionToHouse(ByVal HouseID As Integer) As Boolean
        ' While this flag is set, ConnectionProccessCompleteCallback ignores connect results, and
        ' nothing in this method clears it.
        m_boolCommunicationTestInProcess = True
        Return PingDeviceForNetworkTest(HouseID)
    End Function
    ''' <summary>
    ''' Rebuilds the toolbar, the grid font and the menu for the current conn_type; local serial
    ''' skips the toolbar part.
    ''' </summary>
    Private Sub SetMainScreenSelectedCommunicationButton(Optional ByRef SelectedButton As Windows.Forms.ToolStripButton = Nothing)
        If config_set.comm_set.conn_type <> DalnoMex.Utilities.TransportDevices.LocalSerial Then
            ' Both buttons are disabled first and re-enabled per type. A non-local type matching
            ' neither case, such as DebugOnline, leaves both disabled.
            g_frmMainForm.btnModem.Enabled = False
            g_frmMainForm.btnInternet.Enabled = False
            g_frmMainForm.ReLoadTable()
            Select Case config_set.comm_set.conn_type
                Case DalnoMex.Utilities.TransportDevices.Internet
                    g_frmMainForm.btnModem.Visible = False
                    g_frmMainForm.btnInternet.Enabled = True
                    g_frmMainForm.btnInternet.Visible = True
                Case DalnoMex.Utilities.TransportDevices.RemoteSerial
                    g_frmMainForm.btnModem.Enabled = True
                    g_frmMainForm.btnModem.Visible = True
                    g_frmMainForm.btnInternet.Visible = False
            End Select
        End If
        ' The font name, size and style are each stored per transport type.
        g_frmMainForm.grdMainShow.Font = New Drawing.Font(config_set.font_set.Main_Screen_FontName(config_set.comm_set.conn_type), config_set.font_set.Main_Screen_FontSize(config_set.comm_set.conn_type), config_set.font_set.Main_Screen_FontStyle(config_set.comm_set.conn_type))
        g_frmMainForm.grdMainShow.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        g_frmMainForm.SetMenuPanelWidth()
        g_frmMainForm.BuildMenuForSelectedController()
    End Sub
    Public Function CommunicationPortStatus(Optional ByVal PortName As String = "") As Communication.BaseTransport.Port_Status
        Return m_objCommunication.PortStatus(PortName)
    End Function
    Public Function CommunicationPortInUse() As String
        Return m_objCommunication.PortInUse
    End Function

    ''' <summary>
    ''' The transport calls this when a connect attempt ends. It stops early during a network test
    ''' or an application end.
    ''' </summary>
    Private Sub ConnectionProccessCompleteCallback(ByVal ConnectResult As Boolean)
        If m_boolCommunicationTestInProcess Or m_boolApplicationEndRequest Then
            Exit Sub
        End If
        WriteLoggerFile("clsSite", "HandleConnectionProccessComplete", 0, 0, "Complete Connect to " & config_set.comm_set.conn_type.ToString & " with " & ConnectResult.ToString, 0, True, True, "", False, True)
        HideUserMessage()
        ' The index is the transport type value, so m_listObjConnectionForms must already hold a
        ' form at that position.
        m_listObjConnectionForms(config_set.comm_set.conn_type).hide()
        CloseCommunicationForm()
        If ConnectResult Then
            If ConnectResult Then
                StartSearchControllerInSite()
                ' The farm name is taken for the connected type and registered with the collect
                ' settings before the caption is refreshed.
                m_strFarmName = config_set.global_set.FarmName(config_set.comm_set.conn_type)
                config_set.CollectSetting.AddFarm(m_strFarmName)
                g_frmMainForm.SetApplicationCaption(True)
            Else
                OpenCommunicationForm(ConnectionFormsType.None)
            End If
        Else
            ' The next connect rebuilds the layer: a transporter keeps its first address and port.
            m_boolDisconnectTrasporter = True
            ' The error code's name is appended to "COMMON_" to pick the resource text, and "#"
            ' becomes the configured port name.
            MessageBox.Show(Language("COMMON_" & m_objCommunication.CommunicationError.ErrorCode.ToString).ToString.Replace("#", config_set.comm_set.port_name & " "), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            OpenCommunicationForm(ConnectionFormsType.None)
        End If
    End Sub
    Public Sub UpdateUserMessage(ByVal msg_2_dspl As String, Optional ByVal dspl_time As Integer = 0, Optional ByVal ShowIcon As Boolean = True, Optional ByVal showProgressBar As Boolean = True, Optional ByVal BlinkMessage As Boolean = True)
        WriteLoggerFile("clsSite", "UpdateUserMessage", 0, 0, msg_2_dspl)
        g_frmMainForm.DisplayUserMessage(msg_2_dspl, dspl_time, ShowIcon, showProgressBar, BlinkMessage)
    End Sub
    Public Sub HideUserMessage()
        g_frmMainForm.HideUserMessage()
    End Sub
    Public ReadOnly Property ConnectionShutdown As Boolean
        Get
            Return m_boolConnectionShutdown
        End Get
    End Property


    ''' <summary>
    ''' For example, a transport on RemoteSerial with the configuration now on LocalSerial gives
    ''' True, while a transport on Internet with the configuration on RemoteSerial gives False.
    ''' </summary>
    Private Function ConnectionChangeFromRemoteToLocal() As Boolean
        If m_objCommunication.ConnectionType <> config_set.comm_set.conn_type Then
            If config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Resets state through ActivateDisconnectionProcess first, while the changed flag is still
    ''' set, so no shutdown is marked. The flag is then cleared and the transport's type is synced,
    ''' and only a switch to local serial reconnects automatically.
    ''' </summary>
    Private Sub DisconnectionProccessCompleteCallback(ByVal DisconnectDevice As Boolean)
        WriteLoggerFile("clsSite", "HandleDisconnectionProccessComplete", 0, 0, "Disconnect From " & m_objCommunication.ConnectionType.ToString & " result: " & DisconnectDevice.ToString, 0, True, True, "", False, True)
        ActivateDisconnectionProcess(Nothing)
        If m_boolCommunicationDeviceChanged Then
            m_boolCommunicationDeviceChanged = False
            If ConnectionChangeFromRemoteToLocal() Then
                ' ConnectionChangeFromRemoteToLocal has to be evaluated before this assignment,
                ' because it compares against the very value being overwritten.
                m_objCommunication.ConnectionType = config_set.comm_set.conn_type
                ConnectToSite()
            Else
                m_objCommunication.ConnectionType = config_set.comm_set.conn_type
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both branches log the error text and pass non-Nothing data, so ActivateDisconnectionProcess
    ''' skips its idle-status and form step. Only the primitive branch checks m_objCommunication for
    ''' Nothing before reading it.
    ''' </summary>
    Private Sub ConnectionShutDownCallback(ByVal ShutDownData As Object)
        WriteLoggerFile("clsSite", "HandleConnectionShutDown", 0, 0, "", 0, True, False)
        If ShutDownData.GetType.IsPrimitive Then
            If m_objCommunication IsNot Nothing Then
                WriteLoggerFile("clsSite", "HandleConnectionShutDown", 0, 0, Language("COMMON_" & m_objCommunication.CommunicationError.ErrorCode.ToString), 0, True, False)
            End If
            ActivateDisconnectionProcess(ShutDownData)
        Else
            If Not ShutDownData.GetType.IsPrimitive Then
                WriteLoggerFile("clsSite", "HandleConnectionShutDown", 0, 0, Language("COMMON_" & m_objCommunication.CommunicationError.ErrorCode.ToString), 0, True, False)
                ActivateDisconnectionProcess(ShutDownData)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Clears the class members and the main panel, then raises the search stop flags. Idle status
    ''' is shown only for Nothing, which is the normal disconnect completion, and remote types also
    ''' reopen the connection form.
    ''' </summary>
    Private Sub ActivateDisconnectionProcess(ByVal DisconnectData As Object)
        Try
            HideUserMessage()
            SetClassMainMembersToThereDefaults()
            UpdateMainScreenPanel(False)
            HandleMainScreenCollectUpdate()
            m_boolStopSearchProcess = True
            m_boolSearchCommunicator = True
            If DisconnectData Is Nothing Then
                If config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                    UpdateStatusBar(Language("COMMON_SystemIdle"), Drawing.Color.Green)
                    ShowCommStatus(Language("COMMON_SystemIdle"), , Drawing.Color.Green)
                Else
                    UpdateStatusBar(Language("COMMON_SystemIdle"), Drawing.Color.Green)
                    ShowCommStatus(Language("COMMON_SystemIdle"), , Drawing.Color.Green)
                    OpenCommunicationForm(ConnectionFormsType.None)
                End If
            End If
            ' During a device change the shutdown flag is left unset, so ConnectionShutdown
            ' reports only disconnects that were not part of a switch.
            If Not m_boolCommunicationDeviceChanged Then
                m_boolConnectionShutdown = True
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "ActivateDisconnectionProcess", 0, 0, ex.ToString)
        End Try
    End Sub
    Private Sub HandleCommunicationErrors(ByVal CommunicationErrorData As Object)
        If m_boolApplicationEndRequest Then
            Exit Sub
        End If
        Dim strMessageToShow As String
        ' CType throws if the callback passes any other object type, and this method has no
        ' handler for that.
        Dim CommError As Communication.CommunicarionErrorInfo = CType(CommunicationErrorData, Communication.CommunicarionErrorInfo)
        With CommError
            strMessageToShow = Language("COMMON_" & .ErrorCode.ToString)
            ' The markers are "#" for serial, "@" for account, "$" for password, "&" for URL and
            ' "^" for a line break. Each Replace acts on the previous result, so an account such
            ' as "a&b" has its "&" replaced by the URL.
            strMessageToShow = strMessageToShow.Replace("#", .InternetDeviceSN).Replace("@", " " & .Account).Replace("$", " " & .PWD).Replace("&", " " & .URL).Replace("^", vbCrLf)
        End With
        Windows.Forms.MessageBox.Show(strMessageToShow, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' SetCommunicationForms creates fresh form instances before one is opened.
        SetCommunicationForms()
        OpenCommunicationForm(ConnectionFormsType.None)
    End Sub
    Private Sub HandleRequestToDisconnect()

    End Sub
    Private Sub HandleApplicationEndRequest()
        ' The flag is set first so that callbacks fired by stopping collection or disconnecting
        ' return early.
        m_boolApplicationEndRequest = True
        WriteLoggerFile("clsSite", "HandleApplicationEndRequest", 0, 0, "Receive Request For Ending the program", 0, True, True, "", False, True)
        If CollectInProcess() Then
            StopCollectTask()
        End If
        If CommunicationStatusIsConnect() Then
            m_objCommunication.Disconnect()
        End If

    End Sub

    Private Sub AbortDailingRemoteModem()
        ' The dialing screen is hidden before the disconnect request.
        CloseDialingScreen()
        m_objCommunication.Disconnect()
    End Sub
    ''' <summary>
    ''' The cast works only when conn_type indexes one of the two frmDialing slots that
    ''' SetCommunicationForms adds last; any other slot throws InvalidCastException.
    ''' </summary>
    Public Sub ShowDialingScreen(ByVal PhoneNumber As String)
        CType(m_listObjConnectionForms(config_set.comm_set.conn_type), frmDialing).btnCancel.Text = Language("COMMON_Cancel")
        CType(m_listObjConnectionForms(config_set.comm_set.conn_type), frmDialing).Text = Language("COMMON_Modem_msg11")
        CType(m_listObjConnectionForms(config_set.comm_set.conn_type), frmDialing).lblUpper.Text = Language("COMMON_Modem_msg0") & " " & Trim(PhoneNumber)
        ' The upper label becomes the dial message and trimmed phone number, then a comma, spacing
        ' and the trimmed farm name.
        CType(m_listObjConnectionForms(config_set.comm_set.conn_type), frmDialing).lblUpper.Text += ",    " & Language("COMMON_Modem_msg1") & Trim(m_strFarmName)
        CType(m_listObjConnectionForms(config_set.comm_set.conn_type), frmDialing).lblLower.Text = Language("COMMON_Modem_msg2")
        m_listObjConnectionForms(config_set.comm_set.conn_type).Show()
    End Sub
    Private Sub CloseDialingScreen()
        ' A call from a non-UI thread is re-run on the form's thread through Invoke, using this
        ' same method.
        If m_listObjConnectionForms(config_set.comm_set.conn_type).InvokeRequired Then
            m_listObjConnectionForms(config_set.comm_set.conn_type).Invoke(New CloseDialingScreenDelegate(AddressOf CloseDialingScreen), New Object() {})
        Else
            Try
                ' The Exit Sub still runs the Finally block, so hide is called even when the form
                ' is already invisible.
                If m_listObjConnectionForms(config_set.comm_set.conn_type).Visible = False Then
                    Exit Sub
                End If

            Catch ex As Exception
                WriteErrorToFile("clsSite", "CloseDialingScreen", 0, 0, ex.ToString)
            Finally
                m_listObjConnectionForms(config_set.comm_set.conn_type).hide()
            End Try

        End If
    End Sub
    Public Sub InitiateApplication()
        ' The forms list has to exist before the layer and the connect, because the callbacks
        ' index it by transport type.
        SetCommunicationForms()
        ResetTransporterDeviceDelayTime()
        CreateCommunicationLayer()
        ConnectToSite()
    End Sub
    Public Sub ConnectToSite(Optional ByVal FromAppLoad As Boolean = False, Optional ByVal forceDisconnect As Boolean = False)
        ' Nothing in this method clears the in-process flag.
        m_boolConnectToSiteInProcess = True
        CloseCommunicationForm()
        ResetTransporterDeviceDelayTime()
        UpdateMainScreenPanel(False)
        ' An existing connection is reused, and a layer is created only when disconnected.
        If Not CommunicationStatusIsConnect() Then
            CreateCommunicationLayer()
        End If
        If RequestForLocalConnection() Then
            HandleRequestForLocalConnection()
        Else
            ' Remote routes need the farm list database loaded before the modem or internet forms
            ' open.
            g_objFarmListDBManager.LoadDB()
            HandleRequestForRemoteConnection()
        End If
    End Sub

    Private Function RequestForLocalConnection() As Boolean
        ' DebugOnline is treated as local, just like LocalSerial.
        If config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.DebugOnline Or config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial Then
            Return True
        End If
        Return False
    End Function

    Private Sub HandleRequestForLocalConnection()
        g_frmMainForm.FarmNameToolStripMenuItem.Enabled = True
        ' An empty port name opens network setup instead of attempting a connection.
        If config_set.comm_set.port_name <> "" Then
            EstablishConnection("", config_set.comm_set.port_name, config_set.comm_set.baud_rate)
        Else
            OpenCommunicationForm(ConnectionFormsType.NetworkSetup)
        End If
    End Sub
    Private Sub HandleRequestForRemoteConnection()
        g_frmMainForm.AutoCollectToolStripMenuItem.Visible = False
        g_frmMainForm.FarmNameToolStripMenuItem.Enabled = False
        If m_boolApplicationEndRequest Then
            Exit Sub
        End If
        ' A remote link that is already connected skips dialing and goes straight to a search
        ' without reloading forms.
        If CommunicationStatusIsConnect() Then
            g_frmMainForm.SetApplicationCaption(True)
            StartSearchControllerInSite(False)
            Exit Sub
        End If
        Select Case config_set.comm_set.conn_type
            Case DalnoMex.Utilities.TransportDevices.RemoteSerial
                HandleRequestForModemConnection()

            Case DalnoMex.Utilities.TransportDevices.Internet
                HandleRequestForInternetConnection()

        End Select
    End Sub
    Private Sub HandleRequestForModemConnection()
        ' A modem counts as defined when modem_name is not empty.
        If Not ModemDefine() Then
            OpenCommunicationForm(ConnectionFormsType.NetworkSetup)
        End If
        CloseCommunicationForm()
        g_frmMainForm.btnModem.Enabled = True
        OpenCommunicationForm(ConnectionFormsType.ModemFarmList)
    End Sub
    Private Sub HandleRequestForInternetConnection()
        CloseCommunicationForm()
        g_frmMainForm.btnCommunicator.Enabled = False
        g_frmMainForm.btnInternet.Enabled = True
        OpenCommunicationForm(ConnectionFormsType.InternetFarmList)
    End Sub

    Private Sub InitSensorDBProcess(ByRef control As cController)
        Dim Optional_Request_MTSP As Integer = 0
        Dim Optional_Request_SensorSource As Integer = 1
        Dim Optional_Request_SensprNumber As Integer = 2

        Try
            ' Passes the shared sensors database manager to the controller, and a failure is
            ' logged with that controller's number.
            control.SetReferenceOFSensorsDBManager(g_objSensorsDBManager)
        Catch ex As Exception
            WriteErrorToFile("", "", control.ControlNumber, 0, ex.ToString)
        End Try
    End Sub
    Private Sub ResetTransporterDeviceDelayTime()
        m_arrayIntDefaultTransporterDelayTime.Clear()
        ' The four entries line up with the transport type index, so index 0 carries a delay of 0,
        ' followed by the local, modem and internet delays.
        m_arrayIntDefaultTransporterDelayTime.AddRange(New Integer() {0, config_set.comm_set.LocalDeviceDelayTime, config_set.comm_set.ModemDeviceDelayTime, config_set.comm_set.InternetDeviceDelayTime})
    End Sub
    Private Sub SetCommunicationForms()
        ' The slots hold a plain form at positions 0 and 1 and a frmDialing at positions 2 and 3,
        ' and code indexes them by the transport type value.
        m_listObjConnectionForms.Clear()
        m_listObjConnectionForms.Add(New Form)
        m_listObjConnectionForms.Add(New Form)
        m_listObjConnectionForms.Add(New frmDialing)
        m_listObjConnectionForms.Add(New frmDialing)
    End Sub
    Private Function ModemDefine() As Boolean
        If config_set.comm_set.modem_name <> "" Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub ClearImage()

    End Sub
    Public Sub CreateImage(ByVal SelectedHouses As List(Of Integer))

    End Sub
    Public Sub StartNewImageFromControllerMap(ByVal ControllersIDs As List(Of Byte))
        ' The map-scan flag keeps LoadImage from replacing this image with the stored local image.
        m_boolMapScanImage = True
        m_structSiteHousesImage = New SiteHousesImage(ControllersIDs, Nothing, True)
    End Sub
    Public Sub StartNewImage(Optional ByVal NumberOfConterollersToSearch As Byte = MAXIMUM_CONTROLLER_NUM)
        m_structSiteHousesImage.StartNewImage(NumberOfConterollersToSearch)
    End Sub
    Private Sub SaveSiteImage()
        ' Saves only when ImageExist is False, writing local serial results to config_set and
        ' other types to the farm list record.
        If m_structSiteHousesImage.ImageExist Then

        Else
            Try
                m_structSiteHousesImage.SetImageData()
                If config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                    config_set.SiteHousesImageForLocalConnection_Set.copy_exist_set(m_structSiteHousesImage.GetFoundHousesIDs, m_structSiteHousesImage.HousesControllersAttribute)
                    config_set.Save()
                Else
                    g_objFarmListDBManager.SiteControllersAttributeImage(False) = m_structSiteHousesImage.HousesControllersAttribute
                    g_objFarmListDBManager.SiteControllersIDImage = m_structSiteHousesImage.GetFoundHousesIDs
                    g_objFarmListDBManager.SaveRecord()
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "SaveSiteImage", 0, 0, ex.ToString)
            End Try

        End If
    End Sub
    Private Sub LoadImage()
        WriteLoggerFile("clsSite", "LoadImage", 0, 0, "LOAD IMAGE", 0, True, True, "", False, True)
        If config_set.comm_set.conn_type <> DalnoMex.Utilities.TransportDevices.LocalSerial Then
            ' Remote types always reload from the farm record. An empty stored ID list starts a
            ' new image sized by the site's controller count.
            m_structSiteHousesImage = New SiteHousesImage(g_objFarmListDBManager.SiteControllersIDImage, g_objFarmListDBManager.SiteControllersAttributeImage(True), False)
            If g_objFarmListDBManager.SiteControllersIDImage.Count = 0 Then
                StartNewImage(g_objFarmListDBManager.NumberOfControllersInSite)
            End If
        Else
            ' Local serial reloads from config_set only when no new image and no map scan is
            ' pending.
            If Not m_structSiteHousesImage.NewImage And Not m_boolMapScanImage Then
                m_structSiteHousesImage = New SiteHousesImage(config_set.SiteHousesImageForLocalConnection_Set.HousesIDs, config_set.SiteHousesImageForLocalConnection_Set.HousesControllersAttribute, False)
            End If
        End If
        ' Assigning Nothing to an Integer sets it to 0.
        m_intPingTargetControllerID = Nothing
    End Sub
    Public Sub StartSearchControllerInSite(Optional ByVal FromAppLoad As Boolean = False)
        ' Both conditions must hold to skip. If SearchControllerAtApplicationStart is False but
        ' PreventScanningAtStartup is also False, the search still runs.
        If Not config_set.global_set.SearchControllerAtApplicationStart And config_set.DebugSet.PreventScanningAtStartup Then
            WriteErrorToFile("", "", 0, 0, "SearchControllerAtApplicationStart = False")
            Exit Sub
        End If
        Try
            LoadImage()
            If config_set.comm_set.conn_type = DalnoMex.Utilities.TransportDevices.LocalSerial Then
                ' On local serial with no image in memory, none in config_set and none pending,
                ' network setup opens so houses can be defined.
                If Not m_structSiteHousesImage.ImageExist And config_set.SiteHousesImageForLocalConnection_Set.HousesIDs.Count = 0 And Not m_structSiteHousesImage.NewImage Then
                    OpenCommunicationForm(ConnectionFormsType.NetworkSetup)
                    Exit Sub
                End If
            End If
            PrepareForSearch()
            ' PrepareForSearch runs on the calling thread, and the search itself runs on a
            ' separate thread.
            RunThread(New Threading.ThreadStart(AddressOf SearchProcessMainThread))
        Catch ex As Exception
            WriteErrorToFile("clsSite", "Search", 0, 0, ex.ToString)
        End Try
    End Sub


End Class
