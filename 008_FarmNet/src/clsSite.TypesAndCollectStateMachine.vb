Imports System.Threading
Imports Communication.CommunicationManager
Imports ConnectionModule.clsCommunication
Imports DalnoMex
Imports DalnoMex.SystemEnums
Imports SolnoLio
Imports SolnoLio.cTable


Partial Class clsSite

    Public Delegate Sub HandleMainScreenUpdateCollectDelegate()
    Public Delegate Sub UpdateMainScreenGridHeaderDelegate(ByVal controller_name As String, ByVal controller_id As Integer)

    Public Delegate Sub UpdateSettingTabsDelegate(controllerBeeingValidatedID As Integer, AddRemoveTab As _AddRemoveSettingTab)
    Public Delegate Sub UpdateMainScreenPanelDelegate(VisibileState As Boolean)

    Public Enum _AddRemoveSettingTab
        AddTab
        RemoveTab
    End Enum

    Public Delegate Sub UpdateCollectFormDelegate(objToUpdate As CollectFormUpdateControls, value As Object)
    Friend Enum CollectFormUpdateControls
        TableName
        HouseNumber
        TableProgressBar
        HouseProgressBar
        FilesProgressBar
        LblTableProgressBar
        SaveFile
    End Enum
    Public Delegate Sub CloseDialingScreenDelegate()
    Public Delegate Sub CollectProcessFinishedDelegate()

    Public Delegate Sub ShowAlarmsDelegate()

    Public Enum SystemGeneralState
        IDLE               ' No system load (user not login, and no main screen is active)
        SCANNING           ' Charching Databases and reading infoSYSTEM_TABLE table for the setup of all the vars of th system
        MAIN_SCREEN        ' Dispaly one of the main screen
        TABLE_READING      ' One of the tables is being worked on
    End Enum
    Public Enum CollectStates
        COLLECT_GET_HOUSE
        COLLECT_GET_HOUSE_COLLECT_TABLES
        COLLECT_CREATE_COLLECTED_HOUSE_INFO_TABLE
        COLLECT_READ_COLLECTED_TABLES_TO_DB
        COLLECTING
        COLLECT_FINISHED
        COLLECT_IDLE
        COLLECT_ERROR
        COLLECT_START_UPLOAD_FILE
        COLLECT_NONE_HISTORY_TABLE
        NONE = 0
    End Enum

    Private Enum TransportEvents
        ConnectionProcessComplete
        DisonnectionProcessComplete
        RequestToDisconnectCommunication
        CennectionShutDown
    End Enum

    Private Enum SettingModeState
        IDLE = 0          'Not setting anything 
        READ_ALARM        ' Reading the alarms in the system
        READ_ALARM_OK     ' Reading the message in the system fininished sucssfull
        READ_ALARM_FAILED  ' the system dituring the reading the alarm detected an Alarm
        GET_NEXT_CONNNROLLER  ' Checking if there a connected controller that active in the table that row state set to 1 
        CHECK_MODE_STATE      ' Setting the mode state change for next phase of the process 
        IN_PROCESS            ' In process
        NETWORK_FAILURE
    End Enum

    ''' <summary>
    ''' Runs until the loop exits; every exit path raises the same event as COLLECT_FINISHED.
    ''' Each pass performs one step for the current state and then waits
    ''' CollectManagerThreadSleepTime before polling again.
    ''' </summary>
    Private Async Sub CollectStateMachine(ByVal cancellationToken As CancellationToken)
        Dim state As CollectStates

        ' Enter infinity loop for collecting
        ' Run in Thread State Machine

        Do
            Try
                ' Cleared on every pass. A step that sets it skips only this pass's delay,
                ' because Exit Try leaves the Try block but not the Do loop.
                m_boolCollectTaskCanceled = False
                ' Read once per pass, so a state change made during a step takes effect on the
                ' next pass.
                state = m_enumCollectState

                Select Case state

                    Case CollectStates.COLLECT_GET_HOUSE
                        GetNextHouseToCollect()

                    Case CollectStates.COLLECT_GET_HOUSE_COLLECT_TABLES
                        LoadTablesToCollectForHouse()

                    Case CollectStates.COLLECT_CREATE_COLLECTED_HOUSE_INFO_TABLE
                        GetHouseDetailsTableForCollect()

                    Case CollectStates.COLLECT_READ_COLLECTED_TABLES_TO_DB
                        ReadHouseCollectedTablesToPCDataBase()

                    ' COLLECTING, COLLECT_IDLE and COLLECT_ERROR only poll, and
                    ' COLLECT_START_UPLOAD_FILE has no case. The loop waits in these states
                    ' until m_enumCollectState is changed by other code.
                    Case CollectStates.COLLECTING
                        ' Nothing - we are in process
                    Case CollectStates.COLLECT_IDLE
                        ' we are in idle mode;
                    Case CollectStates.COLLECT_FINISHED
                        ' No code here leaves COLLECT_FINISHED, so this event is raised again
                        ' on every pass until the state is changed elsewhere.
                        EventManagerObj.Raise_Event(clsEventsManager.Events.CollectProcessFinished, Nothing)
                    Case CollectStates.COLLECT_ERROR
                        ' error handling
                    Case CollectStates.COLLECT_NONE_HISTORY_TABLE
                        CollectNoneHistoryTables()
                End Select
                If m_boolCollectTaskCanceled Then
                    Exit Try
                End If
                ' Cancelling the token ends the delay with TaskCanceledException. With
                ' ConfigureAwait(False), later passes run on a pool thread rather than the UI
                ' thread.
                Await Task.Delay(config_set.Preferences_set.general_set.CollectManagerThreadSleepTime, cancellationToken).ConfigureAwait(False)
            Catch ex As TaskCanceledException
                ' TaskCanceledException derives from OperationCanceledException, so it must be
                ' caught first. The three handlers differ only in the logged text, and none
                ' retries.
                DalnoMex.Utilities.WriteErrorToFile("clsSite", "CollectStateMachine", 0, 0, "Task Exception TaskCanceledException {" & ex.ToString() & "}" & vbCrLf, 0, False, "", False)
                DalnoMex.Utilities.WriteLoggerFile("clsSITE", "CollectStateMachine", 0, 0, vbCrLf & vbCrLf & vbTab & vbTab & vbTab & "*******************   COLLECTING PROCESS ENDED ******************* ", 0, True, True, "", False, False)
                m_boolCollectTaskCanceled = True
                EventManagerObj.Raise_Event(clsEventsManager.Events.CollectProcessFinished, Nothing)
                Exit Do
            Catch ex As OperationCanceledException
                DalnoMex.Utilities.WriteErrorToFile("clsSite", "CollectStateMachine", 0, 0, "Task Exception OperationCanceledException {" & ex.ToString() & "}" & vbCrLf, 0, False, "", False)
                DalnoMex.Utilities.WriteLoggerFile("clsSITE", "CollectStateMachine", 0, 0, vbCrLf & vbCrLf & vbTab & vbTab & vbTab & "*******************   COLLECTING PROCESS ENDED ******************* ", 0, True, True, "", False, False)
                m_boolCollectTaskCanceled = True
                EventManagerObj.Raise_Event(clsEventsManager.Events.CollectProcessFinished, Nothing)
                Exit Do
            Catch ex As Exception
                ' Any other failure also ends the collecting loop for good. Nothing escapes
                ' this Async Sub.
                DalnoMex.Utilities.WriteErrorToFile("clsSite", "CollectStateMachine", 0, 0, "Task Exception  {" & ex.ToString() & "}" & vbCrLf, 0, False, "", False)
                DalnoMex.Utilities.WriteLoggerFile("clsSITE", "CollectStateMachine", 0, 0, vbCrLf & vbCrLf & vbTab & vbTab & vbTab & "*******************   COLLECTING PROCESS ENDED ******************* ", 0, True, True, "", False, False)
                m_boolCollectTaskCanceled = True
                EventManagerObj.Raise_Event(clsEventsManager.Events.CollectProcessFinished, Nothing)
                Exit Do
            End Try
        Loop
    End Sub
End Class
