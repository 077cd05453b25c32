' Polls each house's main-screen table on a worker thread, running a state machine that rotates
' through the controllers, reads the table and then optionally collects the data, updates vision
' and checks the siren before moving to the next house. On each pass
' CheckRequestForStopReadingMainScreen may first replace the state, then one handler runs. The
' handler chooses the next step by writing m_enumMainScreenProcessState, often through the GO_TO_*
' helpers. The steps share the current list node CurrentControllerInMainScreenProcess, a stopwatch
' that spaces out the reads, a not-updated counter used by the freeze detection, and first-load
' counters that drive the user messages. The loop stops when the state becomes
' SYSTEM_GENERAL_PROCESS_GO_TO_IDEL: after a freeze count above 100 it reconnects to the site, and
' after a Velvono idle request it exits the application.
Imports System.Threading
Imports System.Windows.Forms
Imports Ralsator
Imports Belrirel
Imports DeviceManager
Imports DalnoMex
Imports SensorsDBManager
Imports SolnoLio
Imports System.Collections.Generic
Imports AC2000_Broiler
Imports ControllerConfiguration
Imports System.Math
Imports RFS6_Tables.RFSTableMngr
Imports System.IO
Imports System.Threading.ThreadPool
Imports System.Drawing
Imports SpreadsheetLight
Imports System.Linq
Imports ZalviNo
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Security
Imports FarmNet.clsEventOrAlarmItem
Imports System.Security.Cryptography
Imports Microsoft.Win32

Partial Class clsSite
#Region "Members"

