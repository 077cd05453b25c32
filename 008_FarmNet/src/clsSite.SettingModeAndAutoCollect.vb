' Drives a site's main-screen customization, the alarm polling that runs while tables are being
' read from a controller, thread and timer shutdown, and the automatic and manual history collect.
' Alarm polling is a state machine: one state variable, m_enumCheckAlarmState, is advanced by a
' polling thread that calls one step handler per pass. Each handler sets the next state, and a
' shared linked-list node tracks which controller is being read. Auto-collect works in a fixed
' order: a timer tick checks whether a local or server-requested collect is due and starts a
' countdown. StartCollectProcess then loads the houses and tables, resets the UI and launches the
' collect task, whose per-table and per-house callbacks update progress and pick the next step.
#Region "importing namespaces"
Imports System.Threading
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SpreadsheetLight
Imports PlatinumPro
Imports SolnoLio

Imports Ralsator
Imports Belrirel
Imports System.Data.SqlClient
Imports DevicesGroupsManager
Imports System.Threading.Tasks

#End Region

Partial Friend Class clsSite
    '=================================================================================================================
    'Class Main Screen functions
    '=================================================================================================================
#Region "Main screen functionality"
    ''' <summary>
    ''' Maps a concrete controller type to the family the rest of the site works with.
    ''' Platinum-family types become PLATINUM and AC-family types become AC2000. The Platinum test
    ''' runs first, so a type in both families maps to PLATINUM. The six listed single types map to
    ''' themselves, and any other type returns the enum's zero value from New ControllerType.
    ''' </summary>
    Private Function GetControllerFamilyType(ByVal ControlType As ControllerType) As ControllerType
        Dim retContollerFamily As New ControllerType
        If Utilities.IsPLatinumFamily(ControlType) Then
            retContollerFamily = ControllerType.PLATINUM
        ElseIf Utilities.IsACFamily(ControlType) Then
            retContollerFamily = ControllerType.AC2000
        ElseIf ControlType = ControlType.LANCO_Generic_32 Then
            retContollerFamily = ControllerType.LANCO_Generic_32
        ElseIf ControlType = ControlType.ControlID_2_23 Then
            retContollerFamily = ControllerType.ControlID_2_23
        ElseIf ControlType = ControlType.ControlID Then
            retContollerFamily = ControllerType.ControlID
        ElseIf ControlType = ControlType.ID_3002 Then
            retContollerFamily = ControllerType.ID_3002
        ElseIf ControlType = ControlType.ID_2002 Then
            retContollerFamily = ControllerType.ID_2002
        End If
        Return retContollerFamily
    End Function


    ''' <summary>
    ''' Stores the status, sensors and active line counts from the parameters manager in the
    ''' FirstColor, SecondColor and ThirdColor slots kept for the current connection type.
    ''' </summary>
    Private Sub SetMainScreenRowsDivision()

        config_set.main_screen_set.FirstColor(config_set.comm_set.conn_type) = m_objMainScreenParametersManager.NOFStatusLinesInMainScreenGrid
        config_set.main_screen_set.SecondColor(config_set.comm_set.conn_type) = m_objMainScreenParametersManager.NOFSensorsLinesInMainScreenGrid
        config_set.main_screen_set.ThirdColor(config_set.comm_set.conn_type) = m_objMainScreenParametersManager.NOFActiveLinesInMainScreenGrid


    End Sub
    Private Sub SetMainScreenCustomization()

        ' With zero or one saved entry for this connection type, the saved set is treated as
        ' absent and the manager's full parameter list is copied into the config. With two or more
        ' entries, the saved entries are applied back onto the manager instead.
        If Not config_set.MainScreenParameters.MainScreenParameters(config_set.comm_set.conn_type).Count > 1 Then

            config_set.MainScreenParameters.copy_set(config_set.comm_set.conn_type, Me.m_objMainScreenParametersManager.MainScreenParameters)
        Else

            Dim mainScreenParams = config_set.MainScreenParameters.MainScreenParameters(config_set.comm_set.conn_type)

            For index As Integer = 0 To mainScreenParams.Count - 1
                ' A ParameterKey that is not a MainScreenParametersKeys name makes Enum.Parse
                ' throw. The empty Catch then skips only that entry, and the loop carries on with
                ' the next saved parameter.
                Try

                    Dim paramKey As MainScreenParametersKeys = CType([Enum].Parse(GetType(MainScreenParametersKeys), mainScreenParams(index).ParameterKey), MainScreenParametersKeys)

                    ' Relevance is only ever raised to True here and never cleared, so an entry
                    ' already marked relevant stays relevant.
                    If m_objMainScreenParametersManager.ItemRelevant(paramKey) Then
                        mainScreenParams(index).UpdateRelevantStatus(True)
                    End If

                    ' The saved display flag wins: it overwrites whatever display status the
                    ' manager held for this key.
                    m_objMainScreenParametersManager.UpdateItemsDisplayStatusByKey(paramKey, mainScreenParams(index).ParameterIsDisplay)
                Catch ex As Exception

                End Try
            Next

        End If


    End Sub
