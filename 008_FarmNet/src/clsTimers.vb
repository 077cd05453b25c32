' Drives the main form's background work on the focused house with five timers. A 100 ms tick
' reads the house's table read/transmit state, dispatches it by enum range, and in turn locks or
' unlocks the form, starts worker threads and signals the form's wait event. A one-second timer
' respawns the test-table refresh thread and waits for DoneRefreshingTable before running again,
' another steps the relay-test status, a half-second timer blinks headers of controllers needing
' validation, and a 5 ms timer counts down queued entries. The table and relay ticks share the
' user-abort flag, and whichever tick sees it first consumes it.
Imports DalnoMex

Public Class clsTimers

    ''' <summary>
    ''' Polls every 100 ms (set in SetDefaults) and runs ReadLoadShowTransmitControllerTablesManager
    ''' on the UI thread. It is stopped at each terminal state, and this class restarts it only
    ''' around the worker-thread launches and the troubleshoot rechecks.
    ''' </summary>
    Public WithEvents ReadingControllerTableTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Thread-pool timer that stops itself on each Elapsed. Within this class only
    ''' HandleDoneRefreshingTable starts it again, so a new refresh check waits until the previous
    ''' refresh reports done.
    ''' </summary>
    Public WithEvents m_timerRefreshTables As New System.Timers.Timer

    ''' <summary>
    ''' Polls the focused house's RelayTestStatus once a second. Each tick stops it, and only the
    ''' branches that expect more work start it again.
    ''' </summary>
    Public WithEvents relaysTableTimer As New System.Windows.Forms.Timer

    ''' <summary>
    ''' Set from AbortControllerTableReading and cleared by whichever of the table-read tick or the
    ''' relay tick reads it first, so one abort request acts on only one of them.
    ''' </summary>
    Private _AbortTableReadByUser As Boolean = False

#Region "Timers interface methods"
    ''' <summary>
    ''' Fires on a thread-pool thread, so the blinking it drives reaches the grid through DoBlink's
    ''' Invoke.
    ''' </summary>
    Public WithEvents ControllerValidation_Timer As New System.Timers.Timer
    ''' <summary>
    ''' Started in SetDefaults and kept running; StopAllTimers does not stop it, so queued
    ''' countdowns keep expiring.
    ''' </summary>
    Public WithEvents CountdownTimer As New System.Windows.Forms.Timer

    Private _LockObject As New Object
    ''' <summary>
    ''' Reset to False at the start of every table-manager tick and set True only while handling
    ''' READING_SET_TABLE_STARTED. ManageGeneralStates passes it to ReadDataFailed on a user abort.
    ''' </summary>
    Private _ReadSetTable As Boolean = False
    Private _HotKeyState As HotKeysStatus
    Private _RequstToDisconnect As Boolean = False
    ''' <summary>
    ''' Last process state seen or set by this class. It is refreshed from the focused house on each
    ''' tick that does not take a user abort.
    ''' </summary>
    Private m_enumReadingTableProcessState As ReadWriteTablesStates = ReadWriteTablesStates.NO_READ_PROCESS
    ''' <summary>
    ''' Pending CountdownEventDef entries. The queue object doubles as its own lock, shared by
    ''' StartCoundown on any thread and by CountdownTimerTick.
    ''' </summary>
    Private m_objCountdownTargetList As New Queue
    ''' <summary>
    ''' Created by StartReconnectTimer and disposed by StopReconnectTimer. DoBlink uses this
    ''' underlined font for the "Reconnecting" phase and the plain one for the blank phase, so both
    ''' must exist while ControllerValidation_Timer runs.
    ''' </summary>
    Private m_objValidateFont As Font
    Private m_objEmptyValidateFont As Font
    ''' <summary>
    ''' Times how long a transmit stays in a *_DONE waiting state, where Nothing means not yet
    ''' timing. CheckSignature and ReloadConfiguration clear it, so each wait is measured from its
    ''' own first tick.
    ''' </summary>
    Private m_failsafeStopwatch As Stopwatch


