' Handles hot key read results by building or refreshing a hot key form's grid, and removes hot
' key entries when their forms close. It also steps through the houses one per call for alarm and
' siren checks, shows the alarm form, and keeps network failure and recovery flags. Further
' routines hide or show houses by their main screen column, wire the site's handlers to
' EventManagerObj, and act on expired countdowns addressed to "Site". Hot keys are found through
' FindHotKey as indexes into m_listHotKeys, and houses by walking the controllers_list linked
' list.
Imports System.Threading
Imports DalnoMex
Imports SolnoLio

Partial Class clsSite

#Region "Fields"

    ' COLLECT PROCESS ============================


    ' ALARM ======================================

    ' REMINDER ===================================

    ' MAIN SCREEN ================================

#End Region 'Fields

#Region "session_tasks"

#Region "Public_Session_Request_Functions"


#Region "hot_key_callback_functions"

    ''' <summary>
    ''' Runs after a hot key read succeeds. The grid's row count tells a first display from a
    ''' refresh. Each step sits in its own Try and logs under its own tag (AAA to HHH), so a failing
    ''' step does not stop the later ones. If the lookup fails, currHotKey stays Nothing, each later
    ''' step raises and is logged under its tag, and the final Refresh falls to the outer Catch.
    ''' </summary>
    Private Sub ReadHotKeyCompleteOK(ByVal HotKeyData() As Integer)
        Dim houseNum As Integer
        Dim hotKey As Integer
        Dim x As Integer
        Dim currHotKey As HotKeysContainer
        Try
            ' Stays True on refresh reads and is set False only on a first display; every later
            ' "Not openHotKeyForm" test picks the first-display work.
            Dim openHotKeyForm As Boolean = True
            Try
                ' Slot 0 holds the hot key number and slot 1 the house number; FindHotKey and the
                ' log lines take them in that order.
                hotKey = HotKeyData(0)
                houseNum = HotKeyData(1)
            Catch ex As Exception
                WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "AAA" & ex.ToString)
            End Try

            Try
                ' FindHotKey gives the index of the matching container in m_listHotKeys.
                x = Me.FindHotKey(hotKey, houseNum)
                currHotKey = Me.m_listHotKeys(x)
            Catch ex As Exception
                WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "BBB" & ex.ToString)
            End Try

            Try
                ' For example, on the first read the grid is empty, so its columns are built and
                ' the close handler is set; on the second read the grid has rows, so only the
                ' refresh is logged.
                If currHotKey.m_frmHotKeyForm.datagrid.RowCount = 0 Then
                    HideUserMessage()
                    WriteLoggerFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Info, 0, "First time displaying: " & hotKey & " for house " & houseNum)
                    ' Builds the table's rows and columns so the conversion further down has cells
                    ' to fill.
                    currHotKey.m_objHotKey.AddRowsAndColumnsToDatatable(currHotKey.m_frmHotKeyForm.dgTable)

                    openHotKeyForm = False

                    'be called from the Close User Event in frmHotKey
                    currHotKey.m_frmHotKeyForm.CloseFormHandler = AddressOf Me.HandleHotKeyFromClose
                Else
                    WriteLoggerFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Info, 0, "Refreshing Data for hotkey: " & hotKey & " for house " & houseNum)
                End If

            Catch ex As Exception
                WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "CCC" & ex.ToString)
            End Try
            'initialize the grid with format info
            Try
                ' First display only: binds the grid, sets its format and fonts, and hooks up the
                ' lower grid.
                If Not openHotKeyForm Then
                    currHotKey.m_frmHotKeyForm.datagrid.AllowUserToAddRows = False
                    currHotKey.m_frmHotKeyForm.datagrid.DataSource = currHotKey.m_frmHotKeyForm.dt
                    ' The grid hidden for the first read shows once bound: Mono makes a hidden bound
                    ' grid's columns anew when it shows, losing what PrepareGridForDisplay sets on them.
                    currHotKey.m_frmHotKeyForm.datagrid.Show()
                    currHotKey.m_frmHotKeyForm.datagrid.Refresh()
                    currHotKey.m_frmHotKeyForm.dgFormat.Reset()
                    currHotKey.m_frmHotKeyForm.dgFormat.Initialize(currHotKey.m_frmHotKeyForm.dt)
                    With config_set.font_set
                        ' The caption font name, size and style are each indexed by the current
                        ' connection type, the same index the caption colours use further down.
                        currHotKey.m_frmHotKeyForm.dgDisplay.Initialize(.TableCaption_FontName(config_set.comm_set.conn_type), .TableCaption_FontSize(config_set.comm_set.conn_type), .TableCaption_FontStyle(config_set.comm_set.conn_type))
                    End With

                    ' The lower grid update delegate is set only when the table asks for a down
                    ' grid; the matching ConfigureDownGrid call further down has the same test.
                    If currHotKey.m_objHotKey.ShowDownGrid Then
                        currHotKey.m_objHotKey.UpdateLowerGridMethod = AddressOf currHotKey.m_frmHotKeyForm.UpdateDownGrid
                    End If
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "DDD" & ex.ToString)
            End Try

            Try
                'convert the structure to the data table
                currHotKey.m_objHotKey.ConvertDataFromStructureToDataTable(currHotKey.m_frmHotKeyForm.dgTable)
            Catch ex As Exception
                WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "EEE" & ex.ToString)
            End Try
            ' On a first display the form is shown, and the layout, caption and down grid are set
            ' only when PrepareGridForDisplay returns True.
            If Not openHotKeyForm Then

                Try
                    currHotKey.m_frmHotKeyForm.Show()
                Catch ex As Exception
                    WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "FFF" & ex.ToString)
                End Try

                If currHotKey.m_objHotKey.PrepareGridForDisplay(currHotKey.m_frmHotKeyForm.dgDisplay) Then
                    Try
                        ' The layout is sized from the table's total rows and columns and depends
                        ' on whether column headers and the upper label are shown.
                        currHotKey.m_frmHotKeyForm.BuildFormLayout(currHotKey.m_objHotKey.TableTotalRows, currHotKey.m_objHotKey.TableTotalColumns, currHotKey.m_frmHotKeyForm.lblGridCaption.Text, currHotKey.m_objHotKey.ShowColumnsHeader, currHotKey.m_objHotKey.ShowUpLabel)
                    Catch ex As Exception
                        WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "GGG" & ex.ToString)
                    End Try

                    Try
                        ' Caption back and fore colours are picked by the current connection type,
                        ' like the fonts above.
                        currHotKey.m_frmHotKeyForm.dgDisplay.ConfigureTheGridCaption(currHotKey.m_frmHotKeyForm.MainGridCaptionLabelHeight, currHotKey.m_frmHotKeyForm.lblGridCaption.Text, config_set.AppColorsSettings.TableCaptionBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.TableCaptionForeColor(config_set.comm_set.conn_type))
                    Catch ex As Exception
                        WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Severe, 0, "HHH" & ex.ToString)
                    End Try

                    If currHotKey.m_objHotKey.ShowDownGrid Then
                        Call currHotKey.m_frmHotKeyForm.ConfigureDownGrid(currHotKey.m_objHotKey.DownGridProperties)
                    End If
                End If
            Else
                ' On a refresh, only a cPlatinumTable whose RePaint is True prepares the grid
                ' again; other tables rely on the converted data and the refresh below.
                If TypeOf (currHotKey.m_objHotKey) Is cPlatinumTable Then
                    If DirectCast(currHotKey.m_objHotKey, cPlatinumTable).RePaint Then
                        currHotKey.m_objHotKey.PrepareGridForDisplay(currHotKey.m_frmHotKeyForm.dgDisplay)
                    End If
                End If
            End If
            ' Runs on both paths and repaints the grid after the data changes.
            currHotKey.m_frmHotKeyForm.dgDisplay.TheDataGrid.Refresh()

        Catch ex As Exception
            WriteErrorToFile("clsSite", "ReadHotKeyCompleteOK", enumSeverityLevel.Warning, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs when a hot key read fails: it resets the main form's cursor and shows a message box.
    ''' Any exception is swallowed.
    ''' </summary>
    Private Sub ReadHotKeyCompleteFailed(ByVal HotKeyData() As Integer)
        Try
            g_frmMainForm.Cursor = Cursors.Default
            MsgBox("Failed To Read HotKey!!", MsgBoxStyle.OkOnly)
        Catch ex As Exception
            Return
        End Try
    End Sub

    ''' <summary>
    ''' Set as the form's close handler on first display. It shows a closing message (30 is passed
    ''' with the text), then asks every controller whose ControlNumber equals the house number to
    ''' drop the table. It returns the default False, since HotKeyExist is never assigned.
    ''' </summary>
    Private Function HandleHotKeyFromClose(ByVal HotKeyData() As Integer) As Boolean

        Dim HotKeyExist As Boolean

        UpdateUserMessage(Language("COMMON_MSG_Closing_Hotkey"), 30)
        WriteLoggerFile("clsSite", "CreateHotKey", enumSeverityLevel.Info, 0, "Close the form for Hot Key Number:" & HotKeyData(0) & " for house " & HotKeyData(1))

        Dim houseController As cController
        Dim link As LinkedListNode(Of cController) = controllers_list.First()


        'remove the hotkey table from the house
        Dim i As Integer = FindHotKey(HotKeyData(0), HotKeyData(1))
        Dim currHotKey As HotKeysContainer = Me.m_listHotKeys(i)
        ' The walk does not stop at the first match, so every controller with that number gets the
        ' remove call.
        While Not link Is Nothing
            If link.Value.ControlNumber = HotKeyData(1) Then
                houseController = link.Value

                ' The table is named to the controller by the hot key object's ToString text,
                ' together with the container's house ID and hot key number.
                houseController.RemoveHotKeyTable(currHotKey.m_objHotKey.ToString, currHotKey.m_intHotKeyHouseID, currHotKey.m_intHotKeyNumber)
            End If
            link = link.Next()
        End While

        Return HotKeyExist
    End Function

    ''' <summary>
    ''' Closes the hot key form, clears the container's form and table references and drops the
    ''' container from m_listHotKeys. Later FindHotKey calls then no longer find it. It returns the
    ''' default False.
    ''' </summary>
    Private Function HotKeyRemoved(ByVal HotKeyData() As Integer) As Boolean

        Dim HotKeyExist As Boolean

        HideUserMessage()
        WriteLoggerFile("clsSite", "CreateHotKey", enumSeverityLevel.Info, 0, "Close the form for Hot Key Number:" & HotKeyData(0) & " for house " & HotKeyData(1))

        Dim link As LinkedListNode(Of cController) = controllers_list.First()

        'remove the hotkey table from the house
        Dim i As Integer = FindHotKey(HotKeyData(0), HotKeyData(1))
        Dim currHotKey As HotKeysContainer = Me.m_listHotKeys(i)
        currHotKey.m_frmHotKeyForm.Close()
        currHotKey.m_frmHotKeyForm = Nothing

        currHotKey.m_objHotKey = Nothing

        ' RemoveAt shifts every later entry down one place, so any index taken from FindHotKey
        ' before this call is stale afterwards.
        m_listHotKeys.RemoveAt(i)

        Return HotKeyExist
    End Function

#End Region 'hot_key_callback_functions

#Region "alarm_retrieval_from_houses"

    ''' <summary>
    ''' Checks one house's alarm state to drive the network alarm countdown and the siren sound. It
    ''' then moves the shared house cursor one node on, wrapping to the list head. A Nothing
    ''' controller returns at once, before the cursor is touched.
    ''' </summary>
    Private Sub AlarmSiranCheck(ByVal controller As cController)
        If controller Is Nothing Then
            Exit Sub
        End If

        Try
            Try
                ' The cursor starts at the head of controllers_list the first time, or whenever it
                ' has been cleared.
                If Me.m_linkListNodeNextHouseForAlaramRead Is Nothing Then
                    Me.m_linkListNodeNextHouseForAlaramRead = Me.controllers_list.First
                End If
                If controller Is Nothing Then
                    controller = Me.m_linkListNodeNextHouseForAlaramRead.Value
                End If
                ' A house that still needs validation stops any sound and returns, and this return
                ' also skips the cursor advance at the end.
                If controller.ControllerNeedToValidate Then
                    My.Computer.Audio.Stop()
                    Return
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "AlarmCheck A", enumSeverityLevel.Warning, 0, ex.ToString)
            End Try

            Try
                ' Any status other than NONE_CTR_ALARM starts the NETWORK_ALARM countdown with
                ' parameters False, True.
                If controller.GeneralAlarmStatus <> Alarm_Status.NONE_CTR_ALARM Then
                    Call ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.NETWORK_ALARM, 1, New List(Of Object)({False, True}))
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "AlarmCheck B", enumSeverityLevel.Warning, 0, ex.ToString)
            End Try

            Try
                If config_set.global_set.ActiveSiren Then
                    ' With the siren active, a second NETWORK_ALARM countdown starts with True,
                    ' True, so a house in alarm can start two countdowns in one call.
                    Call ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.NETWORK_ALARM, 1, New List(Of Object)({True, True}))

                    If controller.GeneralAlarmStatus = Alarm_Status.UNACKNOWLEDGE_CTR_ALARM Then
                        ' The wav file loops in the background only while the alarm is
                        ' unacknowledged; every other status stops playback.
                        My.Computer.Audio.Play(SkinFolder & "CommonAudio\complete.wav", AudioPlayMode.BackgroundLoop)
                    Else
                        My.Computer.Audio.Stop()

                    End If


                Else
                    ' With the siren off, sound stops and the countdown starts with True, False.
                    My.Computer.Audio.Stop()
                    Call ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.NETWORK_ALARM, 1, New List(Of Object)({True, False}))
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "AlarmCheck D", enumSeverityLevel.Warning, 0, ex.ToString)
            End Try

            ' The cursor moves independently of the controller passed in. With houses A, B, C and
            ' the cursor on C, Next is Nothing, so the cursor returns to A.
            If Me.m_linkListNodeNextHouseForAlaramRead.Next IsNot Nothing Then
                Me.m_linkListNodeNextHouseForAlaramRead = Me.m_linkListNodeNextHouseForAlaramRead.Next
            Else
                Me.m_linkListNodeNextHouseForAlaramRead = Me.controllers_list.First
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "AlarmCheck", enumSeverityLevel.Warning, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Registered for the ShowAlarm event. It only sets the flag under a lock on the site object;
    ''' ShowAlarms clears the flag later without taking that lock.
    ''' </summary>
    Public Sub SetAlarmShow()
        SyncLock Me
            Me.m_boolShowAlarm = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Does nothing until the first load session is done. A disposed alarm form is replaced by a
    ''' new one before use. Calls from another thread re-enter this same method through Invoke on
    ''' the form's thread.
    ''' </summary>
    Public Sub ShowAlarms()

        If Me.DoneFirstLoadSession = False Then
            Return
        End If
        If m_frmAlarm.IsDisposed Then
            m_frmAlarm = New frmAlarmComm

        End If

        If m_frmAlarm.InvokeRequired Then
            Try
                ' A failed Invoke is dropped silently, without logging.
                m_frmAlarm.Invoke(New ShowAlarmsDelegate(AddressOf ShowAlarms))
            Catch ex As Exception
                Return
            End Try
        Else
            Try
                m_boolShowAlarm = False
                ' An already open form is initialised again before it is shown and restored to
                ' normal size.
                If m_frmAlarm.is_open Then m_frmAlarm.Init_Form()
                m_frmAlarm.Show()
                m_frmAlarm.WindowState = FormWindowState.Normal
                m_frmAlarm.dgvAlarms.Refresh()

                ' If the form is open while the main form's alarm button is disabled (see
                ' AlarmOff), the form is closed right after it is shown.
                If m_frmAlarm.is_open And Not g_frmMainForm.btnAlarm.Enabled Then
                    m_frmAlarm.Close()
                End If
            Catch ex As Exception
                WriteErrorToFile("clsSite", "ShowAlarams", enumSeverityLevel.Warning, 0, ex.ToString)
            End Try
        End If

    End Sub

    Public Sub AlarmOff()
        g_frmMainForm.btnAlarm.Enabled = False
    End Sub

#End Region 'alarm_retrieval_from_houses

#Region "network_functions"

    ''' <summary>
    ''' Sets the network error flag and records the current local time as the moment of
    ''' disconnection.
    ''' </summary>
    Private Sub HandleNetworkFailure()

        WriteLoggerFile("clsSite", "HandleNetworkFailure", enumSeverityLevel.Warning, 0, vbCrLf & "==============================" & vbCrLf & "        NETWORK ERROR         " & vbCrLf & "==============================")

        Me.m_boolNetworkError = True
        Me.m_objNetworkDisconnectedTime = New Date(Now.Ticks)


    End Sub

    Public Sub HandleNetworkRecovered()

        WriteLoggerFile("clsSite", "HandleNetworkRecovered", enumSeverityLevel.Warning, 0, vbCrLf & "==============================" & vbCrLf & "        NETWORK RECOVER       " & vbCrLf & "==============================")

        ' Recovery clears the error flag and sets the recovered flag; the recorded disconnect time
        ' is left unchanged.
        Me.m_boolNetworkError = False
        Me.m_boolNetworkRecovered = True

    End Sub
#End Region

#Region "house_functions"
    ''' <summary>
    ''' Marks hidden the first house whose main screen column index matches and stops there; if no
    ''' column matches, nothing changes. ShowController below is the mirror and clears IsHidden.
    ''' </summary>
    Public Sub HideController(ByVal ControllerCulomnInMainScreen As Byte)
        Dim linkList As LinkedListNode(Of cController) = Me.controllers_list.First()
        Dim houseController As cController
        While linkList IsNot Nothing
            houseController = linkList.Value
            If houseController.ColumnIndexInMainScreenGrid = ControllerCulomnInMainScreen Then
                houseController.IsHidden = True
                Return
            End If
            linkList = linkList.Next
        End While

    End Sub
    Public Sub ShowController(ByVal ControllerCulomnInMainScreen As Byte)
        Dim linkList As LinkedListNode(Of cController) = Me.controllers_list.First()
        Dim houseController As cController
        While linkList IsNot Nothing
            houseController = linkList.Value
            If houseController.ColumnIndexInMainScreenGrid = ControllerCulomnInMainScreen Then
                houseController.IsHidden = False
                Return
            End If
            linkList = linkList.Next
        End While

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Starts ThreadSub on a new background thread and keeps only the newest thread in m_objThread,
    ''' without waiting for the previous one. Being a background thread, it does not keep the
    ''' process alive at exit.
    ''' </summary>
    Private Sub RunThread(ByVal ThreadSub As ThreadStart)
        Me.m_objThread = Nothing
        Me.m_objThread = New Threading.Thread(ThreadSub)
        Me.m_objThread.IsBackground = True
        Me.m_objThread.Start()
    End Sub

#Region "events_part"

    ''' <summary>
    ''' Wires all site handlers to EventManagerObj, starting with the collect handlers. AddHandler
    ''' adds again on every call, so running this twice would make each handler fire twice.
    ''' </summary>
    Private Sub RegisterForEvents()

        Me.RegisterForCollectEvents()

        AddHandler EventManagerObj.RequestToDisconnect, AddressOf HandleRequestToDisconnect

        AddHandler EventManagerObj.ApplicationEndRequest, AddressOf HandleApplicationEndRequest

        AddHandler EventManagerObj.PingToAllControllersFinished, AddressOf PingToAllControllersFinishedEventHandler

        AddHandler EventManagerObj.ProtocolError, AddressOf HandleProtocolErrorEvent

        ' The ShowAlarm event only sets a flag; the form itself is shown through ShowAlarms, for
        ' example when the SHOW_ALARM countdown expires.
        AddHandler EventManagerObj.ShowAlarm, AddressOf SetAlarmShow

        AddHandler EventManagerObj.CountdownTimerExpire, AddressOf CountdownTimerExpireHandler

        AddHandler EventManagerObj.ConnectionFailor, AddressOf HandleCommunicationErrors


        AddHandler EventManagerObj.SL_ProcessStart, AddressOf SaveLoadSettingsProcessStart
        AddHandler EventManagerObj.SL_ProcessFinish, AddressOf SaveLoadSettingsProcessEnd

        AddHandler EventManagerObj.StopHousesScan, AddressOf HandleRequestToStopSearch

        AddHandler EventManagerObj.DoneReadingHistoryTable, AddressOf HandleDoneReadingHistoryTable

        AddHandler EventManagerObj.NetworkFailor, AddressOf HandleNetworkFailure
        AddHandler EventManagerObj.NetworkRecovered, AddressOf HandleNetworkRecovered
    End Sub

    Private Sub RegisterForCollectEvents()
        AddHandler EventManagerObj.AbortCollectingProcess, AddressOf HandleAbortCollectingRequest

        AddHandler EventManagerObj.TableCollectStart, AddressOf StartTableCollect

        AddHandler EventManagerObj.TableCollectDone, AddressOf TableCollectDone

        AddHandler EventManagerObj.CollectSaveToFileStart, AddressOf CollectSaveToFileStart

        AddHandler EventManagerObj.CollectSaveToFileDone, AddressOf CollectSaveToFileDone

        AddHandler EventManagerObj.HouseCollectDone, AddressOf HouseCollectDone

        AddHandler EventManagerObj.CollectUploadToFTPStart, AddressOf HandleCollectUploadToFTPStartEvent

        AddHandler EventManagerObj.CollectUploadToFTPDone, AddressOf HandleCollectUploadToFTPDone

        AddHandler EventManagerObj.CollectProcessFinished, AddressOf CollectProcessDoneEventHandler

        AddHandler EventManagerObj.CollectError, AddressOf CollectErrorHandler

    End Sub


#Region "timer_expire_handler"

    ''' <summary>
    ''' CountdownEventDef is an Object, so its members are resolved late at run time. Events whose
    ''' EventClient is not "Site" are ignored. Each case runs its action and clears its matching
    ''' m_bool flag, and the event object is disposed only when no exception occurs.
    ''' </summary>
    Private Sub CountdownTimerExpireHandler(ByVal CountdownEventDef As Object)

        Dim txt_add As String = ""

        If CountdownEventDef.EventClient <> "Site" Then Return

        Try
            Select Case CountdownEventDef.enumCountdownTarget
                Case CountdownEventsID.START_COLLECT
                    Me.m_boolAutoCollectCountdownStart = False
                    ' A collect starts only in COLLECT_IDLE; otherwise the skip is logged. When a
                    ' remote collect is in process, the start log line gets the sensors upload
                    ' suffix.
                    If Me.m_enumCollectState = CollectStates.COLLECT_IDLE Then
                        If Me.m_boolRemoteCollectInProcess = True Then
                            txt_add = " FOR SENSORS UPLOAD"
                        End If
                        WriteLoggerFile("clsSite", "", enumSeverityLevel.Info, 0, "AUTO COLLECT STARTED" & txt_add, 0, True, True, "", False, True)
                        Me.m_boolAutoCollectRunning = True
                        Me.StartCollectProcess()

                    Else
                        WriteLoggerFile("clsSite", "", enumSeverityLevel.Info, 0, "AUTO COLLECT START SKIP DUE TO COLLECT SESSION IS ALREADY IN PROCESS", 0, True, True, "", False, True)
                    End If

                Case CountdownEventsID.UPDATE_MESSAGE_BOARD
                    UpdateMainScreenMessage("")

                Case CountdownEventsID.SHOW_ALARM
                    Me.ShowAlarms()
                    ' This flag is cleared after ShowAlarms returns, so an exception inside
                    ' ShowAlarms leaves it set.
                    Me.m_boolStartAlarmCountdown = False

                Case CountdownEventsID.ALARM_OFF
                    Me.AlarmOff()

                Case CountdownEventsID.START_REMINDER
                    Me.ShowReminder(CountdownEventDef.EventParameters(0))
                    Me.m_boolStartReminderCountdown = False

                Case CountdownEventsID.LOAD_MANIN_SCREEN
                    Call LoadMainScreen()
                    Me.m_boolMainScreenLoadCountdown = False

                Case CountdownEventsID.UPDATE_MAIN_SCREEN_GRID
                    ' This flag is cleared before the update runs; if the update throws, the Catch
                    ' sets it back to True.
                    Me.m_boolStartMainScreenUpdateCountdown = False
                    Call UpdateMainScreenGrid()

                Case CountdownEventsID.COLLECT_ALARMS_AT_THE_SAME_LUCKBOX_WITH_POWER_PROBLEM
                    ' Sets DoNotDisplayCommMessage before collecting silo events for the first
                    ' event parameter, and it is not reset here.
                    DoNotDisplayCommMessage = True
                    CollectSiloEvents(CountdownEventDef.EventParameters(0))

            End Select
            DisposeObject(CountdownEventDef)
        Catch ex As Exception
            WriteErrorToFile("clsSite", "CountdownTimerExpireHandler", enumSeverityLevel.Warning, 0, ex.ToString)
            ' Whichever case failed, the main screen update flag is set back to True.
            Me.m_boolStartMainScreenUpdateCountdown = True
        End Try
    End Sub

#End Region

#End Region

#End Region


    ''' <summary>
    ''' Copies only the top-level files from the old farm's history folder into the new one and
    ''' overwrites files that share a name. Subfolders are not copied, and the old folder is left in
    ''' place.
    ''' </summary>
    Public Sub ChangeFarmName(ByVal OldFarmName As String)
        Try
            ' The site takes the new name that the settings hold. Creating a folder that already
            ' exists raises no error.
            Me.m_strFarmName = config_set.global_set(config_set.comm_set.conn_type)
            My.Computer.FileSystem.CreateDirectory(HistoryFolder & Me.m_strFarmName)
            If System.IO.Directory.Exists(HistoryFolder & OldFarmName) Then
                For Each strFileName As String In My.Computer.FileSystem.GetFiles(HistoryFolder & OldFarmName, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
                    Dim objFI As New System.IO.FileInfo(strFileName)
                    My.Computer.FileSystem.CopyFile(strFileName, HistoryFolder & Me.m_strFarmName & "\" & objFI.Name, True)
                Next
            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "ChangeFarmName", enumSeverityLevel.Warning, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a message and colour on the status bar by starting the UPDATE_STATUS_BAR countdown on
    ''' "Main", for DisplayTime (default 1). Nothing happens while m_boolConnectionShutdown is True.
    ''' </summary>
    Public Sub UpdateStatusBar(ByVal msg As String, ByVal _color As System.Drawing.Color, Optional ByVal DisplayTime As Int32 = 1)

        If Not m_boolConnectionShutdown Then
            Call ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.UPDATE_STATUS_BAR, DisplayTime, New List(Of Object)({msg, _color}))
        End If
    End Sub

End Class