#End Region

    '=================================================================================================================
    'Class set functions 
    '=================================================================================================================
    'CheckForAlarmsWhileInSettingMode
    '   start time for readind alarm(read Active alarm from controller, if there is any active alarm save it in alarm table)

#Region "Check For Alarms While In Setting Mode"
    ''' <summary>
    ''' Forwards a table request to the house in focus only when no collect is running. Without a
    ''' focused house it logs, shows a message and returns. During a collect the request is dropped.
    ''' Only menus whose upper-cased name contains HISTORY get a user message; any other menu is
    ''' ignored after the log line.
    ''' </summary>
    Public Sub SettingModeRequest(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableName As String, ByRef GridEventsRequest As List(Of TableGridEventsHandlerDefinition))
        If m_objHouseInFocus Is Nothing OrElse m_objHouseInFocus.Value Is Nothing Then
            WriteErrorToFile("clsSite", "SettingModeRequest", 0, 0, "No House In Focus!!", 0, False, "")
            UpdateUserMessage(Language("COMMON_NoHouseSelectedForSettingTable"), 10, True, True)
            Exit Sub
        Else
            If Not Me.CollectInProcess Then
                WriteLoggerFile("clsSite", "SettingModeRequest", 0, 0, "Start Request Process from controller for table " & RequestedTableKey & "(key)  ," & RequestedTableName & " (lang name)", 0, True)
                m_objHouseInFocus.Value.SetReferenceToRequestedControllerTable(MenuName, RequestedTableKey, RequestedTableName, GridEventsRequest)
            Else
                WriteLoggerFile("clsSite", "SettingModeRequest", 0, 0, "Start Request Process from controller for table " & RequestedTableKey & "(key)  ," & RequestedTableName & " (lang name)", 0, True)
                If MenuName.ToUpper.Contains("HISTORY") Then
                    WriteErrorToFile("clsSite", "SettingModeRequest", m_objHouseInFocus.Value.ControlNumber, 0, "Collect state indicate collect In Process: " & "m_m_enumCollectState=" & m_enumCollectState.ToString, 0, False, "")
                    UpdateUserMessage(Language("COMMON_OpenHistoryTableWhileAutoCollectInProcess"), 10, True, True)
                End If
            End If
        End If
    End Sub
    Public Property InSettingMode() As Boolean
        Get
            Return m_boolSettingMode
        End Get
        Set(ByVal value As Boolean)
            m_boolSettingMode = value
        End Set
    End Property
    ''' <summary>
    ''' The state and the starting node must be set before the thread starts, because the thread
    ''' loop ends as soon as the state is IDLE. Polling always begins at the first controller in
    ''' controllers_list.
    ''' </summary>
    Private Sub StartCheckForAlarmsWhileInSettingMode()
        m_enumCheckAlarmState = SettingModeState.READ_ALARM
        m_linkListNodeNextHouseForAlaramRead = controllers_list.First
        RunThread(AddressOf CheckForAlarmsThread)
    End Sub
    ''' <summary>
    ''' Runs one state handler per pass, then sleeps 5 seconds, until a handler sets IDLE. States
    ''' with no case here, such as IN_PROCESS and READ_ALARM_FAILED, do nothing and are re-checked
    ''' on the next pass. A successful read takes four passes per controller: READ_ALARM,
    ''' READ_ALARM_OK, GET_NEXT_CONNNROLLER, CHECK_MODE_STATE. That is about 20 seconds per
    ''' controller; a failed read skips CheckAlarm and takes about 15.
    ''' </summary>
    Private Sub CheckForAlarmsThread()
        Do While Not m_enumCheckAlarmState = SettingModeState.IDLE
            Select Case m_enumCheckAlarmState
                Case SettingModeState.READ_ALARM
                    ' READ_ALARM stays pending, with the state left unchanged, while a send-to is
                    ' in process or while the table read/write flag is off. When a history process
                    ' is active, the read is skipped and polling moves to the next controller.
                    If Not m_boolSendToInProcess Then
                        If ApplicationTimersClassObj.TableReadWruteProcess Then
                            'read alarm
                            If Me.ControlData.HistoryProcessState = CollectStates.NONE Then
                                ReadAlarms()
                            Else
                                m_enumCheckAlarmState = SettingModeState.GET_NEXT_CONNNROLLER
                            End If
                        End If
                    End If
                Case SettingModeState.READ_ALARM_FAILED
                Case SettingModeState.READ_ALARM_OK
                    CheckAlarm()
                Case SettingModeState.GET_NEXT_CONNNROLLER
                    SetNextControllerForReadAlarm()
                Case SettingModeState.CHECK_MODE_STATE
                    CheckModeState()
                Case SettingModeState.NETWORK_FAILURE
                    NetworkFailureState()
            End Select
            ' The sleep runs after every handler, including the one that sets IDLE, so the thread
            ' exits up to 5 seconds after polling stops.
            Thread.Sleep(5000)
        Loop
    End Sub
    Private Sub ReadAlarms()
        ' IN_PROCESS marks the step as taken. If the node is Nothing, no read happens and the
        ' state stays IN_PROCESS, which the thread loop has no case for.
        m_enumCheckAlarmState = SettingModeState.IN_PROCESS
        If m_linkListNodeNextHouseForAlaramRead IsNot Nothing Then




            Try
                ' The format is chosen from this site's ControlData memory version, not from the
                ' node's controller. Below 15 the legacy cNetAlarm structure is used; 15 or higher
                ' uses ActiveAlarm. CheckAlarm applies the same threshold so that it inspects the
                ' structure filled here.
                If Me.ControlData.CtrlMemoryVersion < 15 Then

                    ' The previous result is disposed and replaced with a fresh object before
                    ' every read, so CheckAlarm never sees alarms left over from an earlier
                    ' controller.
                    Utilities.DisposeObject(m_structAlarm)

                    m_structAlarm = New SolnoLio.cNetAlarm
                    If m_linkListNodeNextHouseForAlaramRead.Value.ReadAlarmFromController(m_structAlarm) Then
                        m_enumCheckAlarmState = SettingModeState.READ_ALARM_OK
                    Else
                        m_enumCheckAlarmState = SettingModeState.GET_NEXT_CONNNROLLER
                    End If
                Else
                    Utilities.DisposeObject(Me.ControlData.m_structActiveAlarm)
                    Me.ControlData.m_structActiveAlarm = New ActiveAlarm
                    If m_linkListNodeNextHouseForAlaramRead.Value.ReadActiveAlarmFromController(Me.ControlData.m_structActiveAlarm) Then
                        m_enumCheckAlarmState = SettingModeState.READ_ALARM_OK
                    Else
                        m_enumCheckAlarmState = SettingModeState.GET_NEXT_CONNNROLLER
                    End If

                End If

            Catch ex As Exception
                ' Any exception during the read is treated like a failed read: polling moves on to
                ' the next controller without checking alarms.
                m_enumCheckAlarmState = SettingModeState.GET_NEXT_CONNNROLLER
            End Try
        End If
    End Sub
    Private Sub CheckAlarm()
        m_enumCheckAlarmState = SettingModeState.IN_PROCESS

        ' DisplayAlarm is called only when the checked structure reports at least one alarm,
        ' either active-alarm list entries or a legacy AlarmCount above zero. Either way, polling
        ' then moves to the next controller.
        If Me.ControlData.CtrlMemoryVersion >= 15 Then
            m_linkListNodeNextHouseForAlaramRead.Value.CheckAlarmNew(Me.ControlData.m_structActiveAlarm)
            If Me.ControlData.m_structActiveAlarm.ListStructActiveAlarm.Count > 0 Then
                DisplayAlarm()
            End If
        Else
            m_linkListNodeNextHouseForAlaramRead.Value.CheckAlarm(m_structAlarm)

            If m_structAlarm.AlarmCount > 0 Then
                DisplayAlarm()
            End If
        End If

        m_enumCheckAlarmState = SettingModeState.GET_NEXT_CONNNROLLER
    End Sub
    Private Sub SetNextControllerForReadAlarm()
        m_enumCheckAlarmState = SettingModeState.IN_PROCESS

        ' Advances round-robin and wraps at the end. With controllers A, B and C, the node after C
        ' is A again.
        If m_linkListNodeNextHouseForAlaramRead.Next IsNot Nothing Then
            m_linkListNodeNextHouseForAlaramRead = m_linkListNodeNextHouseForAlaramRead.Next
        Else
            m_linkListNodeNextHouseForAlaramRead = controllers_list.First
        End If

        m_enumCheckAlarmState = SettingModeState.CHECK_MODE_STATE
    End Sub
    ''' <summary>
    ''' Polling continues only while the site is in TABLE_READING mode. Any other mode sets IDLE,
    ''' which ends the thread after its next sleep.
    ''' </summary>
    Private Sub CheckModeState()

        If m_enumMainScreenORTableSettingMode <> SystemGeneralState.TABLE_READING Then
            m_enumCheckAlarmState = SettingModeState.IDLE
        Else
            m_enumCheckAlarmState = SettingModeState.READ_ALARM
        End If
    End Sub