#End Region
    ''' <summary>
    ''' Sets the intervals and starts the countdown timer, then subscribes to the shared event
    ''' manager for user aborts, external state changes and test-table refresh completion.
    ''' </summary>
    Public Sub New()

        SetDefaults()

        AddHandler EventManagerObj.AbortControllerTableReading, AddressOf AbortTableRead
        AddHandler EventManagerObj.ChangeLoadControllerTableToUIState, AddressOf ChangeLoadControllerTableToUIState
        AddHandler EventManagerObj.DoneRefreshingTable, AddressOf HandleDoneRefreshingTable
    End Sub

    ''' <summary>
    ''' Only CountdownTimer is started here; the other timers just get their intervals. Calling this
    ''' again also resets the stored process state to NO_READ_PROCESS and restarts the countdown
    ''' timer.
    ''' </summary>
    Public Sub SetDefaults()
        ReadingControllerTableTimer.Interval = 100
        CountdownTimer.Interval = 5
        CountdownTimer.Start()
        m_timerRefreshTables.Interval = 1000.0
        relaysTableTimer.Interval = 1000
        ControllerValidation_Timer.Interval = 500.0
        m_enumReadingTableProcessState = ReadWriteTablesStates.NO_READ_PROCESS
    End Sub


#Region "Reading tables timer procedured"


    ''' <summary>
    ''' Takes an Object and relies on implicit conversion to ReadWriteTablesStates. Only this write
    ''' takes _LockObject.
    ''' </summary>
    Private Sub ChangeLoadControllerTableToUIState(ByVal NewState As Object)
        SyncLock _LockObject
            m_enumReadingTableProcessState = NewState
        End SyncLock
    End Sub

    ''' <summary>
    ''' A WinForms timer raises Tick on the UI thread, so the state handlers below touch the form
    ''' directly.
    ''' </summary>
    Private Sub ReadingWritingControllerTablesTimerHandler(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadingControllerTableTimer.Tick
        ReadLoadShowTransmitControllerTablesManager()
    End Sub


    ''' <summary>
    ''' Runs one step of the table state machine. It handles a pending user abort, takes the current
    ''' state and passes it to the first handler whose enum range contains it, with
    ''' ManageGeneralStates catching everything outside the four ranges. With no house in focus the
    ''' tick does nothing and leaves the timer running.
    ''' </summary>
    Private Sub ReadLoadShowTransmitControllerTablesManager()

        If mySite.m_objHouseInFocus Is Nothing Then
            Return
        End If

        ' A user abort forces READING_DATA_FAILED_BY_USER for this tick, and that case is handled
        ' in ManageGeneralStates, which reports the failure and resets the state to
        ' NO_READ_PROCESS.
        Dim abortedByUser As Boolean = _AbortTableReadByUser
        If abortedByUser Then
            _AbortTableReadByUser = False
            m_enumReadingTableProcessState = ReadWriteTablesStates.READING_DATA_FAILED_BY_USER
            g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
        End If

        _ReadSetTable = False
        ' The house in focus owns the process state. Unless a user abort was taken on this tick,
        ' the tick dispatches on the value it reports, replacing whatever this class stored since
        ' the last tick.
        If Not abortedByUser Then
            m_enumReadingTableProcessState = mySite.m_objHouseInFocus.Value.ReadingTableProcessState()
        End If
        ' The four range checks are tried in order and the first match wins, so a state lying in
        ' two ranges would go to the earlier handler.
        If InTableReadProcess() Then
            ManageNonHistoryTablesReadStates()
        ElseIf InTableTransmitProcess() Then
            ManageNonHistoryTablesTransmitStates()
        ElseIf InSetTableReadProcess() Then
            ManageSetTablesReadStates()
        ElseIf InSetTableTransmitProcess() Then
            ManageSetTablesTransmitStates()
        Else
            ManageGeneralStates()
        End If

    End Sub

    ''' <summary>
    ''' Returns False only for READING_NONE_HISTORY_TABLES_IN_PROCCESS_1, TRANSMITING_DATA_STARTED
    ''' and TRANSMITING_SET_DATA_STARTED. It returns True for every other state, including the other
    ''' in-progress ones, and it reads the stored field without the lock.
    ''' </summary>
    Public Function TableReadWruteProcess() As Boolean
        If m_enumReadingTableProcessState = ReadWriteTablesStates.READING_NONE_HISTORY_TABLES_IN_PROCCESS_1 Or _
            m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMITING_DATA_STARTED Or _
            m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMITING_SET_DATA_STARTED Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' The range tests depend on the enum's numeric order. Any state declared between
    ''' READING_NONE_HISTORY_STARTED and READING_TROUBLESHOOT_TABLES_DATA counts as a non-history
    ''' read, so a new member must be declared inside the range of its process. The same holds for
    ''' the three checks below.
    ''' </summary>
    Private Function InTableReadProcess() As Boolean
        If m_enumReadingTableProcessState >= ReadWriteTablesStates.READING_NONE_HISTORY_STARTED _
            And m_enumReadingTableProcessState <= ReadWriteTablesStates.READING_TROUBLESHOOT_TABLES_DATA Then

            Return True
        Else
            Return False
        End If
    End Function

    Private Function InTableTransmitProcess() As Boolean
        If m_enumReadingTableProcessState >= ReadWriteTablesStates.TRANSMITING_DATA_STARTED _
            And m_enumReadingTableProcessState <= ReadWriteTablesStates.TRANSMITING_DATA_FAILED Then

            Return True
        Else
            Return False
        End If
    End Function

    Private Function InSetTableReadProcess() As Boolean

        If m_enumReadingTableProcessState >= ReadWriteTablesStates.READING_SET_TABLE_STARTED _
            And m_enumReadingTableProcessState <= ReadWriteTablesStates.READING_SET_DATA_TROUBLESHOOT_TABLES Then

            Return True
        Else
            Return False
        End If
    End Function

    Private Function InSetTableTransmitProcess() As Boolean

        If m_enumReadingTableProcessState >= ReadWriteTablesStates.TRANSMITING_SET_DATA_STARTED _
            And m_enumReadingTableProcessState <= ReadWriteTablesStates.TRANSMITING_SET_DATA_FAILED Then

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Handles the non-history read states. STARTED and IN_PROCCESS_1 lock the form and replace the
    ''' wait event, REQUEST launches ReadRelatedTables on a thread, and the signature and reload
    ''' IN_PROCESS states launch their threads. The matching *_DONE states do nothing. DONE, FAILED
    ''' and TROUBLESHOOT stop polling, unlock the form and signal the wait event.
    ''' </summary>
    Private Sub ManageNonHistoryTablesReadStates()

        Select Case m_enumReadingTableProcessState

            Case ReadWriteTablesStates.READING_NONE_HISTORY_STARTED

                g_frmMainForm.EnablDisableControlsDurringTableLoad(False)
                ' Creates a fresh unsignaled event for each read. Every terminal branch calls Set
                ' on it, releasing whatever waits for the read to finish.
                g_frmMainForm._TableReadInProcessMutex = New Threading.ManualResetEvent(False)

            Case ReadWriteTablesStates.READING_NONE_HISTORY_TABLES_IN_PROCCESS_1

                g_frmMainForm.EnablDisableControlsDurringTableLoad(False)
                g_frmMainForm._TableReadInProcessMutex = New Threading.ManualResetEvent(False)

            Case ReadWriteTablesStates.READING_DATA_FAILED

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                mySite.m_objHouseInFocus.Value.ReadDataFailed(132, False)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

            Case ReadWriteTablesStates.READING_NONE_HISTORY_REQUEST

                ' The timer is stopped while the thread is created and started again after it, so
                ' the next poll comes a full interval after the thread began. Setting
                ' g_objPortCommThread to Nothing only drops the reference to any earlier thread.
                ReadingControllerTableTimer.Stop()
                g_objPortCommThread = Nothing
                g_objPortCommThread = New Threading.Thread(AddressOf mySite.m_objHouseInFocus.Value.ReadRelatedTables)
                g_objPortCommThread.Start()
                ReadingControllerTableTimer.Start()
                ' The form is re-enabled while the thread reads, but the wait event stays
                ' unsignaled until a terminal state is reached.
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)

            Case ReadWriteTablesStates.READING_NONE_HISTORY_CHECK_SIGNATURE_IN_PROCESS

                CheckSignature()

            ' Nothing to do here. The tick keeps polling until the house reports the next state.
            Case ReadWriteTablesStates.READING_NONE_HISTORY_CHECK_SIGNATURE_DONE

            Case ReadWriteTablesStates.READING_NONE_HISTORY_CONFIG_SET_DATA_IN_PROCESS

                ReloadConfiguration()

            Case ReadWriteTablesStates.READING_NONE_HISTORY_CONFIG_SET_DATA_DONE

            Case ReadWriteTablesStates.READING_NONE_HISTROY_DONE

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()

                If _ReadSetTable Then
                    mySite.m_objHouseInFocus.Value.ReadSetDataDone()
                Else
                    mySite.m_objHouseInFocus.Value.ReadDataDone()
                End If

                ' Rechecks the stored state after ReadDataDone. If it now reads
                ' READING_TROUBLESHOOT_TABLES_DATA, polling resumes so that state's case can run
                ' on a later tick.
                If m_enumReadingTableProcessState = ReadWriteTablesStates.READING_TROUBLESHOOT_TABLES_DATA Then
                    ReadingControllerTableTimer.Start()
                End If

                ' An UpdateVariables failure is logged and swallowed, so the form is still
                ' unlocked and the wait event still set.
                Try
                    mySite.m_objHouseInFocus.Value.UpdateVariables()
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsApplicationTimers", "ManageNonHistoryTablesReadStates", 0, 0, "UpdateVariables Fail", 0, False, "", False)
                End Try


                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()
                ' Within this method, only this success path restores the cursor and closes the
                ' communication info form; the failure branches leave both as they are.
                g_frmMainForm.Cursor = Cursors.Default

                g_frmMainForm.CloseCommunicationInfoForm()

            ' Reached when the house reports this state, or when the DONE branch restarted polling
            ' for it. It reports the failure, shows status 300 and ends polling.
            Case ReadWriteTablesStates.READING_TROUBLESHOOT_TABLES_DATA

                ReadingControllerTableTimer.Stop()
                mySite.m_objHouseInFocus.Value.ReadDataFailed(132, False)
                Table_Status(300)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

        End Select
    End Sub

    ''' <summary>
    ''' Handles the non-history transmit states. Unlike the read path there is no REQUEST step:
    ''' threads come from the signature and reload IN_PROCESS states, and the two *_DONE waiting
    ''' states each run a failsafe timeout. DONE and FAILED both end polling, unlock the form,
    ''' signal the wait event, switch tabs and queue two countdown messages.
    ''' </summary>
    Private Sub ManageNonHistoryTablesTransmitStates()
        Select Case m_enumReadingTableProcessState

            Case ReadWriteTablesStates.TRANSMITING_DATA_STARTED

                g_frmMainForm.EnablDisableControlsDurringTableLoad(False)
                g_frmMainForm._TableReadInProcessMutex = New Threading.ManualResetEvent(False)

            Case ReadWriteTablesStates.TRANSMITING_DATA_CHECK_SIGNATURE_IN_PROCESS

                CheckSignature()

            Case ReadWriteTablesStates.TRANSMITING_DATA_CHECK_SIGNATURE_DONE

                ' First tick in this waiting state starts the stopwatch; later ticks compare its
                ' elapsed milliseconds with config_set.global_set.StopWatchTimer. Example: with
                ' the 100 ms poll and StopWatchTimer = 5000, the first tick seen here starts
                ' timing, and the tick about 5000 ms later logs and sets the stored state to
                ' TRANSMITING_DATA_FAILED. Timing counts from that first tick, not from entering
                ' the state.
                If m_failsafeStopwatch Is Nothing Then
                    m_failsafeStopwatch = New Stopwatch
                    m_failsafeStopwatch.Start()
                Else
                    If m_failsafeStopwatch.ElapsedMilliseconds >= config_set.global_set.StopWatchTimer Then
                        Utilities.WriteErrorToFile("clsRequestQueueManager", "GetRequest", 0, 0, "Waited too much for TRANSMITING_DATA_CHECK_SIGNATURE_IN_PROCESS State, move ReadingTableProcessState to TRANSMITING_DATA_FAILED State.", 0, False, "", False)
                        ' Clearing the stopwatch lets a later wait start timing afresh.
                        m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMITING_DATA_FAILED
                        m_failsafeStopwatch = Nothing
                    End If
                End If

            Case ReadWriteTablesStates.TRANSMITING_DATA_CONFIG_SET_DATA_IN_PROCESS

                ReloadConfiguration()

            Case ReadWriteTablesStates.TRANSMITING_DATA_CONFIG_SET_DATA_DONE

                ' Same failsafe as the signature wait, sharing the stopwatch. ReloadConfiguration
                ' cleared it when this phase began, so the timeout counts from this state's first
                ' tick.
                If m_failsafeStopwatch Is Nothing Then
                    m_failsafeStopwatch = New Stopwatch
                    m_failsafeStopwatch.Start()
                Else
                    If m_failsafeStopwatch.ElapsedMilliseconds >= config_set.global_set.StopWatchTimer Then
                        Utilities.WriteErrorToFile("clsRequestQueueManager", "GetRequest", 0, 0, "Waited too much for TRANSMITING_DATA_CHECK_SIGNATURE_IN_PROCESS State, move ReadingTableProcessState to TRANSMITING_DATA_FAILED State.", 0, False, "", False)
                        m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMITING_DATA_FAILED
                        m_failsafeStopwatch = Nothing
                    End If
                End If

            Case ReadWriteTablesStates.TRANSMITING_DATA_DONE

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                Try
                    mySite.m_objHouseInFocus.Value.UpdateVariables()
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsApplicationTimers", "ManageNonHistoryTablesReadStates", 0, 0, "UpdateVariables Fail", 0, False, "", False)
                End Try

                Table_Status(131)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

                g_frmMainForm.ChangeTabAfterTransmit()

                ' Counters are in CountdownTimer ticks. A counter of 1 fires on the next tick with
                ' the success text in green, and the connect message fires 30 * 10 = 300 ticks
                ' after queuing. Both go to client "Main" with id SycClock and carry their text
                ' and color as parameters.
                StartCoundown("Main", CountdownEventsID.SycClock, 1, New List(Of Object) From {Language("COMMON_TransmitTableOK"), Color.Green})
                StartCoundown("Main", CountdownEventsID.SycClock, 30 * 10, New List(Of Object) From {Language("COMMON_SystemConnect"), Color.Green})

            Case ReadWriteTablesStates.TRANSMITING_DATA_FAILED

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                Table_Status(135)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

                g_frmMainForm.ChangeTabAfterTransmit()

                ' On failure the connect message follows after 50 * 10 = 500 ticks instead of 300.
                StartCoundown("Main", CountdownEventsID.SycClock, 1, New List(Of Object) From {Language("COMMON_MSG_Error_Transmiting"), Color.Red})
                StartCoundown("Main", CountdownEventsID.SycClock, 50 * 10, New List(Of Object) From {Language("COMMON_SystemConnect"), Color.Green})

        End Select

    End Sub

    ''' <summary>
    ''' Handles the set-table read states, shaped like the non-history read path. The differences
    ''' are that STARTED raises _ReadSetTable, the request launches ReadSetRelatedTables and FAILED
    ''' calls ReadSetDataFailed.
    ''' </summary>
    Private Sub ManageSetTablesReadStates()
        Select Case m_enumReadingTableProcessState

            Case ReadWriteTablesStates.READING_SET_TABLE_STARTED

                _ReadSetTable = True
                g_frmMainForm.EnablDisableControlsDurringTableLoad(False)
                g_frmMainForm._TableReadInProcessMutex = New Threading.ManualResetEvent(False)

            Case ReadWriteTablesStates.READING_SET_TABLE_DATA_REQUEST

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                g_objPortCommThread = New Threading.Thread(AddressOf mySite.m_objHouseInFocus.Value.ReadSetRelatedTables)
                g_objPortCommThread.Start()
                ReadingControllerTableTimer.Start()
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)

            Case ReadWriteTablesStates.READING_SET_TABLE_CHECK_SIGNATURE_IN_PROCESS

                CheckSignature()

            Case ReadWriteTablesStates.READING_SET_TABLE_CHECK_SIGNATURE_DONE

            Case ReadWriteTablesStates.READING_SET_TABLE_CONFIG_SET_DATA_IN_PROCESS

                ReloadConfiguration()

            Case ReadWriteTablesStates.READING_SET_TABLE_CONFIG_SET_DATA_DONE

            Case ReadWriteTablesStates.READING_SET_TABLE_DONE

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()

                mySite.m_objHouseInFocus.Value.ReadSetDataDone()

                If m_enumReadingTableProcessState = ReadWriteTablesStates.READING_SET_DATA_TROUBLESHOOT_TABLES Then
                    ReadingControllerTableTimer.Start()
                End If

                Try
                    mySite.m_objHouseInFocus.Value.UpdateVariables()
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsApplicationTimers", "ManageNonHistoryTablesReadStates", 0, 0, "UpdateVariables Fail", 0, False, "", False)
                End Try
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

            Case ReadWriteTablesStates.READING_SET_DATA_FAILED

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                mySite.m_objHouseInFocus.Value.ReadSetDataFailed()
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

            Case ReadWriteTablesStates.READING_SET_DATA_TROUBLESHOOT_TABLES

                ReadingControllerTableTimer.Stop()
                mySite.m_objHouseInFocus.Value.ReadDataFailed(132, True)
                Table_Status(300)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

        End Select
    End Sub

    ''' <summary>
    ''' Mirrors the non-history transmit path, including the failsafe timeouts. On timeout it moves
    ''' to TRANSMITING_SET_DATA_FAILED, and it does not call ChangeTabAfterTransmit.
    ''' </summary>
    Private Sub ManageSetTablesTransmitStates()
        Select Case m_enumReadingTableProcessState

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_STARTED

                g_frmMainForm.EnablDisableControlsDurringTableLoad(False)
                g_frmMainForm._TableReadInProcessMutex = New Threading.ManualResetEvent(False)

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_CHECK_SIGNATURE_IN_PROCESS

                CheckSignature()

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_CHECK_SIGNATURE_DONE

                If m_failsafeStopwatch Is Nothing Then
                    m_failsafeStopwatch = New Stopwatch
                    m_failsafeStopwatch.Start()
                Else
                    If m_failsafeStopwatch.ElapsedMilliseconds >= config_set.global_set.StopWatchTimer Then
                        Utilities.WriteErrorToFile("clsRequestQueueManager", "GetRequest", 0, 0, "Waited too much for TRANSMITING_DATA_CHECK_SIGNATURE_IN_PROCESS State, move ReadingTableProcessState to TRANSMITING_DATA_FAILED State.", 0, False, "", False)
                        m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMITING_SET_DATA_FAILED
                        m_failsafeStopwatch = Nothing
                    End If
                End If

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_CONFIG_SET_DATA_IN_PROCESS

                ReloadConfiguration()

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_CONFIG_SET_DATA_DONE

                If m_failsafeStopwatch Is Nothing Then
                    m_failsafeStopwatch = New Stopwatch
                    m_failsafeStopwatch.Start()
                Else
                    If m_failsafeStopwatch.ElapsedMilliseconds >= config_set.global_set.StopWatchTimer Then
                        Utilities.WriteErrorToFile("clsRequestQueueManager", "GetRequest", 0, 0, "Waited too much for TRANSMITING_DATA_CHECK_SIGNATURE_IN_PROCESS State, move ReadingTableProcessState to TRANSMITING_DATA_FAILED State.", 0, False, "", False)
                        m_enumReadingTableProcessState = ReadWriteTablesStates.TRANSMITING_SET_DATA_FAILED
                        m_failsafeStopwatch = Nothing
                    End If
                End If

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_DONE

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                Try
                    mySite.m_objHouseInFocus.Value.UpdateVariables()
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsApplicationTimers", "ManageNonHistoryTablesReadStates", 0, 0, "UpdateVariables Fail", 0, False, "", False)
                End Try

                Table_Status(131)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

                ' The result shows as after a table's Send.
                StartCoundown("Main", CountdownEventsID.SycClock, 1, New List(Of Object) From {Language("COMMON_TransmitTableOK"), Color.Green})
                StartCoundown("Main", CountdownEventsID.SycClock, 30 * 10, New List(Of Object) From {Language("COMMON_SystemConnect"), Color.Green})

            Case ReadWriteTablesStates.TRANSMITING_SET_DATA_FAILED

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                Table_Status(135)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

                StartCoundown("Main", CountdownEventsID.SycClock, 1, New List(Of Object) From {Language("COMMON_MSG_Error_Transmiting"), Color.Red})
                StartCoundown("Main", CountdownEventsID.SycClock, 50 * 10, New List(Of Object) From {Language("COMMON_SystemConnect"), Color.Green})

        End Select

    End Sub

    ''' <summary>
    ''' Handles the states outside all four ranges. NO_READ_PROCESS keeps the form enabled on every
    ''' tick. The user-abort and disconnect cases reset the stored state to NO_READ_PROCESS
    ''' themselves, while the checksum case leaves it for the next tick's read from the house.
    ''' </summary>
    Private Sub ManageGeneralStates()

        Select Case m_enumReadingTableProcessState

            Case ReadWriteTablesStates.NO_READ_PROCESS

                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)

            Case ReadWriteTablesStates.READING_DATA_FAILED_BY_USER

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                Try
                    mySite.m_objHouseInFocus.Value.UpdateVariables()
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsApplicationTimers", "ManageNonHistoryTablesReadStates", 0, 0, "UpdateVariables Fail", 0, False, "", False)
                End Try

                mySite.m_objHouseInFocus.Value.ReadDataFailed(301, _ReadSetTable)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()
                m_enumReadingTableProcessState = ReadWriteTablesStates.NO_READ_PROCESS
                g_frmMainForm.CloseCommunicationInfoForm()

            Case ReadWriteTablesStates.READING_DATA_FAILED_CHECKSUM

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()
                Try
                    mySite.m_objHouseInFocus.Value.UpdateVariables()
                Catch ex As Exception
                    Utilities.WriteErrorToFile("clsApplicationTimers", "ManageNonHistoryTablesReadStates", 0, 0, "UpdateVariables Fail", 0, False, "", False)
                End Try

                mySite.m_objHouseInFocus.Value.ReadDataFailed(131, False)
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

            ' Ends polling, returns the stored state to NO_READ_PROCESS, unlocks the form and
            ' signals the wait event.
            Case ReadWriteTablesStates.REQUEST_TO_DISCONNECT

                g_objPortCommThread = Nothing
                ReadingControllerTableTimer.Stop()

                Utilities.WriteLoggerFile("clsTimers", "CommTimer", 0, 0, "CALL free_line (CommStatus: REQUEST_TO_DISCONNECT)", 0, False, False, "", False, False)

                m_enumReadingTableProcessState = ReadWriteTablesStates.NO_READ_PROCESS
                g_frmMainForm.EnablDisableControlsDurringTableLoad(True)
                If g_frmMainForm._TableReadInProcessMutex IsNot Nothing Then g_frmMainForm._TableReadInProcessMutex.Set()

        End Select

    End Sub

    ''' <summary>
    ''' Starts CheckControllerSignatureInSettingMode on the shared port thread and clears the
    ''' failsafe stopwatch, so the following CHECK_SIGNATURE_DONE wait is timed from scratch. It
    ''' runs on every tick that sees a signature IN_PROCESS state, so the house must leave that
    ''' state before the next poll or another thread is launched.
    ''' </summary>
    Private Sub CheckSignature()

        g_objPortCommThread = Nothing
        ReadingControllerTableTimer.Stop()
        m_failsafeStopwatch = Nothing
        g_objPortCommThread = New Threading.Thread(AddressOf mySite.m_objHouseInFocus.Value.CheckControllerSignatureInSettingMode)
        g_objPortCommThread.Start()
        ReadingControllerTableTimer.Start()

    End Sub

    ''' <summary>
    ''' Follows the same pattern as CheckSignature but starts ReloadControllerDataInSettingMode,
    ''' which leads into the CONFIG_SET_DATA_DONE wait.
    ''' </summary>
    Private Sub ReloadConfiguration()

        g_objPortCommThread = Nothing
        ReadingControllerTableTimer.Stop()
        m_failsafeStopwatch = Nothing
        g_objPortCommThread = New Threading.Thread(AddressOf mySite.m_objHouseInFocus.Value.ReloadControllerDataInSettingMode)
        g_objPortCommThread.Start()
        ReadingControllerTableTimer.Start()

    End Sub

