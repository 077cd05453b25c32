' Handles the main window's lifecycle and its deferred UI updates. Other code schedules work by
' starting a countdown under the client name "Main". When it expires, CountdownTimerExpireHandler
' dispatches on the target ID to the status-bar, alarm, COM-icon, lost-connection, form-loading
' and user-message routines, passing each the event's parameter list. DisplayUserMessage fills the
' shared m_strUserMessage, display-time and flag fields, which UserMessage later reads into the
' form held in m_frmForm, a slot SetFarmName also uses. A window close hides to the tray, while an
' application exit call starts a shutdown countdown whose expiry saves config and ends the
' process.
Imports DalnoMex
Imports DalnoMex.modConsts
Imports DalnoMex.Utilities

Partial Class mfrmMain
    Inherits System.Windows.Forms.Form

#Region "Window Events"

    ''' <summary>
    ''' Applies the selected language to tool-bar tooltips and menu captions. Any failure, such as a
    ''' missing key, is swallowed, so controls after the failing line keep their previous text.
    ''' </summary>
    Public Sub SetLanguageOfControlsText()
        Try
            ' The language tables are reloaded only when the configured index differs from the
            ' loaded one, so repeated calls with an unchanged setting just reapply the captions.
            If config_set.global_set.languageIndex <> Language.CurrentSelectedLanguage Then
                ' Both old tables are released before the new ones are loaded from Language.csv
                ' and Alarm.csv in LanguageFolder.
                DisposeObject(Language)

                DisposeObject(Language_Alarm)

                Language = Load_International_Msg(config_set.global_set.languageIndex, LanguageFolder & "Language.csv")

                Language_Alarm = Load_International_Msg(config_set.global_set.languageIndex, LanguageFolder & "Alarm.csv")

            End If


            btnHotKeys.ToolTipText = Language("COMMON_Tool_Tip5")
            btnMainScreen.ToolTipText = Language("COMMON_Tool_Tip0")

            btnSetting.ToolTipText = Language("COMMON_Tool_Tip1")
            btnCollect.ToolTipText = Language("COMMON_Tool_Tip9")
            btnUploadSettings.ToolTipText = Language("COMMON_UplaodTool_Tip")
            btnDownloadSettings.ToolTipText = Language("COMMON_DownlaodTool_Tip")

            btnRelay.ToolTipText = Language("COMMON_Tool_Tip3")
            btnVision.ToolTipText = Language("COMMON_Tool_Tip2")

            btnGraph.ToolTipText = Language("COMMON_Tool_Tip7")
            btnPrint.ToolTipText = Language("COMMON_Tool_Tip8")
            btnSendTo.ToolTipText = Language("COMMON_Tool_Tip13")

            btnAlarm.ToolTipText = Language("COMMON_Tool_Tip4")
            btnSet.ToolTipText = Language("COMMON_Tool_Tip6")
            btnHistoryBrowse.ToolTipText = Language("COMMON_Tool_Tip10")
            btnCollectErrors.ToolTipText = Language("COMMON_CollectErrorsBrowser")

            btnModem.ToolTipText = Language("COMMON_Tool_Tip14")
            btnHelp.ToolTipText = Language("COMMON_Tool_Tip15")

            btnExit.ToolTipText = Language("COMMON_Tool_Tip16")
            btnRelayExtension.ToolTipText = Language("COMMON_Tool_Tip17")
            btnInternet.ToolTipText = Language("COMMON_Tool_Tip18")
            btnCommunicator.ToolTipText = Language("COMMON_Tool_Tip20")

            ' For this product name the generic communicator tooltip set just above is replaced.
            If My.Application.Info.ProductName = "FarmNet" Then
                btnCommunicator.ToolTipText = Language("COMMON_FarmGuard")
            End If

            FileToolStripMenuItem.Text = Language("COMMON_Menu_File0")
            ExitToolStripMenuItem.Text = Language("COMMON_Menu_File1")

            ToolsToolStripMenuItem.Text = Language("COMMON_Menu_Tools0")
            LanguageToolStripMenuItem.Text = Language("COMMON_Menu_Tools1")
            ColorToolStripMenuItem.Text = Language("COMMON_Menu_Tools2")
            FTPEMailToolStripMenuItem.Text = Language("COMMON_FTP") & "/" & Language("COMMON_EMail")
            FTPToolStripMenuItem.Text = Language("COMMON_FTP")
            EMailToolStripMenuItem.Text = Language("COMMON_EMail")
            RegisterForWEBServicesToolStripMenuItem.Text = Language("COMMON_Menu_SetupRegisterForWEBServices")

            SetupToolStripMenuItem.Text = Language("COMMON_Menu_Setup0")
            NetworkSetupToolStripMenuItem.Text = Language("COMMON_Menu_Setup1")
            CustomizeMainScreenToolStripMenuItem.Text = Language("COMMON_Menu_Setup2")
            SirenActivationToolStripMenuItem.Text = Language("COMMON_Menu_Setup3")
            FarmNameToolStripMenuItem.Text = Language("COMMON_Menu_Setup9")
            AutoCollectToolStripMenuItem.Text = Language("COMMON_autocollect") & " " & Language("COMMON_Menu_Setup0")
            CollectMainScreenToolStripMenuItem.Text = Language("COMMON_Menu_Setup6")
            VisionSetupToolStripMenuItem.Text = Language("COMMON_Menu_Setup4")

            HelpToolStripMenuItem.Text = Language("COMMON_Menu_Help0")
            CommunicationManualToolStripMenuItem.Text = Language("COMMON_Menu_Help1")
            Manual_2_23.Text = Language("COMMON_Menu_Help5")
            AboutToolStripMenuItem.Text = Language("COMMON_Menu_Help8")
            Manual_2_83.Text = Language("COMMON_Menu_Help9")

            lblTunnel.Text = Language("COMMON_Levels_Of_Vents_Panel4")

            ExitToolStripMenuItem1.Text = Language("COMMON_Tool_Tip16")
            OpenToolStripMenuItem.Text = Language("COMMON_Open")

            cmdSend.Text = Language("COMMON_Send")
            ShowApplicationLogFileToolStripMenuItem.Text = Language("COMMON_Application_Logs")
            ShowLogToolStripMenuItem.Text = Language("COMMON_Core_Log")

            ViewVelvonoNetLogToolStripMenuItem.Text = Language("COMMON_View_Log")
            ResetVelvonoNetLogToolStripMenuItem.Text = Language("COMMON_Reset_Log")

            RestartLogToolStripMenuItem.Text = Language("COMMON_Devices_Log")

            ViewTransporterLogToolStripMenuItem.Text = Language("COMMON_View_Log")
            ResetTransporterLogToolStripMenuItem.Text = Language("COMMON_Reset_Log")

            ProtocolLogToolStripMenuItem.Text = Language("COMMON_Protocol_Log")

            ViewRNPLogToolStripMenuItem.Text = Language("COMMON_View_Log")
            ResetRNPLogToolStripMenuItem.Text = Language("COMMON_Reset_Log")

            OpenVelvonoNetFolderToolStripMenuItem.Text = Language("COMMON_Open") & " " & My.Application.Info.ProductName & " " & Language("COMMON_Folder")

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Prompts for a farm name only for GPRS cellular connections whose global_set entry for that
    ''' connection type is still empty. Other connection types never open the prompt.
    ''' </summary>
    Private Sub SetFarmName()
        Try
            If config_set.global_set(config_set.comm_set.conn_type) = "" And _
                config_set.comm_set.conn_type = TransportDevices.GPRS_CELLULAR Then
                ' The prompt goes into the shared m_frmForm slot and is closed straight after
                ' OpenForm returns.
                OpenForm(m_frmForm, New frmFarmName, True)
                CloseForm(m_frmForm)
            End If
        Catch ex As Exception

        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Runs the UI action for an expired countdown. Events for any client other than "Main" are
    ''' left untouched and are not disposed here.
    ''' </summary>
    Private Sub CountdownTimerExpireHandler(CountdownEventDef)
        If CountdownEventDef.EventClient <> "Main" Then Exit Sub

        With CountdownEventDef
            Select Case .enumCountdownTarget
                ' This branch ends the process, so the DisposeObject call at the bottom is never
                ' reached for it.
                Case CountdownEventsID.ApplicationClose
                    mySite.HideUserMessage()
                    DoApplicationCloseAction()
                    ' The tray icon is hidden and the window disposed here, on the UI thread: left to
                    ' Mono's finalizers at End, they ran after the X connection and the tool bar's
                    ' font were gone (FATAL, rc 255).
                    NotifyIcon1.Visible = False
                    Dispose()
                    End
                Case CountdownEventsID.Show_MainScreen_UserMessage
                    UserMessage(enumUserMessage.SHOW)
                Case CountdownEventsID.Hide_MainScreen_UserMessage
                    UserMessage(enumUserMessage.HIDE)
                Case CountdownEventsID.UpdateMainScreenAlarm
                    UpdateMainScreenAlarm(.EventParameters)
                Case CountdownEventsID.UpdateStatusBar
                    UpdateStatusBar(.EventParameters)
                Case CountdownEventsID.UpdateCOMStatus
                    UpdateCOMStatus(.EventParameters)
                Case CountdownEventsID.EnterLostConnectionToSiteMode
                    EnterLostConnectionToSiteMode()
                Case CountdownEventsID.LeaveLostConnectionToSiteMode
                    LeaveLostConnectionToSiteMode()
                Case CountdownEventsID.LoadForm
                    LoadCommForm(.EventParameters(0))
                ' UpdateAfterReceiveConfig is accepted but performs no action.
                Case CountdownEventsID.UpdateAfterReceiveConfig
                Case CountdownEventsID.UpdateMainScreenUIControls
                    UpdateMainScreenUIControls()
            End Select
        End With

        ' Every handled event except ApplicationClose is released once its action has run.
        DisposeObject(CountdownEventDef)
    End Sub

    ''' <summary>
    ''' Blocks the settings and collect buttons and shows a red lost-connection notice until
    ''' LeaveLostConnectionToSiteMode reverses it.
    ''' </summary>
    Private Sub EnterLostConnectionToSiteMode()
        btnSetting.Enabled = False
        btnCollect.Enabled = False

        StatusBarPanel1.Text = Language("COMMON_LostConnectionToSite")
        StatusBarFontColor = Color.Red

    End Sub


    Private Sub LeaveLostConnectionToSiteMode()
        btnSetting.Enabled = True
        btnCollect.Enabled = True

        StatusBarPanel1.Text = ""

        ' The first tab's caption is rebuilt from the house in focus only when it is blank, so a
        ' caption that is already set is kept.
        If TabMainScreen.TabPages(0).Text = "" Then
            Dim HouseName As String = modMain.GetNameOfControllerTypeForDisplayInTheTabMain(mySite.m_objHouseInFocus.Value)
            TabMainScreen.TabPages(0).Text = HouseName
        End If

    End Sub

    ''' <summary>
    ''' EventParameters(0) selects the target: True sets the siren menu check mark, False enables or
    ''' disables the alarm button. EventParameters(1) is the value, converted implicitly to Boolean.
    ''' </summary>
    Private Sub UpdateMainScreenAlarm(ByVal EventParameters As List(Of Object))
        Dim boolSourceIsAlarm As Boolean = EventParameters(0)
        Dim value = EventParameters(1)

        Try
            If boolSourceIsAlarm Then
                SirenActivationToolStripMenuItem.Checked = value
            Else
                btnAlarm.Enabled = value
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' EventParameters(0) is the status text and EventParameters(1) the font colour. Neither is
    ''' checked, so a list shorter than two entries throws here.
    ''' </summary>
    Private Sub UpdateStatusBar(ByVal EventParameters As List(Of Object))
        Dim strStatusBarText = EventParameters(0)

        StatusBarPanel1.Text = strStatusBarText

        StatusBarFontColor = EventParameters(1)

    End Sub


    ''' <summary>
    ''' update the COM Status bar panel (2) icon 
    ''' </summary>
    ''' <param name="EventParameters"></param>
    ''' <remarks></remarks>
    Public Sub UpdateCOMStatus(ByVal EventParameters As List(Of Object))
        Try
            Dim objIcon As Icon
            ' The icon it replaces is disposed here on the UI thread: left to the finalizer,
            ' libgdiplus frees it on that thread while the UI thread draws.
            Dim objOldIcon As Icon = StatusBarPanel2.Icon
            ' The comparison is trimmed and case-insensitive, but both branches do the same work:
            ' load the icon, set the colour from EventParameters(2) and assign the icon.
            If StrComp(Trim(StatusBarPanel1.Text), EventParameters(0), CompareMethod.Text) <> 0 Then
                ' The icon file is chosen by EventParameters(1); a value of 3 loads
                ' SkinFolder\CommonIcons\NetworkIcon3.ico.
                objIcon = New Icon(SkinFolder & "\CommonIcons\NetworkIcon" & EventParameters(1).ToString() & ".ico")
                StatusBarFontColor = EventParameters(2)

                StatusBarPanel2.Icon = objIcon
            Else
                Dim objicon2 As Icon
                objicon2 = New Icon(SkinFolder & "\CommonIcons\NetworkIcon" & EventParameters(1).ToString() & ".ico")
                StatusBarFontColor = EventParameters(2)

                StatusBarPanel2.Icon = objicon2
            End If
            ' The old icon is disposed only after the new one is assigned. If loading fails, the
            ' catch is reached first and the panel keeps the old icon.
            If objOldIcon IsNot Nothing Then objOldIcon.Dispose()
        Catch ex As Exception
            WriteErrorToFile("mfrmMain", "UpdateCOMStatus", 0, 0, ex.ToString)
        End Try
    End Sub


#Region "Data to house save\load"


    ''' <summary>
    ''' Sets m_boolSaveLoadInProcess, which SaveLoadSettingsProcessEnd clears. The pair marks a
    ''' settings save or load in progress.
    ''' </summary>
    Private Sub SaveLoadSettingsProcessStart()
        m_boolSaveLoadInProcess = True
    End Sub

    Private Sub SaveLoadSettingsProcessEnd()

        m_boolSaveLoadInProcess = False

    End Sub

#End Region

#Region "Application close handler"
    ''' <summary>
    ''' Stops timers and worker threads before touching config, so nothing else modifies config_set
    ''' while it is saved.
    ''' </summary>
    Private Sub DoApplicationCloseAction()
        mySite.StopAllTimers(False)


        mySite.ThreadsStop()

        Select Case config_set.comm_set.conn_type
            ' For GPRS cellular the in-memory entry is saved as is.
            Case TransportDevices.GPRS_CELLULAR
            Case Else
                Try
                    ' For any other connection type, the entry for the current connection type is
                    ' reloaded from the Config file on disk. This overwrites the in-memory value,
                    ' so Save writes back what was already stored for that key.
                    Dim objConfig As New Config

                    objConfig.Initialize()

                    DeserializeXMLFileToObject(GetType(Config), objConfig, SettingFolder & "Config")

                    config_set.global_set(config_set.comm_set.conn_type) = objConfig.global_set(config_set.comm_set.conn_type)
                Catch ex As Exception
                    WriteErrorToFile("mfrmMain", "mfrmMain_FormClosed", 0, 0, "While Saving To Config: " & ex.ToString)
                End Try

        End Select

        ' Config is saved and TempConfig.xml removed in one try, so a save failure also skips the
        ' deletion; both are logged under the FormClosed name.
        Try
            config_set.Save()

            'Delete temporary config (used for upload to site mode for FarmGuard devices only)
            If My.Computer.FileSystem.FileExists(SettingFolder & "TempConfig.xml") Then
                My.Computer.FileSystem.DeleteFile(SettingFolder & "TempConfig.xml")
            End If
        Catch ex As Exception
            WriteErrorToFile("mfrmMain", "mfrmMain_FormClosed", 0, 0, "While SerializeObjectToXMLFile: " & ex.ToString)
        End Try

        ' The logger closes last, after both error paths above have had their chance to write.
        CloseLogger()

    End Sub
#End Region


#Region "Windows Main Handlers"
    ''' <summary>
    ''' Startup order matters: global objects and event registration come before the logger, and
    ''' skin, layout and background images are applied before SetFarmName can open its prompt.
    ''' InitiateApplication runs last, once the UI and the database connection are set up.
    ''' </summary>
    Private Sub mfrmMain_Load(eventSender As System.Object, eventArgs As System.EventArgs) Handles MyBase.Load

        ' Sets the blinker timer of the main screen message.
        modMain.Main()

        InitGlobalObject()

        CheckUserAuthorization()

        RegisterForEvents()

        InitLogger()

        CheckIfAnotherApplicationInstanceExist()

        LoadSkin()

        SetApplicationVersionCompileDate()

        SetHebrewLayout()

        LoadControlsBackroundImages()

        SetFarmName()

        ' The caption text returned by SetApplicationCaption is passed on as the argument of the
        ' sensor database connection.
        ConnectToSensorDB_WCF(SetApplicationCaption(False))


        mySite.InitiateApplication()

    End Sub

    Private Sub mfrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only an application exit call leads to shutdown. The close is cancelled, a shutdown mode
        ' event is raised, and the ApplicationClose countdown is started with the configured wait
        ' time, during which a shutdown message is displayed.
        If e.CloseReason = CloseReason.ApplicationExitCall Then

            EventManagerObj.Raise_Event(clsEventsManager.Events.EnterApplicationShutDownMode, Nothing)

            e.Cancel = True
            ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.ApplicationClose, config_set.global_set.WaitTimeForApplicationShutdown)

            mySite.UpdateUserMessage(Language("COMMON_ApplicationShutDown"), config_set.global_set.WaitTimeForApplicationShutdown, True, True, True)

        Else
            ' Any other close reason, such as the window's close button, hides the form to the
            ' tray with a 3000 ms balloon tip, so the window never closes directly.
            e.Cancel = True

            Me.Hide()

            NotifyIcon1.Visible = True

            NotifyIcon1.ShowBalloonTip(3000, My.Application.Info.ProductName, Language("COMMON_Tray_Msg0") & Chr(13) & Language("COMMON_Tray_Msg1") & Chr(13) & Language("COMMON_Tray_Msg2"), ToolTipIcon.Info)


        End If
    End Sub

    Private Sub mfrmMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape is caught by an empty branch and does nothing.
        If e.KeyCode = Keys.Escape Then
        ElseIf e.Alt And e.KeyCode = Keys.F2 Then
            ' Alt+F2 reloads the application config after logging the request and pausing 100 ms.
            WriteLoggerFile("mfrmMain", "KeyDown", , , "Reload Config", , True)
            System.Threading.Thread.Sleep(100)
            LoadApplicationConfig_Set()
        End If

        ' Arrow suppression runs for every key, including after the branches above.
        SuppressArrowKey(sender, e)
    End Sub

    Private Sub SuppressArrowKey(sender As Object, e As KeyEventArgs)
        ' Left, Right, Home and End are swallowed on the grid only while it shows part of the
        ' table. For example, 5 of 12 columns suppresses them, while 0 or 12 lets them through.
        If (e.KeyCode = Keys.Right Or e.KeyCode = Keys.Left Or e.KeyCode = Keys.Home Or e.KeyCode = Keys.End) Then
            If DirectCast(sender, mfrmMain).ActiveControl IsNot Nothing Then
                If DirectCast(sender, mfrmMain).ActiveControl.Name = "dogGrid" Then
                    If (TableObj.ColumnsToDisplay > 0 And TableObj.ColumnsToDisplay < TableObj.TableTotalColumns) Then
                        e.SuppressKeyPress = True
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The exit button becomes usable only once the window has first been shown.
    ''' </summary>
    Private Sub mfrmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        btnExit.Enabled = True
    End Sub


#End Region

#Region "Display message to the user"

    Private Sub UserMessage(ShowHide As enumUserMessage)
        Select Case ShowHide
            Case enumUserMessage.SHOW
                ' The message form is stored in the shared m_frmForm slot, replacing whatever form
                ' OpenForm handles there.
                OpenForm(m_frmForm, New frmUserMessages, False)

                Try
                    ' A display time of zero leaves the form's own default time unchanged.
                    If m_intUserMessageDisplayTime <> 0 Then
                        CType(m_frmForm, frmUserMessages).MessageDisplayTime = m_intUserMessageDisplayTime
                    End If

                    ' An empty stored message falls back to a fixed "Receive data from house" text
                    ' with icon, progress bar and blinking all on.
                    If m_strUserMessage = "" Then
                        CType(m_frmForm, frmUserMessages).Message("Receive data from house: " & Chr(13) & Chr(10) & "Please Wait", True, True, True)
                    Else
                        CType(m_frmForm, frmUserMessages).Message(m_strUserMessage, m_boolShowIconInUserMessage, m_boolShowProgressBarInUserMessage, m_boolBlinkUserMessage)
                    End If


                    m_frmForm.Show()

                    m_frmForm.TopMost = True

                    m_frmForm.Focus()
                Catch ex As Exception
                    ' If configuring or showing the form fails, the fixed default message is
                    ' pushed to it instead.
                    CType(m_frmForm, frmUserMessages).Message("Receive data from house: " & Chr(13) & Chr(10) & "Please Wait", True, True, True)
                End Try


            Case enumUserMessage.HIDE
                If m_frmForm IsNot Nothing Then
                    ' Only a user-message form is closed, so a different form held in m_frmForm
                    ' stays open.
                    If m_frmForm.Name = "frmUserMessages" Then
                        CloseForm(m_frmForm)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Stores the message and its options in fields and schedules the SHOW action through the
    ''' "Main" countdown rather than opening the form directly. A later call before expiry
    ''' overwrites the stored values.
    ''' </summary>
    Public Sub DisplayUserMessage(msg_2_dspl As String, dspl_time As Integer, Optional ShowIcon As Boolean = True, Optional showProgressBar As Boolean = True, Optional BlinkMessage As Boolean = True)
        m_strUserMessage = msg_2_dspl
        m_intUserMessageDisplayTime = dspl_time

        m_boolShowIconInUserMessage = ShowIcon
        m_boolShowProgressBarInUserMessage = showProgressBar
        m_boolBlinkUserMessage = BlinkMessage

        ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.Show_MainScreen_UserMessage, 1)
    End Sub

    ''' <summary>
    ''' Hiding is likewise deferred through the countdown, arriving as the HIDE case of UserMessage.
    ''' </summary>
    Public Sub HideUserMessage()
        ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.Hide_MainScreen_UserMessage, 1)
    End Sub

#End Region

End Class