#End Region
    '=================================================================================================================
    'ThreadsStop
    '=================================================================================================================
    Sub ThreadsStop()
        ' Join(10) waits at most 10 ms per thread and does not stop the thread, so this returns
        ' even if the threads keep running. Only threads that is_thread_running reports as running
        ' are joined.
        Try
            If is_thread_running(g_objPortCommThread) Then g_objPortCommThread.Join(10)

            If is_thread_running(testTablesThread) Then testTablesThread.Join(10)

            If is_thread_running(relaysTableThread) Then relaysTableThread.Join(10)

        Catch ex As Exception
            ' On failure the main form cursor is reset to the default, so it does not stay as a
            ' wait cursor.
            WriteErrorToFile("clsSite", "ThreadsStop", 0, 0, ex.ToString)
            g_frmMainForm.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only for a live thread that is not sleeping, waiting or joining, whether
    ''' foreground or background, and not aborted or stopped. A thread blocked in Sleep therefore
    ''' counts as not running. A Nothing thread or any exception gives False.
    ''' </summary>
    Function is_thread_running(ByVal thread As Thread) As Boolean

        Try
            If thread Is Nothing Then
                Return (False)
            ElseIf thread.IsAlive And thread.ThreadState <> (ThreadState.Background Or ThreadState.WaitSleepJoin) And thread.ThreadState <> Threading.ThreadState.WaitSleepJoin And thread.ThreadState <> Threading.ThreadState.Aborted And thread.ThreadState <> Threading.ThreadState.Stopped Then
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "is_thread_running", 0, 0, ex.ToString)
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' The table-reading and relays timers are always stopped. The refresh-tables timer keeps
    ''' running only when KeepRefreshTable is True.
    ''' </summary>
    Sub StopAllTimers(Optional ByVal KeepRefreshTable As Boolean = False)
        ApplicationTimersClassObj.ReadingControllerTableTimer.Stop()
        If Not KeepRefreshTable Then
            ApplicationTimersClassObj.m_timerRefreshTables.Stop()
        End If
        ApplicationTimersClassObj.relaysTableTimer.Stop()
    End Sub
    '=================================================================================================================
    'AutoCollect Functionality
    '=================================================================================================================
#Region "Auto Collect Functionality"
    ''' <summary>
    ''' Returns False only when local auto-collect is off and the sensors DB manager exists but is
    ''' inactive, or when that check throws. With local auto-collect on, or with no DB manager, it
    ''' returns True.
    ''' </summary>
    Private Function AutoCollectActive() As Boolean
        If Not config_set.AutoCollect_set.AutoCollectActive Then

            Try

                If g_objSensorsDBManager IsNot Nothing Then
                    If Not g_objSensorsDBManager.IsActive Then
                        WriteLoggerFile("clsSite", "AutoCollectActive", 0, 0, "DBManager.IsActive = False", 0, config_set.DebugSet.LogUploadProcess, True)
                        Return False
                    End If
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "AutoCollectActive", 0, 0, ex.ToString)
                Return False
            End Try
        End If

        Return True
    End Function
    Private Sub AutoCollectTimeElapsed()
        WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, , , config_set.DebugSet.LogUploadProcess, True)

        ' Outside FromFile mode, nothing is scheduled while the sensors DB manager is inactive.
        If Not config_set.comm_set.conn_type = Utilities.TransportDevices.FromFile Then
            If Not g_objSensorsDBManager.IsActive Then Exit Sub
        End If

        ' Starts at 0 and is passed to both TimeToCollect calls below. Its value after those calls
        ' is the countdown length used further down.
        Dim TimeToCollectInMiliSec As Integer
        Dim TimeToAutoCollect As Boolean = False


        If config_set.AutoCollect_set.AutoCollectActive Then TimeToAutoCollect = config_set.AutoCollect_set.TimeToCollect(TimeToCollectInMiliSec)
        If Not TimeToAutoCollect Then
            Try
                WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, "Time for LOCAL AutoCollect is False, check time to ROMOTE AutoCollect (get time from the SERVER)", 0, config_set.DebugSet.LogUploadProcess, True)

                ' The server is asked only while no remote collect is flagged. This method never
                ' clears the flag, so once it is True, later ticks skip the server query.
                If Not m_boolRemoteCollectInProcess Then m_boolRemoteCollectInProcess = g_objSensorsDBManager.TimeToCollect(TimeToCollectInMiliSec, config_set.DebugSet.LogUploadProcess)
                WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, "Time for REMOTE AutoCollect (TimeToCollectInMiliSec=" & TimeToCollectInMiliSec.ToString & " Sec).", 0, config_set.DebugSet.LogUploadProcess, True)

            Catch ex As Exception
                WriteErrorToFile("clsSite", "AutoCollectTimeElapsed", 0, 0, ex.ToString)
            End Try
        End If
        ' A collect is scheduled only when it is due, the collect state machine is idle, no
        ' auto-collect is running and no countdown has started yet. Otherwise the reason is
        ' logged.
        If TimeToAutoCollect Or m_boolRemoteCollectInProcess Then

            'Time to autoCollect is elapsed

            If m_enumCollectState = CollectStates.COLLECT_IDLE Then
                If Not m_boolAutoCollectRunning And Not m_boolAutoCollectCountdownStart Then

                    ' The value is multiplied by 30 and the log reports the result in seconds; a
                    ' value of 4 becomes 120.
                    TimeToCollectInMiliSec = TimeToCollectInMiliSec * 30
                    ' The countdown flag is set before the countdown starts, so the next timer
                    ' tick cannot schedule a second countdown.
                    m_boolAutoCollectCountdownStart = True
                    WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, "Auto Collect schedule to start in: " & TimeToCollectInMiliSec.ToString & " Sec.", 0, True, True)
                    ApplicationTimersClassObj.StartCoundown("Site", CountdownEventsID.AUTO_COLLECT, TimeToCollectInMiliSec, Nothing)
                Else
                    WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, "Auto Collect NOT START YET [m_boolAutoCollectRunning = " & m_boolAutoCollectRunning.ToString & "],[m_boolAutoCollectCountdownStart = " & m_boolAutoCollectCountdownStart.ToString & "]", 0, config_set.DebugSet.LogUploadProcess, True)
                End If
            Else
                WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, "Auto Collect NOT START YET [m_enumCollectState <> CollectStates.COLLECT_IDLE]", 0, config_set.DebugSet.LogUploadProcess, True)
            End If
        Else
            WriteLoggerFile("clsSite", "AutoCollectTimeElapsed", 0, 0, "Auto Collect NOT START YET [TimeToAutoCollect = " & TimeToAutoCollect.ToString & "],[m_boolCollectForUploadInProcess = " & m_boolRemoteCollectInProcess.ToString & "]", 0, config_set.DebugSet.LogUploadProcess, True)
        End If
    End Sub