#End Region

#Region "Reconnect"

    ''' <summary>
    ''' Builds both 16 pt fonts from the main grid's font family before the timer starts, because
    ''' every blink uses them.
    ''' </summary>
    Public Sub StartReconnectTimer()
        m_objValidateFont = New Font(g_frmMainForm.grdMainShow.Font.FontFamily, 16, FontStyle.Bold Or FontStyle.Underline)
        m_objEmptyValidateFont = New Font(g_frmMainForm.grdMainShow.Font.FontFamily, 16, FontStyle.Bold)
        ControllerValidation_Timer.Interval = 500.0
        ControllerValidation_Timer.Start()

    End Sub

    ''' <summary>
    ''' Stops blinking, releases both fonts and restores the given column header. controller_number
    ''' is used directly as the grid column index.
    ''' </summary>
    Public Sub StopReconnectTimer(ByVal controller_number As Integer, ByVal controller_name As String)
        ControllerValidation_Timer.Stop()
        Utilities.DisposeObject(m_objValidateFont)
        Utilities.DisposeObject(m_objEmptyValidateFont)

        UpdateMainScreenGridColumnHeaders(controller_number, controller_name)

    End Sub
#End Region


#Region "testTablesTimer - Controller Monitor testTablesThread"
    ''' <summary>
    ''' Stops the timer first so a slow check cannot overlap the next Elapsed. A new
    ''' RefreshTestTables thread starts when none exists or the current one does not report exactly
    ''' ThreadState.Running; ThreadState is a flags value, so any combined state falls into Case
    ''' Else. Exceptions are swallowed, and the timer stays stopped until DoneRefreshingTable
    ''' arrives.
    ''' </summary>
    Private Sub testTablesTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles m_timerRefreshTables.Elapsed

        Dim killTestTablesThread As Boolean = False

        m_timerRefreshTables.Stop()
        Try
            If testTablesThread Is Nothing Then
                killTestTablesThread = True
            End If

            If testTablesThread IsNot Nothing Then
                Select Case testTablesThread.ThreadState
                    Case Threading.ThreadState.Running

                    Case Else
                        killTestTablesThread = True
                End Select
            End If

            If killTestTablesThread Then
                ' Resolves the house in focus at spawn time, so the thread refreshes whichever
                ' house is focused now.
                testTablesThread = New System.Threading.Thread(AddressOf mySite.m_objHouseInFocus.Value.RefreshTestTables)
                testTablesThread.IsBackground = True
                testTablesThread.Start()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles DoneRefreshingTable and is the only place in this class that restarts
    ''' m_timerRefreshTables.
    ''' </summary>
    Private Sub HandleDoneRefreshingTable()
        Try
            Me.m_timerRefreshTables.Start()
        Catch ex As Exception
            Debug.WriteLine(ex.ToString)
        End Try
    End Sub

#End Region

#Region "relaysTableTimer - Relays Test Form relaysTableThread"

    ''' <summary>
    ''' Stops itself and restarts only from Idel, Retry, Lable_Updated and the two failure states;
    ''' Cancel ends polling. RelayTestLabelUpdated is a Static that starts True and persists across
    ''' ticks. The failure states clear it, so the Cancel that follows skips closing the
    ''' communication info form.
    ''' </summary>
    Private Sub relaysTableTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles relaysTableTimer.Tick
        Static RelayTestLabelUpdated As Boolean = True

        relaysTableTimer.Stop()
        Try
            ' Consumes the shared abort flag. If the table-read tick reads it first, the relay
            ' test is not cancelled by that request.
            If _AbortTableReadByUser Then
                _AbortTableReadByUser = False
                mySite.m_objHouseInFocus.Value.RelayTestStatus = RelayTestStaus.Cancel
            End If

            Select Case mySite.m_objHouseInFocus.Value.RelayTestStatus
                Case RelayTestStaus.Idel
                    relaysTableTimer.Start()
                Case RelayTestStaus.Cancel
                    If RelayTestLabelUpdated Then
                        g_frmMainForm.CloseCommunicationInfoForm()
                    End If
                    mySite.m_objHouseInFocus.Value.CloseRelayTestForm()
                    ' Waits at most 10 ms for the relay thread before dropping g_objRelaysTest, so
                    ' the thread may still be running afterwards.
                    If relaysTableThread IsNot Nothing Then relaysTableThread.Join(10)
                    g_objRelaysTest = Nothing
                Case RelayTestStaus.Retry
                    If mySite.m_objHouseInFocus.Value.RelayTestStatus <> RelayTestStaus.Cancel Then
                        mySite.m_objHouseInFocus.Value.RelayTestStatus = RelayTestStaus.Idel
                        ' Retry resets the status to Idel before launching a new
                        ' RefreshRelaysTables background thread, then keeps polling for the status
                        ' it reports.
                        relaysTableThread = New System.Threading.Thread(AddressOf mySite.m_objHouseInFocus.Value.RefreshRelaysTables)
                        relaysTableThread.IsBackground = True
                        relaysTableThread.Start()
                    End If
                    relaysTableTimer.Start()
                Case RelayTestStaus.Lable_Updated
                    RelayTestLabelUpdated = True
                    g_frmMainForm.CloseCommunicationInfoForm()
                    mySite.m_objHouseInFocus.Value.DisplayRelayTestForm()
                    ' Rechecked after DisplayRelayTestForm, which runs between the dispatch and
                    ' here. A Cancel set meanwhile is kept, and the relays are not updated.
                    If mySite.m_objHouseInFocus.Value.RelayTestStatus <> RelayTestStaus.Cancel Then
                        mySite.m_objHouseInFocus.Value.RelayTestStatus = RelayTestStaus.Idel
                        mySite.m_objHouseInFocus.Value.UpdateRelays(False)
                    End If
                    relaysTableTimer.Start()
                Case RelayTestStaus.ReadingRelaysTestDataFailed
                    RelayTestLabelUpdated = False
                    ' Sets Cancel and keeps polling, so the next tick runs the Cancel branch that
                    ' closes the relay test form.
                    mySite.UpdateUserMessage(Language("COMMON_ReadingRelaysTestTableFailed"), 30, False, False, False)
                    mySite.m_objHouseInFocus.Value.RelayTestStatus = RelayTestStaus.Cancel
                    relaysTableTimer.Start()
                Case RelayTestStaus.ErrorReadingRelaysTestDataFailed
                    RelayTestLabelUpdated = False
                    mySite.UpdateUserMessage(Language("COMMON_ErrorReadingRelaysTestTable"), 30, False, False, False)
                    mySite.m_objHouseInFocus.Value.RelayTestStatus = RelayTestStaus.Cancel
                    relaysTableTimer.Start()
            End Select
        Catch ex As Exception
            ' An exception thrown before a restart call leaves the timer stopped.
            Utilities.WriteErrorToFile("clsTimers", "relaysTableTimer_Tick", 0, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets only the flag; the next table or relay tick acts on it.
    ''' </summary>
    Private Sub AbortTableRead()
        _AbortTableReadByUser = True
    End Sub