#End Region

    ''' <summary>
    ''' Runs at the top of every pass and can override the state the previous step chose. Order
    ''' gives priority: network error first, then the idle reasons, then a missing controller. With
    ''' nothing to report it returns the current state unchanged. It runs on the main-screen thread,
    ''' which pumps no window messages (that is the UI thread's alone).
    ''' </summary>
    Private Function CheckRequestForStopReadingMainScreen() As MainScreenTableReadProcessStates
        ' While the loop is already in WAIT_FOR_NETWORK_RECOVER, the network flag keeps it there.
        ' From any other state the flag sends the loop to NETWORK_FAILURE_STATE, so
        ' NetworkFailureState runs again on each pass until the state becomes the waiting one.
        If m_boolNetworkError Then
            m_strMainScreenStopReasone = "****  NETWORK FAILURE  *****"
            If m_enumMainScreenProcessState <> MainScreenTableReadProcessStates.WAIT_FOR_NETWORK_RECOVER Then
                Return MainScreenTableReadProcessStates.NETWORK_FAILURE_STATE
            Else
                Return MainScreenTableReadProcessStates.WAIT_FOR_NETWORK_RECOVER
            End If
        ElseIf m_boolConnectToSiteInProcess Then
            m_strMainScreenStopReasone = " Connect To Site In Process"
            Return MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
        ElseIf m_boolConnectionShutdown Then
            m_strMainScreenStopReasone = " Connection Shutdown"
            Return MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
        ElseIf m_enumMainScreenORTableSettingMode <> SystemGeneralState.MAIN_SCREEN Then
            m_strMainScreenStopReasone = " Move To Setting Mode. "
            Return MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
        ElseIf m_boolDisconnectTrasporter Then
            m_strMainScreenStopReasone = " Disconnect Trasporter. "
            Return MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
        ElseIf m_boolApplicationEndRequest Then
            m_strMainScreenStopReasone = " Application End Request. "
            Return MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
        ElseIf Not CommunicationStatusIsConnect() Then
            m_strMainScreenStopReasone = " Communication Status Is DisConnect. "
            Return MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
        ElseIf CurrentControllerInMainScreenProcess Is Nothing Then
            ' A missing node or value is not an idle reason. The loop goes on, and
            ' SetNextControllerForReadMainScreen starts from controllers_list.First when the node
            ' is Nothing.
            m_strMainScreenStopReasone = " CurrentControllerInMainScreenProcess Is Nothing. "
            Return MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER
        ElseIf CurrentControllerInMainScreenProcess.Value Is Nothing Then
            m_strMainScreenStopReasone = " CurrentControllerInMainScreenProcess.Value Is Nothing. "
            Return MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER
        Else
            ' Assigning to the function name returns the caller's current state unchanged, so the
            ' step chosen by the previous handler runs.
            CheckRequestForStopReadingMainScreen = m_enumMainScreenProcessState
        End If
    End Function
    Private Sub GO_TO_COLLECT_MAIN_SCREEN_STATE()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.COLLECT
    End Sub
    Private Sub GO_TO_UPDATE_VISION_STATE()
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.UPDATE_VISION
    End Sub
    ''' <summary>
    ''' The worker loop. Each iteration is one step: the stop check, one handler from the Select,
    ''' then the freeze check. The Select has no Case Else, so a state it does not list, such as the
    ''' general-failure state set in the Catch, runs no handler. Only the stop check or the freeze
    ''' logic can then move it on.
    ''' </summary>
    Private Sub MainScreenThread()
        While m_enumMainScreenProcessState <> MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
            Try
                m_enumMainScreenProcessState = CheckRequestForStopReadingMainScreen()
                If CurrentControllerInMainScreenProcess IsNot Nothing Then
                    ' The log line needs the house's ControlNumber, so it is written only when a
                    ' current node with a value exists.
                    If CurrentControllerInMainScreenProcess.Value IsNot Nothing Then Utilities.WriteLoggerFile("", "", CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "Main Screen Thread State: " & m_enumMainScreenProcessState.ToString, 0, config_set.DebugSet.LogMainScreenThread)
                End If
                Select Case m_enumMainScreenProcessState
                    Case MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER
                        SetNextControllerForReadMainScreen()
                    Case MainScreenTableReadProcessStates.PREPARE_TO_READ_MAIN_SCREEN
                        PrepareToReadMainScreen()
                    Case MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE
                        ' While a send is in progress the read is skipped, the state stays
                        ' READ_MAIN_SCREEN_TABLE and the read is tried again on the next pass.
                        If Not m_boolSendToInProcess Then
                            ' Every house fills the site's one parameters manager, and a main-screen thread
                            ' started by a later Main Screen can run beside this one: one read at a time.
                            SyncLock m_objMainScreenParametersManager
                                ' The controller's read returns the next state itself, so success
                                ' and the different failures all branch from here.
                                m_enumMainScreenProcessState = CurrentControllerInMainScreenProcess.Value.ReadAndDisplayMainScreenData()
                            End SyncLock
                        End If
                        ' Runs whether or not a read happened and receives the state the read
                        ' left, so the status bar can follow the latest outcome.
                        CurrentControllerInMainScreenProcess.Value.ClearMainScreenReadErrorFromStatusBar(m_enumMainScreenProcessState)
                    ' Sends the loop back to the read, which stays skipped until
                    ' m_boolSendToInProcess clears.
                    Case MainScreenTableReadProcessStates.SEND_IN_PROGRESS
                        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE
                    Case MainScreenTableReadProcessStates.MAIN_SCREEN_READ_OK
                        MainScreenReadOK()
                    Case MainScreenTableReadProcessStates.COLLECT
                        CollectMainScreenData()
                    Case MainScreenTableReadProcessStates.UPDATE_VISION
                        UpdateVision()
                    Case MainScreenTableReadProcessStates.CHECK_SIRAN
                        AlarmSiranCheck(CurrentControllerInMainScreenProcess.Value)
                        GO_TO_NEXT_MAIN_SCREEN_STATE()
                    Case MainScreenTableReadProcessStates.RELOAD_CONTROLLER_DATA
                        ReloadControllerData()
                    Case MainScreenTableReadProcessStates.AUTO_COLLECT
                        AutoCollectCheck()
                    Case MainScreenTableReadProcessStates.RECONNECT_CONTROLLERS
                        ReconnectControllers()
                    ' Read failures and general errors share one handler. It ends at
                    ' READ_MAIN_SCREEN_DONE, so a failed house still finishes its pass and the
                    ' rotation goes on.
                    Case MainScreenTableReadProcessStates.MAIN_SCREEN_READ_FAILURE
                        ErrorReadingMainScreen()
                    Case MainScreenTableReadProcessStates.DONE_MAIN_SCREEN_PROCESS
                        DONE_MAIN_SCREEN_PROCESS()
                    Case MainScreenTableReadProcessStates.GENERAL_ERROR
                        ErrorReadingMainScreen()
                    Case MainScreenTableReadProcessStates.READ_MAIN_SCREEN_DONE
                        ReadMainScreenDone()
                    Case MainScreenTableReadProcessStates.WAIT_FOR_SAVE_LOAD_PROCESS_TO_FINISH
                        WaitForSaveLoadSettingToFinish()
                    Case MainScreenTableReadProcessStates.NETWORK_FAILURE_STATE
                        NetworkFailureState()
                    Case MainScreenTableReadProcessStates.WAIT_FOR_NETWORK_RECOVER
                        WaitForNetworkRecover()
                    ' Setting the idle state ends the While after this pass, and the flag makes
                    ' the check below exit the application first.
                    Case MainScreenTableReadProcessStates.VELVONO_NET_GENERAL_STATE_IDEL
                        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL
                        m_boolTerminateVelvonoNet = True
                End Select
            Catch ex As Exception
                If CurrentControllerInMainScreenProcess IsNot Nothing Then
                    If CurrentControllerInMainScreenProcess.Value IsNot Nothing Then Utilities.WriteErrorToFile("clsSite", "MainScreenThread", CurrentControllerInMainScreenProcess.Value.ControlNumber, , ex.ToString & vbCrLf & "[Main Screen Thread State: " & m_enumMainScreenProcessState.ToString & "]")
                End If
                ' An exception costs only this pass. The error is logged with the current state,
                ' and the loop keeps running in a state the Select does not handle.
                m_enumMainScreenProcessState = MainScreenTableReadProcessStates.MAIN_SCREEN_READ_UPDATE_PROCESS_GENERAL_FAILURE
            End Try
            ' Exit While skips the freeze check and the reconnect logic after the loop, so an
            ' application exit never triggers ConnectToSite.
            If m_boolTerminateVelvonoNet Then
                Utilities.WriteLoggerFile("clsSite", "MainScreenThread", , , "   ***   E X I T      A P P L I C A T I O N ! ! !", , True)
                Application.Exit()
                Exit While
            End If
            CheckIfMainScreenIsFreezing()
            ' CheckIfMainScreenIsFreezing never resets a count above 100. This line therefore
            ' forces SET_NEXT_CONTROLLER on every pass until the loop goes idle, and the high
            ' count is then seen again after the loop.
            If m_intMainScreenNotUpdatedCounter > 100 AndAlso m_enumMainScreenProcessState <> MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL Then
                m_enumMainScreenProcessState = MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER
            End If
        End While

        ' A loop that ended with the freeze count above 100 resets the counter and the countdown
        ' flag, then reconnects the whole site. Any other ending only logs the stop reason.
        If m_intMainScreenNotUpdatedCounter > 100 Then
            m_intMainScreenNotUpdatedCounter = 1
            m_boolStartMainScreenUpdateCountdown = False
            ConnectToSite(False)
        Else
            If CurrentControllerInMainScreenProcess IsNot Nothing Then
                If CurrentControllerInMainScreenProcess.Value IsNot Nothing Then Utilities.WriteLoggerFile("", "", CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "Main Screen Thread Stop reason: " & m_strMainScreenStopReasone, 0, config_set.DebugSet.LogMainScreenThread)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The counter rises once for each finished house read while a grid-update countdown is
    ''' pending, and a successful read restarts it at 1. With more than five controllers a count
    ''' above 10 is a freeze, otherwise only a count above 100. Example: 8 controllers and a count
    ''' of 11 give a freeze and a reset to 1. With 3 controllers a count of 50 is ignored. A count
    ''' of 101 gives a freeze in either case and is left as it is.
    ''' </summary>
    Private Sub CheckIfMainScreenIsFreezing()
        Dim boolFreezCondition As Boolean = False
        Dim strError As String = String.Empty
        Try
            If m_intMainScreenNotUpdatedCounter > 10 Then
                If controllers_list.Count > 5 Then
                    boolFreezCondition = True
                ElseIf m_intMainScreenNotUpdatedCounter > 100 Then
                    boolFreezCondition = True
                End If
                If boolFreezCondition AndAlso m_enumMainScreenProcessState <> MainScreenTableReadProcessStates.SYSTEM_GENERAL_PROCESS_GO_TO_IDEL Then
                    m_enumMainScreenProcessState = MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER
                    strError = "Main screen Freezes (Freeze counter=" & m_intMainScreenNotUpdatedCounter.ToString & ") - free it to start update again"
                    If m_intMainScreenNotUpdatedCounter <= 100 Then m_intMainScreenNotUpdatedCounter = 1

                End If
            End If
        Catch ex As Exception
            ' Setting the countdown flag makes the next ReadMainScreenDone add to the counter
            ' instead of starting a new grid-update countdown.
            m_intMainScreenNotUpdatedCounter = 1
            m_boolStartMainScreenUpdateCountdown = True
            m_enumMainScreenProcessState = MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER
            strError = ex.ToString
        End Try
        If strError <> String.Empty Then Utilities.WriteErrorToFile("clsSite", "CheckIfMainScreenIsFreezing", CurrentControllerInMainScreenProcess.Value.ControlNumber, , strError)
    End Sub
    ''' <summary>
    ''' Rotates round-robin through the linked list: it starts at the first node when there is none
    ''' and wraps back to the first node after the last.
    ''' </summary>
    Private Sub SetNextControllerForReadMainScreen()
        Try
            If CurrentControllerInMainScreenProcess IsNot Nothing Then
                If CurrentControllerInMainScreenProcess.Value IsNot Nothing Then Utilities.WriteLoggerFile("clsSite", "SetNextControllerForReadMainScreen", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "START", , config_set.DebugSet.LogMainScreenThread)
            End If
            If CurrentControllerInMainScreenProcess Is Nothing Then
                CurrentControllerInMainScreenProcess = controllers_list.First
            Else
                If CurrentControllerInMainScreenProcess.Next Is Nothing Then
                    CurrentControllerInMainScreenProcess = controllers_list.First
                Else
                    CurrentControllerInMainScreenProcess = CurrentControllerInMainScreenProcess.Next
                End If
            End If
            GO_TO_NEXT_MAIN_SCREEN_STATE()
            If CurrentControllerInMainScreenProcess IsNot Nothing Then
                If CurrentControllerInMainScreenProcess.Value IsNot Nothing Then Utilities.WriteLoggerFile("clsSite", "SetNextControllerForReadMainScreen", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "END", , config_set.DebugSet.LogMainScreenThread)
            End If
        Catch ex As Exception
            If CurrentControllerInMainScreenProcess IsNot Nothing Then
                If CurrentControllerInMainScreenProcess.Value IsNot Nothing Then Utilities.WriteErrorToFile("clsSite", "SetNextControllerForReadMainScreen", CurrentControllerInMainScreenProcess.Value.ControlNumber, , ex.ToString)
            End If
        End Try
    End Sub
    Private Sub PrepareToReadMainScreen()
        Try
            Utilities.WriteLoggerFile("clsSite", "PrepareToReadMainScreen", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "START", , config_set.DebugSet.LogMainScreenThread)
            ' A house that still needs validation, or whose configuration failed to load, goes to
            ' reconnect and is not read.
            If CurrentControllerInMainScreenProcess.Value.ControllerNeedToValidate Or Not CurrentControllerInMainScreenProcess.Value.LoadConfigProcessSucceded Then
                GO_TO_RECONNECT_STATE()
                Utilities.WriteLoggerFile("clsSite", "PrepareToReadMainScreen", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "END", , config_set.DebugSet.LogMainScreenThread)
                Exit Sub
            End If
            ' Throttles reads: the state stays PREPARE_TO_READ_MAIN_SCREEN and is re-entered each
            ' pass until the wait has passed. ReadMainScreenDone restarts the stopwatch, so the
            ' wait runs from the end of the previous read. Example: with 500 ms configured, the
            ' next read starts no sooner than 500 ms after the last finished. The steps below run
            ' once for each house pass, when the wait is over.
            If m_objStopwatch.ElapsedMilliseconds < config_set.global_set.WaitTimeBetweenMainScreenRequestInMiliSeconds Then Exit Try
            ' While first-load reads are still counting down, a per-house "receiving" message is
            ' shown. After that the message is hidden once for each remaining count in
            ' m_intMainScreenFirstPass.
            If m_intFirstLoadIndicator > 0 Then
                UpdateUserMessage(Language("COMMON_MSG_ReceiveHouse").ToString.Replace("#", CurrentControllerInMainScreenProcess.Value.ControlNumber) & vbCrLf & Language("COMMON_MSG_PleaseWait"), , True, True, True)
            Else
                If m_intMainScreenFirstPass > 0 Then
                    HideUserMessage()
                    m_intMainScreenFirstPass -= 1
                End If
            End If
            ' Matches AC2000 broilers with a major version of 7 or more and a minor version below
            ' 3. Versions 7.2 and 8.1 match; 7.3 does not. Their growth day is overwritten with
            ' the last day stored by MainScreenReadOK, and if none is stored yet, the day of the
            ' month seeds it. Example: on the 14th with no stored value, GrowthDay becomes 14.
            If CurrentControllerInMainScreenProcess.Value.ControlType = ControllerType.AC2000_BROILER And
                CurrentControllerInMainScreenProcess.Value.CtrlVerMajor >= 7 And
                CurrentControllerInMainScreenProcess.Value.CtrlVerMinor < 3 Then

                If m_intGrowthDayForRSW = 0 Then m_intGrowthDayForRSW = Now.Day
                CurrentControllerInMainScreenProcess.Value.GrowthDay = m_intGrowthDayForRSW
            End If
            ' Stopping freezes ElapsedMilliseconds above the wait while the read runs. The value
            ' is thrown away when ReadMainScreenDone restarts the stopwatch.
            m_objStopwatch.Stop()
            GO_TO_NEXT_MAIN_SCREEN_STATE()
        Catch ex As Exception
            WriteErrorToFile("clsSite", "PrepareToReadMainScreen", , , ex.ToString)
            ' A failure here ends this house's pass instead of leaving the state in
            ' PREPARE_TO_READ_MAIN_SCREEN.
            DONE_MAIN_SCREEN_PROCESS()
        End Try
        ' Runs on both paths, including the early Exit Try taken while the wait is still running.
        Utilities.WriteLoggerFile("clsSite", "PrepareToReadMainScreen", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "END", , config_set.DebugSet.LogMainScreenThread)
    End Sub
    ''' <summary>
    ''' Clearing the countdown flag makes the next ReadMainScreenDone start a new grid update and
    ''' reset the freeze counter to 1, so only successful reads keep the freeze detection quiet.
    ''' Resetting MainScreenFailedNum makes the next failure start a new disconnect clock. The steps
    ''' that follow go in a fixed order of preference: collect, then vision, then the siren check.
    ''' </summary>
    Private Sub MainScreenReadOK()
        m_boolStartMainScreenUpdateCountdown = False
        If IsACFamily(CurrentControllerInMainScreenProcess.Value.ControlType) Then
            ' The growth day of an AC-family house is kept here and given to the older broilers in
            ' PrepareToReadMainScreen.
            m_intGrowthDayForRSW = CurrentControllerInMainScreenProcess.Value.GrowthDay
        End If
        CurrentControllerInMainScreenProcess.Value.MainScreenFailedNum = 0
        SYDANIX_AddRead()
        If config_set.SensorsUpload_Set.ChangeGrowthDayForBITests Then CurrentControllerInMainScreenProcess.Value.ChangeGrowthDayForBITests()
        If CheckMainScreenCollect() Then
            GO_TO_COLLECT_MAIN_SCREEN_STATE()
        ElseIf g_objVision IsNot Nothing Then
            GO_TO_UPDATE_VISION_STATE()
        Else
            GO_TO_CHECK_SIRAN_STATE()
        End If
    End Sub
    ''' <summary>
    ''' Loads the configuration for m_objControllerInMainScreenReadProcess. A full configuration
    ''' load runs only when m_boolReloadConfig is set; otherwise the load state is marked done and
    ''' the completion handler is called directly. The flag is cleared afterwards, so each request
    ''' causes at most one full load.
    ''' </summary>
    Private Sub ReloadControllerData()
        m_objControllerInProcess = m_objControllerInMainScreenReadProcess
        m_objControllerInProcess.Value.GetControllerSignature(True)
        If m_boolReloadConfig Then Me.LoadControllerConfigurationProcess() Else m_enumLoadControllerConfigState = LoadControllerConfigurationStates.DONE_LOAD_CONTROLLER_CONFIG_PROCESS : DoneLoadControllerConfig()
        UpdateStatusBar(CStr(Language("COMMON_SystemConnect")), Color.Green)
        HideUserMessage()
        m_boolReloadConfig = False
    End Sub
    ''' <summary>
    ''' Forces a full configuration reload for the house in focus, setting the flag that
    ''' ReloadControllerData reads for the duration of the call and clearing it afterwards.
    ''' </summary>
    Public Sub ReloadControllerDataAfterTransmitTable()
        m_boolReloadConfig = True
        m_objControllerInProcess = m_objHouseInFocus
        m_objControllerInProcess.Value.GetControllerSignature(True)
        LoadControllerConfigurationProcess()
        m_boolReloadConfig = False
    End Sub
    ''' <summary>
    ''' Both branches end the house's pass. The auto-collect timer handler runs first only when auto
    ''' collect is on and no collect is already running.
    ''' </summary>
    Private Sub AutoCollectCheck()
        If AutoCollectActive() And Not CollectInProcess() Then
            AutoCollectTimeElapsed()
            DONE_MAIN_SCREEN_PROCESS()
        Else
            DONE_MAIN_SCREEN_PROCESS()
        End If
    End Sub
    ''' <summary>
    ''' True only when main-screen collecting is enabled and CheckTimeForCollect reports that the
    ''' configured collect resolution has come round.
    ''' </summary>
    Private Function CheckMainScreenCollect() As Boolean
        If Not config_set.main_screen_set.DoCollect Then Return False
        If CheckTimeForCollect(config_set.main_screen_set.CollectResolution, DataToCollect.None) Then Return True
        Return False
    End Function
    ''' <summary>
    ''' A collect error is logged and does not interrupt the chain; the next step is chosen in the
    ''' same way either way.
    ''' </summary>
    Private Sub CollectMainScreenData()
        Try
            Utilities.CollectMainScreen(m_strFarmName, config_set.main_screen_set.CollectDir, CurrentControllerInMainScreenProcess.Value.FlockNumber, CurrentControllerInMainScreenProcess.Value.ControlNumber, CurrentControllerInMainScreenProcess.Value.NameItem, g_frmMainForm.dt_main_screen, CurrentControllerInMainScreenProcess.Value.ColumnIndexInMainScreenGrid)
        Catch ex As Exception
            WriteErrorToFile("clsSite", "CollectMainScreenData", , , ex.ToString)
        End Try
        If g_objVision IsNot Nothing Then
            GO_TO_UPDATE_VISION_STATE()
        Else
            GO_TO_CHECK_SIRAN_STATE()
        End If
    End Sub
    ''' <summary>
    ''' Only the exact controller version 4.7.10 qualifies.
    ''' </summary>
    Private Function ControllerSupportedInSiloEvents() As Boolean
        If CurrentControllerInMainScreenProcess.Value.ControllerInfo.ControllerVersionMajor = 4 And
                CurrentControllerInMainScreenProcess.Value.ControllerInfo.ControllerVersionMinor = 7 And
                CurrentControllerInMainScreenProcess.Value.ControllerInfo.ControllerVersionRevision = 10 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Starts a history-table request for the controller at the given index only while collecting
    ''' is idle. The in-process flag is cleared again by HandleDoneReadingHistoryTable.
    ''' </summary>
    Private Function CollectSiloEvents(IndexOfControllerToCollect As Byte) As Boolean
        If m_enumCollectState = CollectStates.COLLECT_IDLE Then
            m_boolSiloEventsCollectInProcess = True
            controllers_list(IndexOfControllerToCollect).SetReferenceToRequestedControllerTable("HISTORY", "Silo Events", "Silo Events", Nothing)
        End If
    End Function
    Private Sub HandleDoneReadingHistoryTable()
        If m_boolSiloEventsCollectInProcess Then m_boolSiloEventsCollectInProcess = False
    End Sub
    ''' <summary>
    ''' A vision controller number of 0 means there is no entry, and nothing is updated. Otherwise
    ''' the house is updated only when the vision's current number equals its ControlNumber. Every
    ''' path ends at the siren check.
    ''' </summary>
    Private Sub UpdateVision()
        Dim byteControllerEntryInVision As Byte
        byteControllerEntryInVision = g_objVision.ReadControllerNumber
        If byteControllerEntryInVision <> 0 Then
            g_objVision.CheckIfControllerChanged()
            If g_objVision.CurrentControllNum = CurrentControllerInMainScreenProcess.Value.ControlNumber Then
                If CurrentControllerInMainScreenProcess IsNot Nothing Then CurrentControllerInMainScreenProcess.Value.UpdateVision()
            End If
        End If
        GO_TO_CHECK_SIRAN_STATE()
    End Sub
    ''' <summary>
    ''' Finishes one house's pass. While a save or load of settings runs, it returns early into the
    ''' waiting state, which skips the grid countdown and the stopwatch restart below. Each call
    ''' uses up one first-load count, and the first-load message is hidden once, when the count
    ''' reaches 0. Alarms and reminders are checked here only for memory versions below 15.
    ''' </summary>
    Private Sub ReadMainScreenDone()
        Try
            If SaveLoadSettingInProcess Then
                Utilities.WriteLoggerFile("clsSite", "ReadMainScreenDone", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "Save Load Setting In Process => WAIT_FOR_SAVE_LOAD_PROCESS_TO_FINISH", , True, False, , , True)
                WAIT_FOR_SAVE_LOAD_PROCESS_TO_FINISH()
                Exit Sub
            End If
            If m_intFirstLoadIndicator > 0 Then
                m_intFirstLoadIndicator -= 1
            End If
            If m_intFirstLoadIndicator = 0 And Not DoneFirstLoadSession Then
                HideUserMessage()
                DoneFirstLoadSession = True
            End If
            CheckApplicationEXEFile()
            If ControlData.CtrlMemoryVersion < 15 Then
                DisplayAlarm()
                CheckReminder()
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "ReadMainScreenDone", , , ex.ToString)
        End Try
        ' The first finished read after a success starts a one-unit grid-update countdown for this
        ' house's column and sets the counter to 1. Later reads only add to the counter until
        ' MainScreenReadOK clears the flag again.
        If Not m_boolStartMainScreenUpdateCountdown Then
            m_boolStartMainScreenUpdateCountdown = True
            ApplicationTimersClassObj.StartCoundown("Site", CountdownEventsID.UpdateMainScreenGrid, 1, New List(Of Object) From {CurrentControllerInMainScreenProcess.Value.ColumnIndexInMainScreenGrid})
            m_intMainScreenNotUpdatedCounter = 1
        Else
            m_intMainScreenNotUpdatedCounter += 1
        End If
        ' Restarting here makes the spacing between reads in PrepareToReadMainScreen count from
        ' this moment.
        m_objStopwatch.Restart()
        SET_NEXT_CONTROLLER_STATE()
    End Sub
    ''' <summary>
    ''' Refreshes the grid while holding syncobj, so the refresh never overlaps other code that
    ''' locks the same object.
    ''' </summary>
    Private Sub UpdateMainScreenGrid()
        SyncLock syncobj
            g_frmMainForm.UpdateMainScreenData()
        End SyncLock
    End Sub
    ''' <summary>
    ''' The disconnect timer runs before any message, so this failure can already take the house
    ''' offline. During first load an unknown controller version also counts against the first-load
    ''' count here, on top of the count used up in ReadMainScreenDone.
    ''' </summary>
    Private Sub ErrorReadingMainScreen()
        StreachTimerForSettingReConnectStatus()
        If m_intFirstLoadIndicator > 0 Then
            If m_enumMainScreenProcessState = MainScreenTableReadProcessStates.UNKNOWN_CONTROLLER_VERSION Then
                UpdateUserMessage(Language("COMMON_MSG_Error_ControllerVersionUnKnown").ToString.Replace("#", CurrentControllerInMainScreenProcess.Value.ControlNumber), , True, True, True)
                UpdateStatusBar(Language("COMMON_MSG_Error_ControllerVersionUnKnown").ToString.Replace("#", CurrentControllerInMainScreenProcess.Value.ControlNumber), Color.Red)
                m_intFirstLoadIndicator -= 1
            Else
                UpdateUserMessage(Language("COMMON_MSG_Error_Receiving_House_MainScreen").ToString.Replace("#", CurrentControllerInMainScreenProcess.Value.ControlNumber), , True, True, True)
            End If
        Else
            CurrentControllerInMainScreenProcess.Value.ErrorReadingMainScreen = True
            ' Once the whole site counts as lost, the per-house status bar error is not shown.
            If Not LostConnectionToSite() Then UpdateStatusBar(Language("COMMON_MSG_Error_Receiving_House_MainScreen").ToString.Replace("#", CurrentControllerInMainScreenProcess.Value.ControlNumber), Color.Red)
        End If
        m_enumMainScreenProcessState = MainScreenTableReadProcessStates.READ_MAIN_SCREEN_DONE
    End Sub
    ''' <summary>
    ''' A house is dropped only after failing for a set time, not after a set number of failures.
    ''' The first failure stamps the time, and each later failure compares the elapsed seconds with
    ''' WaitTimeToDisconnect. Example: with 30 seconds, failures at 0, 10 and 35 seconds disconnect
    ''' the house on the third. Offline houses are skipped, so a dropped house does not count again.
    ''' </summary>
    Private Sub StreachTimerForSettingReConnectStatus()
        Dim lngTimeElapse As Long
        If CurrentControllerInMainScreenProcess.Value.StatusItem = ConnectionStatus.OFFLINE Then Exit Sub

        Dim lngWaitTimeToDisconnect As Long
        lngWaitTimeToDisconnect = config_set.Preferences_set.comm_set.common_comm_params.WaitTimeToDisconnect
        ' A configured 0 would make the first failure disconnect the house at once, so a fallback
        ' replaces it.
        If lngWaitTimeToDisconnect = 0 Then
            Utilities.WriteLoggerFile("clsSite", "StreachTimerForSettingReConnectStatus", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "WaitTimeToDisconnect reads from file is 0, set it to 120 seconds", , True)
            lngWaitTimeToDisconnect = 60
        End If

        CurrentControllerInMainScreenProcess.Value.MainScreenFailedNum += 1
        If CurrentControllerInMainScreenProcess.Value.MainScreenFailedNum = 1 Then
            CurrentControllerInMainScreenProcess.Value.MainScreenFailedTime = Now
            Utilities.WriteLoggerFile("clsSite", "StreachTimerForSettingReConnectStatus", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "Recoonect Countdown For House =" & CurrentControllerInMainScreenProcess.Value.ControlNumber.ToString & " Start At: " & CurrentControllerInMainScreenProcess.Value.MainScreenFailedTime.ToLongTimeString, , True)
        End If
        lngTimeElapse = DateDiff(DateInterval.Second, CurrentControllerInMainScreenProcess.Value.MainScreenFailedTime, Now)
        Utilities.WriteLoggerFile("clsSite", "StreachTimerForSettingReConnectStatus", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "Time elapsed from starting Reconnect Countdown: " & lngTimeElapse.ToString, , True)
        If lngTimeElapse >= lngWaitTimeToDisconnect Then
            DisconnectHouse()
        End If
    End Sub
    ''' <summary>
    ''' The house is marked offline, which makes StreachTimerForSettingReConnectStatus skip it from
    ''' now on. Its column is blanked in every grid row, it is removed from the collect settings and
    ''' it is queued for validation. The reconnect count rises before LostConnectionToSite is
    ''' checked, and the lost-site countdown starts only when that check is true.
    ''' </summary>
    Private Sub DisconnectHouse()
        m_intCountControllersInReconnectState += 1
        If LostConnectionToSite() Then
            Utilities.WriteLoggerFile("clsSite", "HandleMainScreenControllerUpdateFailore", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "*******     ENTER LOST CONNECTION TO SITE MODE     *******", , True)
            ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.VelvonoErrorLostConnectionToSite, 1)
        End If
        CurrentControllerInMainScreenProcess.Value.StatusItem = ConnectionStatus.OFFLINE
        Utilities.WriteLoggerFile("clsSite", "HandleMainScreenControllerUpdateFailore", CurrentControllerInMainScreenProcess.Value.ControlNumber, , "*******     DISCONNECTED FROM THE HOUSE     *******", , True)
        For i As Integer = 0 To g_frmMainForm.dt_main_screen.Rows.Count - 1
            g_frmMainForm.dt_main_screen.Rows(i).Item(CurrentControllerInMainScreenProcess.Value.ColumnIndexInMainScreenGrid) = ""
        Next
        config_set.CollectSetting.RemoveHouse(m_strFarmName, CurrentControllerInMainScreenProcess.Value.ControlNumber)
        WriteErrorToFile("clsSite", "HandleMainScreenControllerUpdateFailore", , , " Add controller: " & CurrentControllerInMainScreenProcess.Value.ControlNumber.ToString & " To Lost controller", , True)
        AddValidateController(CurrentControllerInMainScreenProcess.Value, True)
        My.Computer.Audio.Stop()
    End Sub
    ''' <summary>
    ''' Re-entered on each pass, sleeping one second each time, until the save or load finishes. It
    ''' then moves straight to the next house.
    ''' </summary>
    Private Sub WaitForSaveLoadSettingToFinish()
        If SaveLoadSettingInProcess Then Thread.Sleep(1000) Else SET_NEXT_CONTROLLER_STATE()
    End Sub
    ''' <summary>
    ''' The flag makes sure that repeated passes start only one alarm countdown while it stays set.
    ''' </summary>
    Private Sub DisplayAlarm()
        If m_boolShowAlarm Then
            If Not m_boolStartAlarmCountdown Then
                m_boolStartAlarmCountdown = True
                ApplicationTimersClassObj.StartCoundown("Site", CountdownEventsID.VelvonoShowAlarm, 1)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Starts a reminder countdown with the house number only when the controller reports one, and
    ''' the flag stops repeated passes from starting another.
    ''' </summary>
    Private Sub CheckReminder()
        If CurrentControllerInMainScreenProcess Is Nothing Or CurrentControllerInMainScreenProcess.Value Is Nothing Then Exit Sub
        If CurrentControllerInMainScreenProcess.Value.CheckReminder Then
            If Not m_boolStartReminderCountdown Then
                m_boolStartReminderCountdown = True
                ApplicationTimersClassObj.StartCoundown("Site", CountdownEventsID.VelvonoShowReminder, 2, New List(Of Object) From {CurrentControllerInMainScreenProcess.Value.ControlNumber})
            End If
        End If
    End Sub
    Private Sub ShowReminder(ForHouse As Integer)
        Node(ForHouse).Value.ShowReminder()
    End Sub
    ''' <summary>
    ''' Ends the application when the program's own executable, named after the product name, is
    ''' gone from the application directory. The missing path is logged first.
    ''' </summary>
    Private Sub CheckApplicationEXEFile()
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\" & My.Application.Info.ProductName & ".exe") = False Then
            Utilities.LogApplicationExit(My.Application.Info.DirectoryPath & "\" & My.Application.Info.ProductName & ".exe")
            Application.Exit()
        End If
    End Sub
    ''' <summary>
    ''' Runs on each pass spent in NETWORK_FAILURE_STATE, logging a banner and then closing the
    ''' connection.
    ''' </summary>
    Private Sub NetworkFailureState()
        Utilities.WriteLoggerFile("clsSite", "NetworkFailureState", , , vbCrLf & "==============================" & vbCrLf & "        NETWORK ERROR         " & vbCrLf & "==============================", , True, False)
        DisconnectConnection()
    End Sub

End Class