#End Region

    '=================================================================================================================
    'Class Collect
    '=================================================================================================================
    '=================================================================================================================
    'Load Collect Setting Form
    '=================================================================================================================
    Public Sub LoadCollectSettingForm(Optional ByVal ForAutoCollect As Boolean = False)
        'Used By AutoCollect And While Moving between TableType(Langauge property for xml table)

        If m_frmCollect.IsDisposed Then

            ' A disposed form cannot be shown again, so a new instance replaces it. ForAutoCollect
            ' is then set on every call, whether the form is new or reused.
            m_frmCollect = New frmNewCollect
        End If
        m_frmCollect.ForAutoCollect = ForAutoCollect
        ' An open form is restored if minimized and brought to the front rather than shown again.
        If m_frmCollect.Visible Then
            If m_frmCollect.WindowState = FormWindowState.Minimized Then m_frmCollect.WindowState = FormWindowState.Normal
            m_frmCollect.TopLevel = True
            m_frmCollect.Focus()
        Else
            m_frmCollect.Show()
        End If
    End Sub

    '=================================================================================================================
    'StartCollectProcess
    '=================================================================================================================

    Public Sub StartCollectProcess()
        ' Filled by LoadHousesAndTablesRequestedForCollect when it refuses to start, and written
        ' to the error log.
        Dim ReaoneWhyCollectIsnotStarted As String = ""
        Try
            'there is a collect in process start auto collect for upload only for houses that there collected

            If m_boolRemoteCollectInProcess Then
                ' A server-requested collect stops any settings download before the house and
                ' table lists are loaded.
                g_objSensorsDBManager.StopDownloadSetting()
            End If
            ' On success the per-run state is reset: no current house, abort flag off and
            ' saved-house count 0. Then the state machine starts.
            If LoadHousesAndTablesRequestedForCollect(ReaoneWhyCollectIsnotStarted) Then
                Try

                    m_objHouseInCollect = Nothing
                    m_boolAbortCollectingProcess = False
                    m_intSavedHouseCount = 0
                    InitCollectUI()
                Catch ex As Exception
                    WriteErrorToFile("clsSite", "StartCollectProcess", 0, 0, ex.ToString)
                End Try

                WriteLoggerFile("clsSITE", "StartCollectProcess", 0, 0, "  START COLLECTING PROCESS   " & vbNewLine, 0, True, False, "", False, True)
                StartCollectStateMachine()
            Else
                WriteErrorToFile("clsSite", "StartCollectProcess", 0, 0, ReaoneWhyCollectIsnotStarted & vbNewLine & "COLLECT PROCESS ABORTED")
                m_boolAutoCollectRunning = False
                ' Marking the task canceled and the state COLLECT_FINISHED, then calling
                ' CollectProcessDone, ends the run as if it had finished. The canceled flag also
                ' lets the next StartCollectStateMachine call create a new task.
                m_boolCollectTaskCanceled = True
                m_enumCollectState = CollectStates.COLLECT_FINISHED
                CollectProcessDone()
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "StartCollectProcess", 0, 0, ex.ToString & vbNewLine & "COLLECT PROCESS ABORTED")
            ' The failure message box appears only for a local collect, so a server-requested
            ' collect fails without a dialog.
            If Not m_boolRemoteCollectInProcess Then
                System.Windows.Forms.MessageBox.Show(Language("COMMON_FailedToStartCollect"))
            End If
            m_boolAutoCollectRunning = False
            m_boolCollectTaskCanceled = True
            m_enumCollectState = CollectStates.COLLECT_FINISHED
            CollectProcessDone()
        End Try
    End Sub
    ''' <summary>
    ''' The local house list is always read first. A server-requested collect then replaces it with
    ''' the server's list. An empty house list refuses the collect. Otherwise the table list is
    ''' checked: the server's for a remote collect, the local config's for a local one. An empty
    ''' table list also refuses it. Any exception here propagates to StartCollectProcess's outer
    ''' Catch.
    ''' </summary>
    Private Function LoadHousesAndTablesRequestedForCollect(ByRef ReaoneWhyCollectIsnotStarted As String) As Boolean
        WriteLoggerFile("clsSite", "LoadHousesAndTablesRequestedForCollect", 0, 0, "Load the houses and tables requested for the collect", 0, config_set.DebugSet.LogUploadProcess, , , , True)
        m_listIntHousesNumberToCollect = config_set.CollectSetting.GetHousesMarkedForCollect(m_strFarmName)

        If m_boolRemoteCollectInProcess Then
            m_listIntHousesNumberToCollect = g_objSensorsDBManager.HousesToCollect
        End If
        If m_listIntHousesNumberToCollect.Count = 0 Then
            ReaoneWhyCollectIsnotStarted = "NO HOUSES DEFINED FOR COLLECT!!"
            Return False
        Else
            If m_boolRemoteCollectInProcess Then

                If g_objSensorsDBManager.TablesToCollect Is Nothing OrElse g_objSensorsDBManager.TablesToCollect.Count = 0 Then
                    ReaoneWhyCollectIsnotStarted = "NO Tables DEFINED IN SERVER FOR COLLECT!!"
                    Return False
                End If
            Else
                If config_set.CollectSetting.GetHouseTablesMarkedForCollect(m_strFarmName).Count = 0 Then
                    ReaoneWhyCollectIsnotStarted = "NO Tables DEFINED LOCALY FOR COLLECT!!"
                    Return False
                End If

            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' Disables the buttons that would start another collect or settings transfer while collecting.
    ''' The collect form's progress bars are reset only if that form exists and is not disposed.
    ''' </summary>
    Private Function InitCollectUI() As Boolean
        Try

            g_frmMainForm.btnCollectErrors.Visible = False
            g_frmMainForm.btnHistoryBrowse.Enabled = False
            g_frmMainForm.btnCollect.Enabled = False
            g_frmMainForm.btnDownloadSettings.Enabled = False
            g_frmMainForm.btnUploadSettings.Enabled = False
            If Not m_frmCollect Is Nothing AndAlso Not m_frmCollect.IsDisposed Then
                m_intCollectProgressBarValue = 0
                m_frmCollect.prgPlusHouse.Value = 0
                m_frmCollect.prgTable.Value = 0
                m_frmCollect.prgBarFiles.Visible = False
                m_frmCollect.ChangeControlText("")
            End If
            Return True
        Catch ex As Exception
            ' On failure the four disabled buttons are enabled again. The collect-errors button
            ' stays hidden.
            WriteErrorToFile("clsSite", "InitCollectUI", 0, 0, ex.ToString)
            g_frmMainForm.btnHistoryBrowse.Enabled = True
            g_frmMainForm.btnCollect.Enabled = True
            g_frmMainForm.btnDownloadSettings.Enabled = True
            g_frmMainForm.btnUploadSettings.Enabled = True
        End Try
        Return False
    End Function
    Private Sub StartCollectStateMachine()
        ' A new history collect manager is created on every call, even when the collect task is
        ' already running and no new task is started.
        m_objCollect = New clsHistoryCollectManager(True)

        If m_boolAutoCollectRunning Then
            UpdateMainScreenMessage(Language("COMMON_AutoCollectInProcess"), True, , Color.Red.ToArgb, Color.LightGray.ToArgb)
        End If
        If m_boolRemoteCollectInProcess Then
            UpdateMainScreenMessage(Language("COMMON_AutoCollectForUploadInProcess"), True, , Color.Red.ToArgb, Color.LightGray.ToArgb)
        End If
        ' A new task is started only when none exists or the previous one was canceled.
        If m_objCollectTask Is Nothing OrElse m_boolCollectTaskCanceled Then
            DisposeObject(m_objCollectTask)
            ' The token source cancels itself after the configured watchdog minutes, converted to
            ' milliseconds.
            m_objCollectTaskCancelToken = New System.Threading.CancellationTokenSource(FromMinutesToMiliSec(config_set.AutoCollect_set.CollectWatchdogTimeInMinutes))
            ' The first house is selected synchronously, before Task.Run, so the collect task
            ' starts with a house already chosen.
            _COLLECT_GET_HOUSE()

            m_objCollectTask = Task.Run(AddressOf RunCollectTask)
        Else

            WriteErrorToFile("clsSite", "StartCollectStateMachine", 0, 0, "Collect Is Already Running")
        End If


    End Sub
    ''' <summary>
    ''' The column names are translated strings, so they follow the language active when the table
    ''' is created.
    ''' </summary>
    Private Sub InitCollectErrorTable()

        m_dtCollectErrors = New DataTable
        With m_dtCollectErrors.Columns
            .Add(Language("COMMON_Num"))
            .Add(Language("COMMON_House"))
            .Add(Language("COMMON_Massage"))
        End With
    End Sub
    ''' <summary>
    ''' TableInfo is a "name,display name" string. For example, "T1,Temperature" logs T1 and shows
    ''' Temperature. With no comma, index 1 throws. A display name that itself contains a comma is
    ''' cut at that comma. m_objHouseInCollect must be set, because its ControlNumber is logged.
    ''' </summary>
    Private Sub StartTableCollect(ByVal TableInfo As Object)
        Dim tableName As String = TableInfo.ToString.Split(",")(0)
        Dim tableLangName As String = TableInfo.ToString.Split(",")(1)
        WriteLoggerFile("clsSite", "StartTableCollect", m_objHouseInCollect.ControlNumber, 0, "Start collecting " & tableName, 0, True, False, , , True)
        UpdateCollectForm(CollectFormUpdateControls.TableName, tableLangName)
        ' The table and files progress bars restart at 0 for each table.
        UpdateCollectForm(CollectFormUpdateControls.TableProgressBar, 0)
        UpdateCollectForm(CollectFormUpdateControls.FilesProgressBar, 0)
        UpdateCollectForm(CollectFormUpdateControls.LblTableProgressBar, "")
    End Sub
    Private Sub TableCollectDone(ByVal TableInfo As Object)
        Dim tableName As String = TableInfo.ToString.Split(",")(0)
        Dim tableLangName As String = TableInfo.ToString.Split(",")(1)
        WriteLoggerFile("clsSite", "TableCollectDone", 0, 0, "Finish collecting Table: " & tableName, 0, True)
        Try


            ' Each finished table adds an equal share of the house progress bar's maximum. With a
            ' maximum of 100 and 8 tables, each table adds 12.5. Any exception here is logged and
            ' leaves the bar value unchanged.
            m_intCollectProgressBarValue += (m_frmCollect.prgPlusHouse.Maximum / m_intTotalTablesCollecting)

            UpdateCollectForm(CollectFormUpdateControls.HouseProgressBar, m_intCollectProgressBarValue)
        Catch e As Exception
            WriteErrorToFile("clsSite", "TableCollectDone", 0, 0, e.ToString)

        End Try
    End Sub

    Private Sub HouseCollectDone(ByVal ControllerID As Integer)
        WriteLoggerFile("clsSite", "HouseCollectDone", ControllerID, 0, "DONE COLLECTING HOUSE " & ControllerID, 0, True, , , , True)
        ' An abort skips any remaining non-history tables and goes straight to house selection; a
        ' collect that the abort has already ended (idle) stays idle.
        If m_boolAbortCollectingProcess Then
            WriteLoggerFile("clsSite", "HouseCollectDone", ControllerID, 0, "m_boolAbortCollectingProcess = TRUE ", 0, True, , , , True)
            If m_enumCollectState <> CollectStates.COLLECT_IDLE Then _COLLECT_GET_HOUSE()
            Exit Sub
        End If
        ' Otherwise, the house's non-history tables are collected before moving on. The next house
        ' is selected only when that list is Nothing or empty.
        If m_objListNoneHistoryTablesToCollect IsNot Nothing AndAlso m_objListNoneHistoryTablesToCollect.Count > 0 Then
            WriteLoggerFile("clsSite", "HouseCollectDone", ControllerID, 0, "m_objListNoneHistoryTablesToCollect.Count = " & m_objListNoneHistoryTablesToCollect.Count.ToString, 0, True, , , , True)
            _COLLECT_NONE_HISTORY_TABLES()
        Else
            WriteLoggerFile("clsSite", "HouseCollectDone", ControllerID, 0, "_COLLECT_GET_HOUSE", 0, True, , , , True)
            _COLLECT_GET_HOUSE()
        End If
    End Sub
End Class