#End Region

    ''' <summary>
    ''' Stops the table, test-table and relay timers; CountdownTimer and ControllerValidation_Timer
    ''' are left running.
    ''' </summary>
    Public Sub StopAllTimers()
        ReadingControllerTableTimer.Stop()
        m_timerRefreshTables.Stop()
        relaysTableTimer.Stop()
    End Sub

#Region "Countdown"
    ''' <summary>
    ''' Counter is measured in CountdownTimer ticks. Entries are only queued here and are counted
    ''' down by CountdownTimerTick. Any thread may queue: the queue is shared under its own lock.
    ''' </summary>
    Public Sub StartCoundown(ByVal EventClient As String, ByVal CountdownEventID As CountdownEventsID, ByVal Counter As Integer, Optional ByVal EventParameters As List(Of Object) = Nothing)
        ' The entry copies the parameter list, so later changes to the caller's list do not reach
        ' it.
        Dim NewCountdownEvent As New CountdownEventDef(EventParameters)
        ' Counter must be at least 1, because the tick fires an entry only when a decrement lands
        ' exactly on zero.
        NewCountdownEvent.Counter = Counter
        NewCountdownEvent.EventClient = EventClient
        NewCountdownEvent.enumCountdownTarget = CountdownEventID
        SyncLock m_objCountdownTargetList
            m_objCountdownTargetList.Enqueue(NewCountdownEvent)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Holds one queued countdown: its client, event id, ticks left and the parameters handed to
    ''' CountdownTimeFinish with it.
    ''' </summary>
    Private Class CountdownEventDef
        Implements IDisposable

        Public EventClient As String
        Public enumCountdownTarget As CountdownEventsID
        Public Counter As Integer
        Public EventParameters As List(Of Object)
        Private disposedValue As Boolean ' To detect redundant calls

        ''' <summary>
        ''' Copies the items into a new list; a Nothing argument yields an empty list.
        ''' </summary>
        Public Sub New(ByVal Parameters As List(Of Object))
            EventParameters = New List(Of Object)
            If Parameters IsNot Nothing Then
                EventParameters.AddRange(Parameters.ToArray)
            End If
            Parameters = Nothing
        End Sub

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Releases only the parameter list reference; after disposal EventParameters is
            ' Nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    EventParameters = Nothing
                End If
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Stops itself for the pass and restarts at the end, so DoEvents inside cannot start a second
    ''' pass. Each pass decrements every queued entry once. An entry reaching exactly zero raises
    ''' CountdownTimeFinish and is disposed; the others are parked and put back. Example: an entry
    ''' queued with 300 is raised on the 300th pass after queuing.
    ''' </summary>
    Private Sub CountdownTimerTick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CountdownTimer.Tick
        CountdownTimer.Stop()
        If m_objUnexpiredCountdowns Is Nothing Then
            m_objUnexpiredCountdowns = New Queue
        End If
        ' Clears the parking queue every pass, since the previous pass moved all its entries back.
        m_objUnexpiredCountdowns.Clear()

        ' If the queue field is Nothing it is recreated, and the pass ends without counting
        ' anything.
        If m_objCountdownTargetList Is Nothing Then
            m_objCountdownTargetList = New Queue
            CountdownTimer.Start()
        Else
            Try
                ' Count is read outside the lock, so entries queued during the drain by other
                ' threads or by handlers run through DoEvents are decremented in this same pass.
                ' An entry queued with 1 at that moment fires now.
                While m_objCountdownTargetList.Count > 0
                    Application.DoEvents()
                    Dim countdownEntry As CountdownEventDef
                    SyncLock m_objCountdownTargetList
                        countdownEntry = m_objCountdownTargetList.Dequeue
                    End SyncLock
                    If countdownEntry IsNot Nothing Then
                        countdownEntry.Counter -= 1

                        If countdownEntry.Counter = 0 Then
                            ' Raises the event on the UI thread before the entry is disposed.
                            EventManagerObj.Raise_Event(clsEventsManager.Events.CountdownTimeFinish, countdownEntry)
                            Utilities.DisposeObject(countdownEntry)
                        Else
                            m_objUnexpiredCountdowns.Enqueue(countdownEntry)
                        End If

                    End If

                End While

                ' Unexpired entries were parked in m_objUnexpiredCountdowns so the drain loop could end.
                ' Refilling from it keeps their original order; entries queued since the loop
                ' ended go after them.
                SyncLock m_objCountdownTargetList
                    If m_objUnexpiredCountdowns.Count > 0 Then
                        While m_objCountdownTargetList.Count > 0
                            m_objUnexpiredCountdowns.Enqueue(m_objCountdownTargetList.Dequeue)
                        End While
                        While m_objUnexpiredCountdowns.Count > 0
                            m_objCountdownTargetList.Enqueue(m_objUnexpiredCountdowns.Dequeue)
                        End While
                    End If
                End SyncLock
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsTimers", "CountdownTimerTick", 0, 0, ex.ToString, 0, False, "", False)
            End Try
            CountdownTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Parking queue for entries still counting; only CountdownTimerTick uses it.
    ''' </summary>
    Private m_objUnexpiredCountdowns As New Queue

