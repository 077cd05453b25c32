' Ends a site's manual or automatic collect, runs a Send To of the focused house's table to other
' houses, and creates per-house hot key windows. DoneCollectAllHousesInList takes the next house
' number off the shared collect list and sets up its controller. CollectProcessDone stops the
' collect task, resets the flags and forms, and sets the site idle. SendTo fills a House/Result
' table on a worker thread that ShowSendTo and SendTo_Finish display on the form's thread. Hot
' keys are kept in a list of structures keyed by hot key number and house ID, so each house holds
' at most one of each.
Option Explicit On

Imports DalnoMex
Imports DalnoMex.Utilities

Partial Friend Class clsSite
    '  Site Collect - New Table Layout code 
#Region "Manual Site Collect"

    Public WithEvents Controller As cController
    ''' <summary>
    ''' Returns True when nothing more can be collected: the list is Nothing, the list is empty, or
    ''' an exception occurred. Returns False after the head house has been set as
    ''' m_objHouseInCollect and removed, or when the head has no controller. In that case the head
    ''' is dropped and the ByRef flag is set so the caller tries again. Example: with list {3, 5}
    ''' and no node for 3, the first call removes 3 and returns False with the flag True; the next
    ''' call sets up house 5.
    ''' </summary>
    Private Function DoneCollectAllHousesInList(ByRef KeepSearchForNextHouse As Boolean) As Boolean

        Dim strFunctionName As String = "DoneCollectAllHousesInList"

        ' Cleared first so every return path except the skip path reports False to the caller.
        KeepSearchForNextHouse = False

        If m_listIntHousesNumberToCollect Is Nothing Then

            WriteErrorToFile("clsSite", strFunctionName, ERROR_RETURN_CODES.NONE, 0, "Houses list is not referenced", 0, False, "", False)
            Return True

        End If

        If m_listIntHousesNumberToCollect.Count = 0 Then

            WriteLoggerFile("clsSite", strFunctionName, ERROR_RETURN_CODES.NONE, 0, "Houses list is empty", 0, True, False, "", False, False)
            Return True

        End If

        Try


            ' Reading Item(0) here is safe only because the Nothing and empty checks above have
            ' already returned.
            If Me.KeepSearchForNextHouse() Then
                WriteErrorToFile("clsSite", strFunctionName, ERROR_RETURN_CODES.NONE, 0, "No match controller object found for house number: " & m_listIntHousesNumberToCollect.Item(0).ToString & " - Removed it from collect list", 0, False, "", False)
                KeepSearchForNextHouse = True
                m_listIntHousesNumberToCollect.RemoveAt(0)
                Return False
            Else
                m_objHouseInCollect = Me.Node(m_listIntHousesNumberToCollect.Item(0)).Value
            End If

            WriteLoggerFile("clsSite", strFunctionName, ERROR_RETURN_CODES.NONE, 0, "Set Next controller for collect (Controller ID: " & m_objHouseInCollect.ControlNumber.ToString & ")", 0, config_set.DebugSet.LogUploadProcess, False, "", False, False)

            ' The controller learns whether this collect feeds the sensor database upload, taken
            ' from the remote collect flag.
            m_objHouseInCollect.ForSensorDBUpload = m_boolRemoteCollectInProcess

            ' Every house in the run is handed the same collect manager object.
            m_objHouseInCollect.SetCollectManagerObject(m_objCollect)

            ' The inner Try lets a failed form update be logged without stopping the house from
            ' being selected.
            Try
                Call UpdateCollectForm(CollectFormUpdateControls.HouseNumber, m_objHouseInCollect.NameItem)
                Call UpdateCollectForm(CollectFormUpdateControls.SaveFile, "")
            Catch ex As Exception
                WriteErrorToFile("clsSite", strFunctionName, ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
            End Try

            ' The head is removed only after setup succeeds. If the outer Try throws before this
            ' line, the house stays in the list and True ends the run.
            Call m_listIntHousesNumberToCollect.RemoveAt(0)

        Catch ex As Exception
            WriteErrorToFile("clsSite", strFunctionName, ERROR_RETURN_CODES.NONE, 0, "When try to retrieve the NEXT controller for collect: " & vbNewLine & ex.ToString, 0, False, "", False)
            Return True
        End Try

        Return False

    End Function
    ''' <summary>
    ''' Precondition: the house list is non-empty, because only Item(0) is checked. True means the
    ''' head house number has no node, or its node holds no controller.
    ''' </summary>
    Private Function KeepSearchForNextHouse() As Boolean
        If Me.Node(m_listIntHousesNumberToCollect.Item(0)) Is Nothing Then
            Return True
        End If

        If Me.Node(m_listIntHousesNumberToCollect.Item(0)).Value Is Nothing Then
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' Refreshes one control of the manual collect form. Remote, aborted and auto collects leave
    ''' the form untouched. The value arrives as Object and is compared late-bound, so a value that
    ''' cannot be compared with the bar maximum throws and is logged by the Catch.
    ''' </summary>
    Private Sub UpdateCollectForm(ByVal ObjToUpdate As CollectFormUpdateControls, ByVal value As Object)

        'Some controls of the Collect Form must be updated only for Manual Collect process


        If m_boolRemoteCollectInProcess Then Exit Sub
        If m_boolAbortCollectingProcess Then Exit Sub
        If m_boolAutoCollectRunning Then Exit Sub


        ' The form may already be closed when a worker thread reports progress. In that case the
        ' call does nothing.
        If m_frmCollect Is Nothing Then Exit Sub
        If m_frmCollect.IsDisposed Then Exit Sub

        ' Off the UI thread, the call re-enters itself on the form's thread with the same
        ' arguments and then returns.
        If m_frmCollect.InvokeRequired Then
            m_frmCollect.Invoke(New UpdateCollectFormDelegate(AddressOf UpdateCollectForm), ObjToUpdate, value)
        Else
            Try
                Select Case ObjToUpdate
                    Case CollectFormUpdateControls.FilesProgressBar
                        ' A value of 0 hides the bar instead of setting it, ready for the next
                        ' collect.
                        If value = 0 Then
                            'Make the prograss bar hidden for the next collecting process
                            m_frmCollect.prgBarFiles.Visible = False
                        Else
                            'Show the prograss bar for the collect process
                            m_frmCollect.prgBarFiles.Visible = True
                            ' Out-of-range values are clamped, for example 150 against a Maximum
                            ' of 100 becomes 100. Without the clamp, setting Value would throw.
                            If value > m_frmCollect.prgBarFiles.Maximum Then value = m_frmCollect.prgBarFiles.Maximum
                            If IsNumeric(value) Then m_frmCollect.prgBarFiles.Value = value
                        End If

                    Case CollectFormUpdateControls.HouseNumber
                        ' Progress restarts only when the house label actually changes. Repeating
                        ' the same house keeps its bar and the running counter.
                        If m_frmCollect.lblHouseNum.Text <> value Then
                            m_frmCollect.prgPlusHouse.Value = 0
                            m_intCollectProgressBarValue = 0
                        End If
                        m_frmCollect.lblHouseNum.Text = value

                    Case CollectFormUpdateControls.HouseProgressBar
                        If value > m_frmCollect.prgPlusHouse.Maximum Then value = m_frmCollect.prgPlusHouse.Maximum
                        If IsNumeric(value) Then m_frmCollect.prgPlusHouse.Value = value


                    Case CollectFormUpdateControls.TableProgressBar
                        If value > m_frmCollect.prgTable.Maximum Then value = m_frmCollect.prgTable.Maximum
                        If IsNumeric(value) Then m_frmCollect.prgTable.Value = value
                    Case CollectFormUpdateControls.LblTableProgressBar
                        m_frmCollect.lblProgressBar.Text = value

                    Case CollectFormUpdateControls.TableName
                        m_frmCollect.txtTableName.Text = value
                    Case CollectFormUpdateControls.SaveFile
                        m_frmCollect.lblFiles.Text = value
                End Select
            Catch ex As Exception
                WriteErrorToFile("clsSite", "UpdateCollectForm", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Stopping the task and resuming download settings happens on every path. The method then ends
    ''' the run one of two ways. An auto or remote collect gets a message, a countdown and cleared
    ''' flags. A manual collect gets the form result handling. Both paths end with the site set idle
    ''' and the main screen refreshed.
    ''' </summary>
    Private Sub CollectProcessDone()

        'Stop The Task
        Try
            WriteLoggerFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, "Stop The Task", 0, True, False, "", False, False)
            Call StopCollectTask()
            g_objSensorsDBManager.ResumeDownloadSetting()
        Catch ex As Exception
            WriteErrorToFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, "When Stop the Task: " & vbNewLine & ex.ToString, 0, False, "", False)
        End Try

        If m_boolAutoCollectRunning OrElse m_boolRemoteCollectInProcess Then
            WriteLoggerFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, "Rest Auto Collect Flags", 0, True, False, "", False, False)
            If m_boolAutoCollectRunning Then
                WriteLoggerFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, "Rest Auto Collect Flags And Messages", 0, True, False, "", False, False)

                ' The message depends on the remote flag: a remote run gets the "for upload"
                ' variant, a local auto run gets the plain one.
                If (Not m_boolRemoteCollectInProcess) Then UpdateMainScreenMessage(Language.Item("COMMON_AutoCollectFinishedAt") & Now.ToLongTimeString, False, 10, -1, True)
                If m_boolRemoteCollectInProcess Then UpdateMainScreenMessage(Language.Item("COMMON_AutoCollectForUploadFinishedAt") & Now.ToLongTimeString, False, 10, -1, True)

                ' The pause after an auto collect (AutoCollectInterval, 60) starts here; the next
                ' auto collect waits for its time. The flags below are cleared only when an auto
                ' collect was running.
                ApplicationTimersClassObj.StartCoundown("Site", CountdownEventsID.AutoCollectInterval, 60, Nothing)

                m_boolAutoCollectRunning = False
                m_boolRemoteCollectInProcess = False
                m_boolAutoCollectCountdownStart = False
            End If
        Else
            WriteLoggerFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, "Rest Manual Collect Form & Flags And Messages", 0, True, False, "", False, False)
            ' Off the UI thread this whole method runs again on the form's thread, which ends the
            ' collect there (idle, main screen update, DisposeObject). This call then ends too: the
            ' Collect button is enabled by then, and a collect started from it must not be set idle
            ' or disposed here. If the form is already disposed, Exit Sub skips the main screen
            ' update entirely.
            If m_frmCollect.InvokeRequired Then
                Try
                    If m_frmCollect.IsDisposed Then Exit Sub
                    m_frmCollect.Invoke(New CollectProcessFinishedDelegate(AddressOf CollectProcessDone))
                    Exit Sub
                Catch ex As Exception
                    WriteErrorToFile("clsSite", "CollectProcessDone when try to invoke", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
                End Try
            Else
                Try
                    WriteLoggerFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, "call frmCollect.CollectProcessDone", 0, True, False, "", False, False)

                    ' The form's own end handling runs before the collect object is checked for
                    ' errors or a finished state.
                    m_frmCollect.CollectProcessDone()

                    'Close collect from process and show error screen if needed
                    If m_objCollect IsNot Nothing Then
                        ' A collect that reports errors closes the form, opens the error list, and
                        ' disposes the collect object.
                        If m_objCollect.ErrorExist And m_objCollect IsNot Nothing Then
                            m_frmCollect.Close()
                            Call ShowCollectErrorScreen()
                            DisposeObject(m_objCollect)
                        End If
                    End If

                    If m_objCollect IsNot Nothing Then
                        If m_enumCollectState = CollectStates.COLLECT_FINISHED Then
                            ' The completion message box appears only for a finished collect that
                            ' was neither automatic nor aborted. The form is then closed in both
                            ' cases.
                            If Not m_boolAutoCollectRunning And Not m_boolAbortCollectingProcess Then MessageBox.Show(CStr(Language.Item("COMMON_Message3")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            m_frmCollect.Close()
                        End If
                    End If

                    Call DisposeObject(m_objCollect)


                Catch ex As Exception
                    WriteErrorToFile("clsSite", "CollectProcessDone", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
                End Try
            End If
        End If

        ' The collect has ended and its result is shown: the site is idle again, so the Collect
        ' button (after the Setting view too) and the auto collect start a collect again.
        Call _COLLECT_STATE_IDLE()
        ' Runs after the idle state is set, so the main screen buttons are re-enabled for the idle
        ' site.
        Call HandleMainScreenCollectUpdate()

        Call DisposeObject(m_objCollect)

    End Sub
    ''' <summary>
    ''' Rebuilds m_dtCollectErrors through InitCollectErrorTable, adding one row per collect error.
    ''' Rows are numbered from 1, and the message cell joins the error description with the table
    ''' text. Example: two errors give rows 1 and 2. Column names come from the language table, so
    ''' they must match the names InitCollectErrorTable creates. Requires m_objCollect to be set.
    ''' </summary>
    Private Sub GetCollectError()

        Dim objError As DalnoMex.HistoryErrorObject
        objError = New DalnoMex.HistoryErrorObject
        Dim Drow As DataRow

        ' With no errors, m_dtCollectErrors is left as it is.
        If m_objCollect.Errors.Count > 0 Then
            Dim i As Integer
            Call InitCollectErrorTable()

            For i = 0 To m_objCollect.Errors.Count - 1
                objError = Nothing
                objError = m_objCollect.Errors.Item(i)
                Drow = m_dtCollectErrors.NewRow()
                Drow.Item(Language.Item("COMMON_Num")) = i + 1
                Drow.Item(Language.Item("COMMON_House")) = objError.HouseName
                Drow.Item(Language.Item("COMMON_Massage")) = objError.ErrorDescription & objError.Table
                m_dtCollectErrors.Rows.Add(Drow)
            Next i
        Else
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' With ShowScreen False, only the error list is rebuilt, as HandleMainScreenCollectUpdate
    ''' does. With no collect object, the screen shows whatever list was built last.
    ''' </summary>
    Public Sub ShowCollectErrorScreen(Optional ByVal ShowScreen As Boolean = True)

        Try
            ' Built from this collect's errors while it is set (for the Collect Errors button, before
            ' the collect is disposed, where the screen is not shown); the field then goes back to the
            ' Send To's House/Result table (or Nothing), so neither window shows the other's rows.
            If m_objCollect IsNot Nothing Then
                Dim dtSendToResults As DataTable = m_dtCollectErrors
                Call GetCollectError()
                m_dtCollectErrorsList = m_dtCollectErrors
                m_dtCollectErrors = dtSendToResults
            End If
            If Not ShowScreen Then Exit Sub
            ' The errors form's default instance is reused, so repeated calls rebind the same
            ' grid.
            frmNewCollect_Errors.DefInstance.dgvErrorsList.DataSource = m_dtCollectErrorsList
            frmNewCollect_Errors.DefInstance.Show()
        Catch ex As Exception
            WriteErrorToFile("clsSite", "ShowCollectErrorScreen", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Marshals itself onto the main form's thread. Collect and History are re-enabled only in main
    ''' screen mode. When the collect reported errors, the Collect Errors button is shown and its
    ''' list prepared.
    ''' </summary>
    Private Sub HandleMainScreenCollectUpdate()

        Try
            If g_frmMainForm.InvokeRequired Then
                g_frmMainForm.Invoke(New HandleMainScreenUpdateCollectDelegate(AddressOf HandleMainScreenCollectUpdate))
            Else
                Try
                    'Making sure we update the main screen only in meain screen mode
                    If m_enumMainScreenORTableSettingMode = SystemGeneralState.MAIN_SCREEN Then
                        g_frmMainForm.btnCollect.Enabled = True
                        g_frmMainForm.btnHistoryBrowse.Enabled = True

                    End If
                    If (m_objCollect IsNot Nothing) Then
                        If m_objCollect.ErrorExist Then
                            g_frmMainForm.btnCollectErrors.Visible = True
                            g_frmMainForm.btnCollectErrors.Enabled = True
                            Call ShowCollectErrorScreen(False)
                        End If
                    End If
                Catch ex As Exception
                    WriteErrorToFile("clsSite", "HandleMainScreenCollectUpdate", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
                End Try
                ' Outside the inner Try, so download and upload are re-enabled in any mode even
                ' when the block above throws.
                g_frmMainForm.btnDownloadSettings.Enabled = True
                g_frmMainForm.btnUploadSettings.Enabled = True

            End If
        Catch ex As Exception
            WriteErrorToFile("clsSite", "HandleMainScreenCollectUpdate", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
    ''' <summary>
    ''' Cancels the running collect task and blocks until it ends. Wait throws when the task ends
    ''' canceled or faulted; the exception is logged, and the fields are still cleared.
    ''' </summary>
    Private Sub StopCollectTask()
        Dim boolTaskCompleted As Boolean

        boolTaskCompleted = False

        If m_objCollectTask IsNot Nothing Then

            Try
                ' Using disposes the token source at the end of the block, even when Wait throws.
                Using m_objCollectTaskCancelToken
                    Call m_objCollectTaskCancelToken.Cancel()
                    Call m_objCollectTask.Wait()
                    boolTaskCompleted = True
                End Using
            Catch ex As Exception
                WriteErrorToFile("clsSite", "StopCollectTask", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
            End Try
            m_objCollectTaskCancelToken = Nothing
            m_objCollectTask = Nothing
            ' Set whenever a task existed, whether or not Wait finished cleanly.
            m_boolCollectTaskCanceled = True

        End If

    End Sub
#End Region
    ''' <summary>
    ''' Shows or refreshes the Send To form with the current House/Result table. A disposed form is
    ''' replaced by a new instance before it is shown.
    ''' </summary>
    Public Sub ShowSendTo()
        If m_frmSendToAll.InvokeRequired Then
            ' A form closed during a send (its window gone) stays closed: the send stops before
            ' the next house.
            If Not m_frmSendToAll.kill_form Then Call m_frmSendToAll.Invoke(New ShowAlarmsDelegate(AddressOf ShowSendTo))
        Else
            Try

                ' Cleared on every refresh before the form is shown.
                m_frmSendToAll._TableToSend = Nothing

                If m_frmSendToAll.IsDisposed Then
                    m_frmSendToAll = New frmNewSendTo
                End If

                m_frmSendToAll.Show()
                'Make sure we show only one instance of table setting form
                If m_frmSendToAll.Visible Then
                    ' An already visible but minimized form is restored instead of opening a
                    ' second one.
                    If m_frmSendToAll.WindowState = FormWindowState.Minimized Then
                        m_frmSendToAll.WindowState = FormWindowState.Normal
                    End If
                Else
                    m_frmSendToAll.Show()
                End If
                m_frmSendToAll.TopLevel = True
                m_frmSendToAll.Focus()
                ' The table passed here is the one SendTo_Thread fills, so each refresh shows the
                ' rows added so far.
                m_frmSendToAll.UpdateReportResult(m_dtCollectErrors)
                m_frmSendToAll.DataGridView1.Refresh()

            Catch ex As Exception
                WriteErrorToFile("clsSite", "ShowSendTo", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Prepares an empty House/Result table, stores the target list itself (not a copy), and opens
    ''' the communication info form. It then starts SendTo_Thread and returns without waiting. Any
    ''' exception is rethrown to the caller.
    ''' </summary>
    Public Sub SendTo(ByVal TargetHousesIDs As List(Of Integer), ByVal house_num As Byte)
        Try


            ' The send's two-column House/Result table; a collect's error screen builds its own
            ' table from the collect's errors and leaves this one here.
            m_dtCollectErrors = New DataTable()

            m_dtCollectErrors.Columns.Add("House")
            m_dtCollectErrors.Columns.Add("Result")

            m_listIntSendToTargetHouseIds = TargetHousesIDs


            g_frmMainForm.ValueHasChanged = False


            g_frmMainForm.ShowCommunicationInfoForm(DataDirection.SEND_TO_Information)

            sendToThread = New System.Threading.Thread(AddressOf SendTo_Thread)
            sendToThread.Start()
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Sends the focused house's table to each target house in order. A target counts as successful
    ''' when the transmit call adds no row to the result table. For example, 2 rows before and 2
    ''' after calls UpdateVariables on that target, while 3 after skips it. The form is refreshed
    ''' after each house. Any exception ends the whole loop and adds one failure row for the current
    ''' target.
    ''' </summary>
    Private Sub SendTo_Thread()
        Dim i As Integer
        Dim oTableErrorsBeforeSendTo As Integer
        Dim objTargetController As LinkedListNode(Of cController)
        Try
            m_boolSendToInProcess = True
            WriteLoggerFile("clsSite", "SendTo_Thread", ERROR_RETURN_CODES.NONE, 0, "Start SEND TO process", 0, True, False, "", False, True)
            For i = 0 To m_listIntSendToTargetHouseIds.Count() - 1
                ' A target ID with no node leaves this Nothing, and the .Value below then throws
                ' into the Catch.
                objTargetController = Me.Node(m_listIntSendToTargetHouseIds.Item(i))
                WriteLoggerFile("clsSite", "SendTo_Thread", ERROR_RETURN_CODES.NONE, 0, "Start SEND TO process to house(" & CStr(i) & ") " & CStr(m_listIntSendToTargetHouseIds.Item(i)), 0, True, False, "", False, False)

                ' Checked per house, so closing the form stops the run before the next target.
                If m_frmSendToAll.kill_form Then
                    Exit For
                End If

                oTableErrorsBeforeSendTo = m_dtCollectErrors.Rows.Count
                ' With SetTableObj set, the set variant of the transmit call is used; otherwise
                ' the plain table transmit is used.
                If SetTableObj Is Nothing Then
                    ' CByte throws OverflowException for IDs outside 0 to 255, which also ends the
                    ' loop through the Catch.
                    Call m_objHouseInFocus.Value.SendTo_Transmit(CByte(m_listIntSendToTargetHouseIds.Item(i)), m_dtCollectErrors, objTargetController.Value.NameItem)
                Else
                    Call m_objHouseInFocus.Value.SendTo_TransmitSet(CByte(m_listIntSendToTargetHouseIds.Item(i)), m_dtCollectErrors, objTargetController.Value.NameItem)
                End If

                If m_dtCollectErrors.Rows.Count = oTableErrorsBeforeSendTo Then
                    objTargetController.Value.UpdateVariables()
                End If

                ShowSendTo()
            Next
            m_boolSendToInProcess = False
            m_frmSendToAll._SendToAllsetTable = False
        Catch ex As Exception
            WriteErrorToFile("clsSite", "SendTo_Thread", ERROR_RETURN_CODES.NONE, 0, ex.ToString, 0, False, "", False)
            m_boolSendToInProcess = False
            m_frmSendToAll._SendToAllsetTable = False
            ' i still holds the index of the failing target, so the added row names that house
            ' with the localized failure text.
            m_dtCollectErrors.Rows.Add()


            m_dtCollectErrors.Rows.Item(m_dtCollectErrors.Rows.Count - 1).Item(0) = m_listIntSendToTargetHouseIds.Item(i)
            m_dtCollectErrors.Rows.Item(m_dtCollectErrors.Rows.Count - 1).Item(1) = Language.Item("COMMON_Send_To1")


            ShowSendTo()
        Finally
            ' The send has ended (all targets, the form closed, or a failure): its results
            ' refreshed, the wait box closed, the rows cleared: on the form's thread as ShowSendTo,
            ' or on this one where the form was closed during the send.
            If m_frmSendToAll.InvokeRequired AndAlso Not m_frmSendToAll.kill_form Then m_frmSendToAll.Invoke(New ShowAlarmsDelegate(AddressOf SendTo_Finish)) Else SendTo_Finish()
        End Try
    End Sub
    ''' <summary>
    ''' Final refresh and cleanup of a send. Clear removes the rows but keeps the House and Result
    ''' columns.
    ''' </summary>
    Public Sub SendTo_Finish()
        m_frmSendToAll.DataGridView1.Refresh()
        g_frmMainForm.CloseCommunicationInfoForm()
        m_dtCollectErrors.Clear()
    End Sub
    ''' <summary>
    ''' One open hot key: its number and house ID form the lookup key, kept with its table object
    ''' and window.
    ''' </summary>
    Private Structure HotKeysContainer
        Dim m_intHotKeyNumber As Integer
        Dim m_intHotKeyHouseID As Integer
        Dim m_objHotKey As SolnoLio.cTable
        Dim m_frmHotKeyForm As FrmHotKeys
    End Structure
    ''' <summary>
    ''' Linear search returning the index of the first entry whose number and house ID both match,
    ''' or -1 when none match. The loop overwrites the initial -1.
    ''' </summary>
    Private Function FindHotKey(ByVal HotKeyNumber As Integer, ByVal HouseID As Integer) As Integer
        Dim i As Integer = -1

        For i = 0 To m_listHotKeys.Count - 1
            If m_listHotKeys.Item(i).m_intHotKeyNumber = HotKeyNumber And m_listHotKeys.Item(i).m_intHotKeyHouseID = HouseID Then
                WriteLoggerFile("clsSite", "FindHotKey", ERROR_RETURN_CODES.NONE, 0, "Hot Key index (for hot key Number:" & CStr(HotKeyNumber) & ", house " & CStr(HouseID) & ") is: " & CStr(i), 0, True, False, "", False, False)
                Return i
            End If
        Next

        WriteLoggerFile("clsSite", "FindHotKey", ERROR_RETURN_CODES.NONE, 0, "Hot Key Number:" & CStr(HotKeyNumber) & " for house " & CStr(HouseID) & " NOT EXIST", 0, True, False, "", False, False)
        Return -1
    End Function
    Private Function HotKeyExist(ByVal HotKeyNumber As Integer, ByVal HouseID As Integer) As Boolean
        If FindHotKey(HotKeyNumber, HouseID) > -1 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds a new hot key window with an empty DataTable wrapped by a datagridTable. The window
    ''' title is the hot key's menu text followed by the focused house number. For example, a header
    ''' of "Name, House:" and house 4 gives "Name, House:4".
    ''' </summary>
    Private Function CreateHotKeyForm(ByVal HotKeyID As Integer, ByVal HotKeyIndex As Integer) As Form

        Dim g_formHotKey As FrmHotKeys


        'Create The new for from existing form (Copy the existing form to new form in HotKey object)
        g_formHotKey = New FrmHotKeys()
        g_formHotKey.datagrid.Hide()
        g_formHotKey.datagrid.ResumeLayout()
        g_formHotKey.datagrid.Columns.Clear()
        g_formHotKey.dt = Nothing
        g_formHotKey.dt = New DataTable()
        g_formHotKey.dgTable = New datagridTable()
        g_formHotKey.dgTable.Initialize(g_formHotKey.dt)
        g_formHotKey.dgTable.GetDataTable.Rows.Clear()
        g_formHotKey.dgTable.GetDataTable.Columns.Clear()
        g_formHotKey.WindowState = FormWindowState.Normal
        g_formHotKey.HotKeyNumber = HotKeyID
        g_formHotKey.HouseID = Me.m_objHouseInFocus.Value.ControlNumber
        Call SetHotKeyFormHeaderAndCaptions(HotKeyIndex, g_formHotKey.Text, g_formHotKey.lblGridCaption.Text)
        g_formHotKey.Text = g_formHotKey.Text & g_formHotKey.HouseID

        ' Widened only when the title is exactly the comma and house label with house 1, which
        ' happens when the menu item text is empty.
        If g_formHotKey.Text = ", " & Language.Item("COMMON_House") & ":1" Then
            g_formHotKey.Width = g_formHotKey.Width + 100
        End If

        WriteLoggerFile("clsSite", "CreateHotKeyForm", ERROR_RETURN_CODES.NONE, 0, "Create Form for Hot Key:" & g_formHotKey.Text, 0, True, False, "", False, False)

        Return g_formHotKey

    End Function
    ''' <summary>
    ''' The caption comes from the drop-down item at position HotKeyIndex. The header comes from the
    ''' item named "HotKey" plus the index. Both branches produce the same strings for every
    ''' controller type.
    ''' </summary>
    Private Sub SetHotKeyFormHeaderAndCaptions(ByVal HotKeyIndex As Integer, ByRef FormHeader As String, ByRef Caption As String)
        If Me.m_objHouseInFocus.Value.ControlType = ControllerType.DialFN Then
            Caption = CStr(g_frmMainForm.btnHotKeys.DropDownItems(HotKeyIndex).Text)
            FormHeader = CStr(CType(g_frmMainForm.ToolStrip1.Items.Item("btnHotKeys"), ToolStripDropDownButton).DropDownItems.Item("HotKey" & HotKeyIndex).Text & ", " & Language.Item("COMMON_House") & ":")
        Else
            Caption = CStr(g_frmMainForm.btnHotKeys.DropDownItems(HotKeyIndex).Text)
            FormHeader = CStr(CType(g_frmMainForm.ToolStrip1.Items.Item("btnHotKeys"), ToolStripDropDownButton).DropDownItems.Item("HotKey" & HotKeyIndex).Text & ", " & Language.Item("COMMON_House") & ":")
        End If
    End Sub
    ''' <summary>
    ''' Creates at most one hot key per hot key number and focused house; a duplicate request
    ''' returns early. The loading message is shown first, even for a duplicate. The house object
    ''' creates the table with the three callbacks for a completed read, a failed read and a
    ''' removal.
    ''' </summary>
    Public Sub CreateHotKey(ByVal HotKeyID As Integer, ByVal HotKeyIndex As Integer)
        Dim HotKey As HotKeysContainer
        UpdateUserMessage(Language.Item("COMMON_MSG_Loading_Hotkey"), 30, True, True, False)
        If HotKeyExist(HotKeyID, Me.m_objHouseInFocus.Value.ControlNumber) Then
            Exit Sub
        End If
        WriteLoggerFile("clsSite", "CreateHotKey", ERROR_RETURN_CODES.NONE, 0, "Create Hot Key Number:" & CStr(HotKeyID) & " for house " & CStr(Me.m_objHouseInFocus.Value.ControlNumber), 0, True, False, "", False, False)
        HotKey.m_frmHotKeyForm = CreateHotKeyForm(HotKeyID, HotKeyIndex)
        HotKey.m_intHotKeyHouseID = Me.m_objHouseInFocus.Value.ControlNumber
        HotKey.m_intHotKeyNumber = HotKeyID
        HotKey.m_objHotKey = Me.m_objHouseInFocus.Value.CreateHotKey(HotKeyID, AddressOf ReadHotKeyCompleteOK, AddressOf ReadHotKeyCompleteFailed, AddressOf HotKeyRemoved)
        ' HotKeysContainer is a structure, so the list stores a copy; later changes must be made
        ' through the list entry.
        Me.m_listHotKeys.Add(HotKey)
    End Sub
End Class
