''' <summary>
''' Acts as a central hub through which one part of the program announces a state change to every
''' object that holds this instance WithEvents or has attached a handler with AddHandler. A caller
''' passes an Events value and an optional payload to Raise_Event, and the matching .NET event is
''' raised synchronously to its handlers. Raise_Event handles the six general values and
''' RequestToDisconnect itself. For each block bounded by a *_START and *_END marker, it hands the
''' value to one private dispatcher that picks the concrete event. Dispatch is by integer value, so
''' every alias in the enum behaves exactly like the member it equals. Apart from its handler lists
''' the class holds no state, and each payload reaches handlers only after implicit conversion to
''' the event's declared parameter type.
''' </summary>
Public Class clsEventsManager
    ''' <summary>
    ''' Members without an initializer number upward from 0, so ApplicationEndRequest is 0 and each
    ''' marker pair brackets a contiguous block; for example COMMUNICATION_EVENTS_START is 6 and
    ''' COMMUNICATION_EVENTS_END is 14, the range Raise_Event tests. Inserting or moving a member
    ''' before HISTORY_TABLE_READ_PROCESS_END shifts every later implicit value, so a new event must
    ''' go between its group's markers to be routed.
    ''' </summary>
    Public Enum Events
        ApplicationEndRequest
        AbortControllerTableReading
        StopHousesScan
        ChangeLoadControllerTableToUIState
        ShowAlarm
        CountdownTimerExpire
        COMMUNICATION_EVENTS_START                      ' Start of Communication Events
        NetworkFailor
        NetworkRecovered
        DisconnectRequestByUser
        ''' <summary>
        ''' Disconnect (10) lies inside the communication range, yet RaiseCommunicationEvents has no
        ''' case for it, so Raise_Event(Events.Disconnect) raises no event.
        ''' </summary>
        Disconnect
        ProtocolError
        ConnectionFailor
        StopAllProcess
        COMMUNICATION_EVENTS_END                       ' End of Communication Events
        ''' <summary>
        ''' Only RequestToDisconnect (16) lies between these markers, and Raise_Event matches it by
        ''' a single-value case rather than by this range.
        ''' </summary>
        COMMUNICATOR_EVENTS_START
        RequestToDisconnect
        COMMUNICATOR_EVENTS_END
        ''' <summary>
        ''' Block 18 to 26; BlockReceived is 19 and ResumeRNPBytesReceiveEventHandler is 25.
        ''' </summary>
        PROGRESSBAR_EVENTS_START                        ' Starts here ProgressBar events
        BlockReceived
        UpdateProgressBar
        SetProgressBarMaxValue
        DisplayBlocksBar
        DBBlockReceived
        FreezeRNPBytesReceiveEventHandler
        ResumeRNPBytesReceiveEventHandler
        PROGRESSBAR_EVENTS_END                   ' Ends here ProgressBar events
        ''' <summary>
        ''' Holds only DoneRefreshingTable (28), which the alias PauseRefreshing also equals, so
        ''' both names raise the same DoneRefreshingTable event.
        ''' </summary>
        SETTING_TABLES_EVENTS_START                         ' Starts here Setting and Reading event
        DoneRefreshingTable
        SETTING_TABLES_EVENTS_END                           ' Ends Setting and Reading events
        ''' <summary>
        ''' Block 30 to 46; DoneReadingHistoryTable (45) falls inside it and is therefore raised
        ''' through RaiseCollectEvents.
        ''' </summary>
        COLLECT_EVENTS_START                            ' Start of Collect Events
        AbortCollectingProcess
        TableCollectStart
        TableCollectDone
        CollectSaveToDatabseStart
        CollectSaveToDatabseDone
        CollectSaveToFileStart
        CollectSaveToFileDone
        CollectUploadToFTPStart
        CollectUploadToFTPDone
        HouseCollectDone
        CollectProcessFinished
        CollectError
        FreezeCollectProgressbarUpdate
        ResumeCollectProgressbarUpdate
        DoneReadingHistoryTable
        COLLECT_EVENTS_END                            ' End and of Collect Events
        ''' <summary>
        ''' Block 47 to 74, the largest group: the download steps run 49 to 59 and the upload steps
        ''' 60 to 72, each with start, in-process, done or failed, abort-request, resume and abort
        ''' values.
        ''' </summary>
        SAVE_LOAD_EVENTS_START                          ' Start of Save-Load Events
        SL_ProcessStart
        SL_DownloadDataFromControllerStart
        SL_StartReadTable
        SL_ReadTableFromControllerIsInProccess
        SL_ReadTableDone
        SL_ReadTableFromControllerFailed
        SL_StartSaveTableDataToFile
        SL_SaveingToFileIsInProcess
        SL_DownloadDataFromControllerEnd
        SL_RequestAbortDownloadProcess
        SL_ResumeDownloadProcess
        SL_AbortDownloadProcess
        SL_UploadDataToControllerStart
        SL_StartReadTableDataFromFile
        SL_ReadTableFromFileIsInProccess
        SL_ReadTableFromFileDone
        SL_ReadTableFromFileFailed
        SL_StartTransmitTableDataToContoller
        SL_TransmitingDataToControllerIsInProcess
        SL_TransmitingDataToControllerDone
        SL_TransmitingDataToControllerFailed
        SL_UploadDataToControllerEnd
        SL_RequestAbortUploadProcess
        SL_ResumeUploadProcess
        SL_AbortUploadProcess
        SL_ProcessFinish
        SAVE_LOAD_EVENTS_END                            ' End of Save-Load Events
        ''' <summary>
        ''' Ping values are 76 to 78; the load-controller values 81 to 84 follow in the next block.
        ''' </summary>
        PING_PROCESS_EVENTS_START
        PingOK
        PingFailed
        PingToAllControllersFinished
        PING_PROCESS_EVENTS_END
        LOAD_CONTROLLER_PROCESS_EVENTS_START
        LoadControllerStart
        LoadControllerDoneOK
        LoadControllerFailed
        LoadControllersProcessDone
        LOAD_CONTROLLER_PROCESS_EVENTS_END
        ''' <summary>
        ''' ErrExcutingRequest (87) is the only member of this block.
        ''' </summary>
        REQUEST_HANDLING_START                          ' Start of Request Handling
        ErrExcutingRequest
        REQUEST_HANDLING_END                           ' End of Request Handling
        ''' <summary>
        ''' These six values, 89 to 94, fall outside every range and have no single case in
        ''' Raise_Event, so passing any of them raises nothing.
        ''' </summary>
        ActiveFeedBinChanged
        CloseCollectBox
        CloseFarmManualy
        CONTROLLER_DB_PROPERTY_READ_DONE
        CONTROLLER_DB_PROPERTY_READ_START
        HISTORY_TABLE_READ_PROCESS_END
        ''' <summary>
        ''' Every member from here on carries an explicit value, so none takes an implicit number
        ''' from the one before it; PauseRefreshing is 28.
        ''' </summary>
        PauseRefreshing = DoneRefreshingTable
        ''' <summary>
        ''' Set to 97, so no name in the enum has 95 or 96; like 105 below, it matches no range or
        ''' case, and Raise_Event does nothing for it.
        ''' </summary>
        READ_SET_FAILED = 97
        ' clsSaveAndLoad's names of the SL_ events, placed so that Mono's ToString names stay.
        SaveLoad_StartTableProcess = SL_StartReadTable
        ''' <summary>
        ''' Equals 67, so it raises SL_TransmitingDataToControllerDone with the given payload.
        ''' </summary>
        SaveLoad_TableUploadProcessDoneForController = SL_TransmitingDataToControllerDone
        ''' <summary>
        ''' 105 lies beyond REQUEST_HANDLING_END (88), so Raise_Event passes over it without raising
        ''' anything.
        ''' </summary>
        UpdateNumberOfCollectedRows = 105
        COLLECT_UPLOAD_FTP_DONE = CollectUploadToFTPDone
        COLLECT_UPLOAD_FTP_START = CollectUploadToFTPStart
        CollectStartTable = TableCollectStart
        ''' <summary>
        ''' Equal to TableCollectStart (32), the same value as CollectStartTable, so Raise_Event
        ''' raises TableCollectStart for this name too.
        ''' </summary>
        CollectUpdateTable = TableCollectStart
        ''' <summary>
        ''' Worked case: Raise_Event(Events.CommunicationError, info) carries 12, which is inside 6
        ''' to 14, so RaiseCommunicationEvents raises ConnectionFailor(info).
        ''' </summary>
        CommunicationError = ConnectionFailor
        SHOW_SPLITBLOCK_FRAME = DisplayBlocksBar
        SaveLoad_SaveProcessStart = SL_ProcessStart
        SaveLoad_ProcessForAllDevicesDone = SL_ProcessFinish
        SaveLoad_StartProcessForController = SL_DownloadDataFromControllerStart
        SaveLoad_StartUploadProcessForController = SL_UploadDataToControllerStart
        SaveLoad_UploadDataToControllerDone = SL_UploadDataToControllerEnd
        SaveLoad_StartTableUploadProcess = SL_StartTransmitTableDataToContoller
        SaveLoad_TableDownloadProcessDoneForController = SL_ReadTableDone
        PingControllerProcessCompleted = PingToAllControllersFinished
        PingControllersStateFound = PingOK
        PingControllersStateNotFound = PingFailed
        CollectTableUpdated = TableCollectDone
        CountdownTimeFinish = CountdownTimerExpire
        DetectAlarm = ShowAlarm
        EnterApplicationShutDownMode = ApplicationEndRequest
        HISTORY_TABLE_READ_DONE = DoneReadingHistoryTable
        UPDATE_PROGRESS_BAR_VALUE = UpdateProgressBar
        Collect_ProgressBarStartCollectToExcel = CollectSaveToFileStart
        ''' <summary>
        ''' Equals CollectSaveToFileDone (37), so raising it reports a finished file save through
        ''' CollectSaveToFileDone.
        ''' </summary>
        Collect_ProgressBarUpdate = CollectSaveToFileDone
        ''' <summary>
        ''' UPDATE_PROGRESS_BAR_VALUE and READ_PROGRESS_CHANGE both equal 20 and so both reach
        ''' UpdateProgressBar.
        ''' </summary>
        READ_PROGRESS_CHANGE = UpdateProgressBar
        UPDATE_PROGRESS_BAR_MAX_VALUE = SetProgressBarMaxValue
        ''' <summary>
        ''' Equals DisconnectRequestByUser (9), not Disconnect (10), so it does raise an event.
        ''' </summary>
        CommunicationDisconnect = DisconnectRequestByUser
        PROTOCOL_COMM_ERROR = ProtocolError
        CollectDone = HouseCollectDone
    End Enum
    ' Communications
    Event AbortControllerTableReading()
    Event StopHousesScan()
    Event ApplicationEndRequest()
    ''' <summary>
    ''' The parameter is Object, so Raise_Event's payload passes straight through with no
    ''' conversion.
    ''' </summary>
    Event ChangeLoadControllerTableToUIState(ByVal NewState As Object)
    Event RequestToDisconnect()
    ''' <summary>
    ''' Raised by RaiseCommunicationEvents when it receives Events.NetworkRecovered.
    ''' </summary>
    Event CommunicationRecovered()
    Event NetworkFailor(ByVal FailorData As Object)
    Event NetworkRecovered()
    ' Progressbar and updates events
    Event BlockReceived(BlockNumber As Integer)
    Event DBBlockReceived(BlockData As Object)
    Event UpdateProgressBar(ProgressBarUpdateData As Object)
    ''' <summary>
    ''' Integer parameter: the Object payload is converted at raise time, so Nothing becomes 0, and
    ''' a non-numeric value throws InvalidCastException back to the caller of Raise_Event before any
    ''' handler runs.
    ''' </summary>
    Event SetProgressBarMaxValue(MaxValue As Integer)
    Event FreezeRNPBytesReceiveEventHandler()
    Event ResumeRNPBytesReceiveEventHandler()
    Event DisplayBlocksBar()
    Event DisconnectRequestByUser()
    Event DoneRefreshingTable()
    ' Collect Events
    Event AbortCollectingProcess()
    Event TableCollectStart(TableInfo As Object)                            ' Started a table collecting user control to start collecting
    Event TableCollectDone(TableInfo As Object)                             ' Collection Done
    Event CollectSaveToDatabseStart()
    Event CollectSaveToDatabseDone()
    Event CollectSaveToFileStart(Info As Object)                             ' Starting process of saving table to file
    Event CollectSaveToFileDone(Info As Object)                             ' Done saving table to file
    Event CollectUploadToFTPStart(Info As Object)                           ' Start uploading FTP file to server
    Event CollectUploadToFTPDone(Info As Object)                            ' Done uploading FTP file to server
    ''' <summary>
    ''' Integer parameter, converted from the payload in the same way as SetProgressBarMaxValue.
    ''' </summary>
    Event HouseCollectDone(HouseID As Integer)                                ' House Process done
    Event CollectProcessFinished()                                          ' Collect process finished
    Event CollectError(ErrorInfo As Object)                                 ' Collect error
    Event ProtocolError(objProtocolError As Object)
    Event ConnectionFailor(FailorInfo As Object)
    Event StopAllProcess()
    ''' <summary>
    ''' Byte parameter: a payload above 255 or below 0 throws OverflowException during the raise,
    ''' before any handler runs.
    ''' </summary>
    Event ShowAlarm(NumberOfAlarms As Byte)
    Event CountdownTimerExpire(CountdownTarget As Object)
    Event FreezeCollectProgressbarUpdate()
    Event ResumeCollectProgressbarUpdate()
    Event DoneReadingHistoryTable()
    ' Save-Load events
    Event SL_ProcessStart()
    Event SL_DownloadDataFromControllerStart(GUIInfo As Object)
    Event SL_StartReadTable(GUIInfo As Object)
    Event SL_ReadTableFromControllerIsInProccess()
    Event SL_ReadTableDone(GUIInfo As Object)
    Event SL_ReadTableFromControllerFailed(GUIInfo As Object)
    Event SL_StartSaveTableDataToFile(GUIInfo As Object)
    Event SL_SaveingToFileIsInProcess()
    Event SL_RequestAbortDownloadProcess()
    Event SL_ResumeDownloadProcess()
    Event SL_AbortDownloadProcess()
    Event SL_DownloadDataFromControllerEnd(GUIInfo As Object)
    Event SL_UploadDataToControllerStart(GUIInfo As Object)
    Event SL_StartReadTableDataFromFile(GUIInfo As Object)
    Event SL_ReadTableFromFileIsInProccess()
    Event SL_ReadTableFromFileDone(GUIInfo As Object)
    Event SL_ReadTableFromFileFailed(GUIInfo As Object)
    Event SL_StartTransmitTableDataToContoller(GUIInfo As Object)
    Event SL_TransmitingDataToControllerIsInProcess()
    Event SL_TransmitingDataToControllerDone(GUIInfo As Object)
    Event SL_TransmitingDataToControllerFailed(GUIInfo As Object)
    Event SL_UploadDataToControllerEnd(GUIInfo As Object)
    Event SL_RequestAbortUploadProcess()
    Event SL_ResumeUploadProcess()
    Event SL_AbortUploadProcess()
    Event SL_ProcessFinish()
    ' Pinging
    Event PingOK(PingOKData As Object)
    ''' <summary>
    ''' The three ping events share the same Object payload shape and receive it unconverted.
    ''' </summary>
    Event PingFailed(PingOKData As Object)
    Event PingToAllControllersFinished(PingOKData As Object)
    ' Load Controllers events
    Event LoadControllerStart(HouseNumber As Integer)
    ''' <summary>
    ''' The payload is converted to ControllerInfo when raised; Nothing passes as Nothing, while an
    ''' object of another type throws InvalidCastException.
    ''' </summary>
    Event LoadControllerDoneOK(ControllerInfo As ControllerInfo)
    Event LoadControllerFailed(HouseNumber As Integer)
    Event LoadControllersProcessDone()
    ' Requests Handling Events
    Event ErrExcutingRequest(Data As Object)

    ''' <summary>
    ''' Select Case tests the cases from top to bottom and takes the first match. No two ranges
    ''' overlap, and the single values 0 to 5 and 16 sit outside all of them, so each value reaches
    ''' at most one dispatcher. A value that matches nothing, including an integer cast to Events
    ''' that names no member, returns without raising. Handlers run synchronously on the calling
    ''' thread, and an exception from one stops the remaining handlers and propagates here.
    ''' EventParam defaults to Nothing, which handlers of payload events then receive.
    ''' </summary>
    Public Sub Raise_Event(ByVal RequestedEvent As Events, Optional ByVal EventParam As Object = Nothing)
        Select Case RequestedEvent
            Case Events.AbortControllerTableReading
                RaiseEvent AbortControllerTableReading()
            Case Events.StopHousesScan                              ' Stop Devices scan
                RaiseEvent StopHousesScan()
            Case Events.ApplicationEndRequest
                RaiseEvent ApplicationEndRequest()
            Case Events.CountdownTimerExpire
                RaiseEvent CountdownTimerExpire(EventParam)
            Case Events.ChangeLoadControllerTableToUIState
                RaiseEvent ChangeLoadControllerTableToUIState(EventParam)
            Case Events.ShowAlarm
                ' Conversion to Byte happens in this call, so an out-of-range alarm count fails
                ' here rather than in a handler.
                RaiseEvent ShowAlarm(EventParam)
            ' Ranges include their own markers; a marker value enters the dispatcher but finds no
            ' case there, so nothing is raised.
            Case Events.COMMUNICATION_EVENTS_START To Events.COMMUNICATION_EVENTS_END
                Me.RaiseCommunicationEvents(RequestedEvent, EventParam)
            ' RequestToDisconnect sits between the communication and progress-bar ranges, so it
            ' needs this single-value case.
            Case Events.RequestToDisconnect
                RaiseEvent RequestToDisconnect()
            Case Events.PROGRESSBAR_EVENTS_START To Events.PROGRESSBAR_EVENTS_END
                Me.RaiseProgressBarEvents(RequestedEvent, EventParam)
            Case Events.SETTING_TABLES_EVENTS_START To Events.SETTING_TABLES_EVENTS_END
                Me.RaiseSettingTablesEvents(RequestedEvent, EventParam)
            Case Events.COLLECT_EVENTS_START To Events.COLLECT_EVENTS_END
                Me.RaiseCollectEvents(RequestedEvent, EventParam)
            Case Events.SAVE_LOAD_EVENTS_START To Events.SAVE_LOAD_EVENTS_END
                Me.RaiseSaveAndLoadEvents(RequestedEvent, EventParam)
            Case Events.PING_PROCESS_EVENTS_START To Events.PING_PROCESS_EVENTS_END
                Me.RaisePingEvents(RequestedEvent, EventParam)
            Case Events.LOAD_CONTROLLER_PROCESS_EVENTS_START To Events.LOAD_CONTROLLER_PROCESS_EVENTS_END
                Me.RaiseLoadControllersEvents(RequestedEvent, EventParam)
            ' Values above 88 match no case below this one, so 89 to 94, 97 and 105 fall through
            ' silently.
            Case Events.REQUEST_HANDLING_START To Events.REQUEST_HANDLING_END
                Me.RaiseRequestsEvents(RequestedEvent, EventParam)
        End Select
    End Sub

    ''' <summary>
    ''' Events.NetworkRecovered is announced as CommunicationRecovered; every other handled value
    ''' raises the event of the same name.
    ''' </summary>
    Private Sub RaiseCommunicationEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.NetworkRecovered
                RaiseEvent CommunicationRecovered()
            Case Events.NetworkFailor
                RaiseEvent NetworkFailor(EventParam)
            Case Events.DisconnectRequestByUser
                RaiseEvent DisconnectRequestByUser()
            Case Events.ProtocolError
                RaiseEvent ProtocolError(EventParam)
            Case Events.ConnectionFailor                            ' Failor
                RaiseEvent ConnectionFailor(EventParam)
            Case Events.StopAllProcess                              ' Stop All Process
                RaiseEvent StopAllProcess()
        End Select
    End Sub
    Private Sub RaiseProgressBarEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.BlockReceived
                ' BlockNumber is Integer, so the Object payload is converted here; Nothing arrives
                ' as 0.
                RaiseEvent BlockReceived(EventParam)
            Case Events.DBBlockReceived
                RaiseEvent DBBlockReceived(EventParam)
            Case Events.UpdateProgressBar                                               ' Update Progressbar of number of Records
                RaiseEvent UpdateProgressBar(EventParam)
            Case Events.SetProgressBarMaxValue                                          ' Set progressbar Maximum value to Value
                ' The maximum is converted to Integer at this point, so an unconvertible payload
                ' throws here.
                RaiseEvent SetProgressBarMaxValue(EventParam)
            Case Events.FreezeRNPBytesReceiveEventHandler
                RaiseEvent FreezeRNPBytesReceiveEventHandler()
            Case Events.ResumeRNPBytesReceiveEventHandler
                RaiseEvent ResumeRNPBytesReceiveEventHandler()
            Case Events.DisplayBlocksBar                                                ' Display The Blocks bar
                RaiseEvent DisplayBlocksBar()
        End Select
    End Sub
    ''' <summary>
    ''' Only DoneRefreshingTable (28) has a case, and PauseRefreshing reaches it too; EventParam is
    ''' ignored because the event takes no argument.
    ''' </summary>
    Private Sub RaiseSettingTablesEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.DoneRefreshingTable
                RaiseEvent DoneRefreshingTable()
        End Select
    End Sub
    ''' <summary>
    ''' The cases appear in a different order from the enum, which has no effect because each case
    ''' is one distinct value. CollectStartTable and CollectUpdateTable land on TableCollectStart,
    ''' CollectTableUpdated on TableCollectDone, and CollectDone on HouseCollectDone.
    ''' </summary>
    Private Sub RaiseCollectEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.TableCollectDone                                ' Table is now doen collecting
                RaiseEvent TableCollectDone(EventParam)
            Case Events.TableCollectStart                               ' Starting collecting of a table
                RaiseEvent TableCollectStart(EventParam)
            Case Events.AbortCollectingProcess                          ' Abort Collectiong Process
                RaiseEvent AbortCollectingProcess()
            Case Events.CollectSaveToFileStart
                RaiseEvent CollectSaveToFileStart(EventParam)
            Case Events.CollectUploadToFTPStart                         ' Start uploading FTP file to server
                RaiseEvent CollectUploadToFTPStart(EventParam)
            Case Events.CollectUploadToFTPDone                         ' Done uploading FTP file to server
                RaiseEvent CollectUploadToFTPDone(EventParam)
            Case Events.CollectSaveToFileDone                                  ' Table saving to file is done
                RaiseEvent CollectSaveToFileDone(EventParam)
            Case Events.CollectProcessFinished                          ' Collect Process Finised
                RaiseEvent CollectProcessFinished()
            Case Events.HouseCollectDone                                     ' House Process done
                ' HouseID is Integer, so the payload is converted here, as for BlockReceived.
                RaiseEvent HouseCollectDone(EventParam)
            Case Events.CollectError                                    ' Collect error
                RaiseEvent CollectError(EventParam)
            Case Events.CollectSaveToDatabseStart                                  ' Table saving to Database is about to start
                RaiseEvent CollectSaveToDatabseStart()
            Case Events.CollectSaveToDatabseDone                                  ' Table saving to Database is Done
                RaiseEvent CollectSaveToDatabseDone()
            Case Events.FreezeCollectProgressbarUpdate                                  ' Freeze Collecting Progressbar update
                RaiseEvent FreezeCollectProgressbarUpdate()
            Case Events.ResumeCollectProgressbarUpdate                                  ' resume Collecting Progressbar update
                RaiseEvent ResumeCollectProgressbarUpdate()
            Case Events.DoneReadingHistoryTable
                RaiseEvent DoneReadingHistoryTable()
        End Select
    End Sub
    ''' <summary>
    ''' Each SaveLoad_ alias equals an SL_ member and is dispatched as that member; for example
    ''' SaveLoad_StartTableProcess is 50 and raises SL_StartReadTable(EventParam). In-process, abort
    ''' and resume values drop the payload because their events take none.
    ''' </summary>
    Private Sub RaiseSaveAndLoadEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.SL_ProcessStart                                  ' Process Start
                RaiseEvent SL_ProcessStart()
            Case Events.SL_DownloadDataFromControllerStart                      ' Start reading data from controller
                RaiseEvent SL_DownloadDataFromControllerStart(EventParam)
            Case Events.SL_StartReadTable                                ' Start reading a table from the controller
                RaiseEvent SL_StartReadTable(EventParam)
            Case Events.SL_ReadTableFromControllerIsInProccess            ' Reading table from the controller is in process
                RaiseEvent SL_ReadTableFromControllerIsInProccess()
            Case Events.SL_ReadTableDone                                  ' Reading table from controller is done
                RaiseEvent SL_ReadTableDone(EventParam)
            Case Events.SL_ReadTableFromControllerFailed                  ' Reading a table from controller failed
                RaiseEvent SL_ReadTableFromControllerFailed(EventParam)
            Case Events.SL_StartSaveTableDataToFile                    ' Start saving a table data to file
                RaiseEvent SL_StartSaveTableDataToFile(EventParam)
            Case Events.SL_SaveingToFileIsInProcess                     ' Saving data to file
                RaiseEvent SL_SaveingToFileIsInProcess()
            Case Events.SL_DownloadDataFromControllerEnd                   ' End of downloading data from contoller
                RaiseEvent SL_DownloadDataFromControllerEnd(EventParam)
            Case Events.SL_RequestAbortDownloadProcess                  ' Request to Abort Download process
                RaiseEvent SL_RequestAbortDownloadProcess()
            Case Events.SL_ResumeDownloadProcess
                RaiseEvent SL_ResumeDownloadProcess()
            Case Events.SL_AbortDownloadProcess               ' Abort Download process
                RaiseEvent SL_AbortDownloadProcess()
            Case Events.SL_UploadDataToControllerStart            ' Start uploading data to controller
                RaiseEvent SL_UploadDataToControllerStart(EventParam)
            Case Events.SL_StartReadTableDataFromFile            ' Read Table Data from file start
                RaiseEvent SL_StartReadTableDataFromFile(EventParam)
            Case Events.SL_ReadTableFromFileIsInProccess
                RaiseEvent SL_ReadTableFromFileIsInProccess()
            Case Events.SL_ReadTableFromFileDone
                RaiseEvent SL_ReadTableFromFileDone(EventParam)
            Case Events.SL_ReadTableFromFileFailed
                RaiseEvent SL_ReadTableFromFileFailed(EventParam)
            Case Events.SL_StartTransmitTableDataToContoller
                RaiseEvent SL_StartTransmitTableDataToContoller(EventParam)
            Case Events.SL_TransmitingDataToControllerIsInProcess
                RaiseEvent SL_TransmitingDataToControllerIsInProcess()
            Case Events.SL_TransmitingDataToControllerDone
                RaiseEvent SL_TransmitingDataToControllerDone(EventParam)
            Case Events.SL_TransmitingDataToControllerFailed
                RaiseEvent SL_TransmitingDataToControllerFailed(EventParam)
            Case Events.SL_UploadDataToControllerEnd
                RaiseEvent SL_UploadDataToControllerEnd(EventParam)
            Case Events.SL_RequestAbortUploadProcess
                RaiseEvent SL_RequestAbortUploadProcess()
            Case Events.SL_ResumeUploadProcess
                RaiseEvent SL_ResumeUploadProcess()
            Case Events.SL_AbortUploadProcess
                RaiseEvent SL_AbortUploadProcess()
            Case Events.SL_ProcessFinish               ' Process is finished
                RaiseEvent SL_ProcessFinish()
        End Select
    End Sub
    ''' <summary>
    ''' PingControllersStateFound, PingControllersStateNotFound and PingControllerProcessCompleted
    ''' equal 76, 77 and 78 and reach the matching cases here.
    ''' </summary>
    Private Sub RaisePingEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.PingOK
                RaiseEvent PingOK(EventParam)
            Case Events.PingFailed
                RaiseEvent PingFailed(EventParam)
            Case Events.PingToAllControllersFinished
                RaiseEvent PingToAllControllersFinished(EventParam)
        End Select
    End Sub
    ''' <summary>
    ''' LoadControllerStart and LoadControllerFailed convert the payload to Integer,
    ''' LoadControllerDoneOK converts it to ControllerInfo, and LoadControllersProcessDone ignores
    ''' it.
    ''' </summary>
    Private Sub RaiseLoadControllersEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.LoadControllerStart
                RaiseEvent LoadControllerStart(EventParam)
            Case Events.LoadControllerDoneOK
                RaiseEvent LoadControllerDoneOK(EventParam)
            Case Events.LoadControllerFailed
                RaiseEvent LoadControllerFailed(EventParam)
            Case Events.LoadControllersProcessDone
                RaiseEvent LoadControllersProcessDone()
        End Select
    End Sub

    ''' <summary>
    ''' Only ErrExcutingRequest (87) is routed here, and its payload is passed through as Object.
    ''' </summary>
    Private Sub RaiseRequestsEvents(ByVal RequestedEvent As Events, ByVal EventParam As Object)
        Select Case RequestedEvent
            Case Events.ErrExcutingRequest
                RaiseEvent ErrExcutingRequest(EventParam)
        End Select
    End Sub
End Class