#End Region

    ''' <summary>
    ''' Walks all controllers every 500 ms, blinks each one that needs validation in the same phase,
    ''' then flips the phase. The timer is stopped during the walk and restarted even after a logged
    ''' exception, so blinking continues until StopReconnectTimer.
    ''' </summary>
    Private Sub ControllerValidation_Timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ControllerValidation_Timer.Elapsed

        Try
            ControllerValidation_Timer.Stop()

            Static blinker As Boolean = True

            Dim inode As LinkedListNode(Of cController)

            Static controller_main_screen_grid_column_header_cell_font As Font = g_frmMainForm.grdMainShow.Columns.Item(0).HeaderCell.Style.Font

            inode = mySite.controllers_list.First

            Do While inode IsNot Nothing

                If inode.Value.ControllerNeedToValidate Then
                    DoBlink(inode.Value, blinker)
                End If

                inode = inode.Next
            Loop

            blinker = Not blinker

            ControllerValidation_Timer.Start()

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsTimers", "ControllerValidation_Timer", 0, 0, ex.ToString, 0, False, "", False)
            ControllerValidation_Timer.Start()
        End Try
    End Sub

    Public Delegate Sub DoBlinkDelegate(ByVal controller As cController, ByVal blinker_flag As Boolean)
    ''' <summary>
    ''' Moves itself onto the grid's UI thread with Invoke and rechecks ControllerNeedToValidate
    ''' there. A true phase shows "Reconnecting &lt;name&gt;" in red with the underlined font and
    ''' widens the column to fit. A false phase shows a blank header in the plain bold font. The
    ''' column is only widened here, never narrowed.
    ''' </summary>
    Private Sub DoBlink(ByVal controller As cController, ByVal blinker_flag As Boolean)

        Static controller_main_screen_grid_column_header_cell_font_style As Font = g_frmMainForm.grdMainShow.Columns.Item(0).HeaderCell.Style.Font

        If g_frmMainForm.grdMainShow.InvokeRequired Then
            g_frmMainForm.grdMainShow.Invoke(New DoBlinkDelegate(AddressOf DoBlink), New Object() {controller, blinker_flag})
        Else
            If controller.ControllerNeedToValidate Then

                If blinker_flag Then
                    Dim original_width As Integer
                    Dim header_text_len As Integer

                    original_width = g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).Width

                    g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).HeaderText = "Reconnecting " & controller.NameItem

                    ' Width needed is the pixel length of the new header in the underlined font
                    ' plus 25. For example, a 180 px text needs 205, so a 150 px column grows to
                    ' 205 while a 220 px column keeps its width.
                    header_text_len = g_frmMainForm.GetStringLengthInPixel(g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).HeaderText, m_objValidateFont) + 25

                    g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).HeaderCell.Style.Font = m_objValidateFont

                    If original_width < header_text_len Then
                        g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).Width = header_text_len
                    End If

                    g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).HeaderCell.Style.ForeColor = Color.Red
                Else
                    g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).HeaderCell.Style.Font = m_objEmptyValidateFont
                    g_frmMainForm.grdMainShow.Columns.Item(controller.ColumnIndexInMainScreenGrid).HeaderText = " "
                End If

            End If
        End If
    End Sub

    Public Delegate Sub UpdateMainScreenGridColumnHeadersDelegate(ByVal controller_number As Integer, ByVal controller_name As String)
    ''' <summary>
    ''' Moves to the UI thread the same way as DoBlink, then restores the regular header font, the
    ''' controller name and the DodgerBlue fore color.
    ''' </summary>
    Private Sub UpdateMainScreenGridColumnHeaders(ByVal controller_number As Integer, ByVal controller_name As String)

        If g_frmMainForm.grdMainShow.InvokeRequired Then
            g_frmMainForm.grdMainShow.Invoke(New UpdateMainScreenGridColumnHeadersDelegate(AddressOf UpdateMainScreenGridColumnHeaders), New Object() {controller_number, controller_name})
        Else
            g_frmMainForm.grdMainShow.Columns.Item(controller_number).HeaderCell.Style.Font = g_frmMainForm.HeaderFont(FontStyle.Regular)
            g_frmMainForm.grdMainShow.Columns.Item(controller_number).HeaderText = controller_name
            g_frmMainForm.grdMainShow.Columns.Item(controller_number).HeaderCell.Style.ForeColor = Color.DodgerBlue
        End If
    End Sub

End Class
