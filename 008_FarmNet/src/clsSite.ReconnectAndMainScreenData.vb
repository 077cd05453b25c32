' Runs the reconnect sub-state machine that brings a controller of the site back into the
' main-screen read cycle, and builds the main-screen grid, its parameter rows and the language set
' the site's controllers share. ReconnectControllers loops over m_enumReconnectState, and each
' step method sets the sub-state for the next pass. It then hands the outer main-screen state on
' as either SET_NEXT_CONTROLLER_TO_READ_DATA or INCREASE_FAIL_CONNECT_COUNTER. All reconnect steps
' act on CurrentControllerInMainScreenProcess, which the ping step may replace with a newly
' created node. LoadMainScreenData gathers the site's controller types and common languages
' through GetReleventTypesMainScreenParameters, rebuilds the parameters manager from them, and
' then pushes the defaults to each controller in controllers_list.
#Region "Imports"

Imports System.Threading
Imports FarmNet.pingThread
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

#End Region

Partial Class clsSite

#Region "Fields"

#End Region

#Region "s Reconnect"

    ''' <summary>
    ''' Drives one reconnect attempt for CurrentControllerInMainScreenProcess on the calling thread.
    ''' The loop ends once a pass sets FINISH, which the SUCCESS_RECONNECT and FAIL_RECONNECT cases
    ''' do here. The usual successful path is PING, GET_CONTROLLER_VERSION, CONNECT_CONTROLLER,
    ''' SUCCESS_RECONNECT.
    ''' </summary>
    Private Sub ReconnectControllers()

        Try
            'Change the state of STateMachine
            m_enumMainScreenProcessState = MainScreenTableReadProcessStates.RECONNECT_TO_CONTROLLER
            ' Every attempt restarts at PING, whatever sub-state an earlier attempt ended in.
            m_enumReconnectState = ReconnectStates.PING
            DalnoMex.Utilities.WriteLoggerFile("clsSite", "ReconnectControllers", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "START RECONNCTING TO HOUSE " & Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, config_set.DebugSet.LogMainScreenThread, True, "", False, True)
            While m_enumReconnectState <> ReconnectStates.FINISH
                ' Logs the sub-state once per pass, so a step that leaves the state unchanged
                ' shows up as repeated log lines.
                WriteLoggerFile("", "", 0, 0, vbTab & vbTab & "Reconnect State: " & m_enumReconnectState.ToString, , config_set.DebugSet.LogMainScreenThread)
                Select Case m_enumReconnectState 'The sub state of MainScrrenTable State
                    Case ReconnectStates.PING
                        PingToRecoonect()
                    Case ReconnectStates.GET_CONTROLLER_VERSION
                        GetRecconectedControllerVersion()
                    Case ReconnectStates.CHECK_IF_NEED_PASSWORD
                        CheckReconnectedControllerPassword()
                    Case ReconnectStates.ASK_USER_FOR_PWD
                        AskUserForPasswordDurringReconnect()
                    Case ReconnectStates.GET_CONTROLLER_DATA
                        GetReconnectedControllerReceiveOnceData()
                    Case ReconnectStates.RELOAD_CONTROLLER_DATA
                        ReloadControllerData()
                    Case ReconnectStates.CONNECT_CONTROLLER
                        ConnectLostController()
                    Case ReconnectStates.SUCCESS_RECONNECT
                        ' m_intFirstLoadIndicator counts successes down. At 0 the user message is
                        ' hidden; above 0 it is only decremented. For example, 2 means the next
                        ' two successful reconnects leave the message shown and the third hides
                        ' it. A negative value does neither.
                        If m_intFirstLoadIndicator = 0 Then
                            HideUserMessage()
                        ElseIf m_intFirstLoadIndicator > 0 Then
                            m_intFirstLoadIndicator -= 1
                        End If

                        m_enumReconnectState = ReconnectStates.FINISH
                        WriteLoggerFile("clsSite", "ReconnectControllers", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "RECONNCTING TO HOUSE " & Me.CurrentControllerInMainScreenProcess.Value.ControlNumber & " SUCCEDED", 0, config_set.DebugSet.LogMainScreenThread, True, "", False, True)

                    Case ReconnectStates.FAIL_RECONNECT
                        WriteLoggerFile("clsSite", "ReconnectControllers", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "RECONNCTING TO HOUSE " & Me.CurrentControllerInMainScreenProcess.Value.ControlNumber & " FAILED", 0, config_set.DebugSet.LogMainScreenThread, True, "", False, True)
                        m_enumReconnectState = ReconnectStates.FINISH
                End Select

            End While
            'Change the state of STateMachine
            If m_enumMainScreenProcessState <> MainScreenTableReadProcessStates.INCREASE_FAIL_CONNECT_COUNTER Then
                m_enumMainScreenProcessState = MainScreenTableReadProcessStates.SET_NEXT_CONTROLLER_TO_READ_DATA
            End If
            WriteLoggerFile("clsSite", "ReconnectControllers", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "RECONNCTING TO HOUSE " & Me.CurrentControllerInMainScreenProcess.Value.ControlNumber & " FINISHED", 0, config_set.DebugSet.LogMainScreenThread, True, "", False, True)

        Catch ex As Exception
            ' The check guards only the log call, which reads the control number from the current
            ' node.
            If Me.CurrentControllerInMainScreenProcess IsNot Nothing Then
                DalnoMex.Utilities.WriteErrorToFile("clsSite", "ValidatingControllers", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, "Error while Reconnecting the house: " & ex.ToString)
            End If
        End Try

    End Sub

    '''<summary>
    '''Try to ping the controller, that get into problem
    '''</summary>
    Private Sub PingToRecoonect()
        Dim objHouseNewObj As LinkedListNode(Of cController)
        Dim intControlType As Int32
        Try
            ' Controller types at or above PLATINUM_ALONE_2_1100 are pinged with the PLATINUM
            ' device type, and their controller type is kept in intControlType for use after the
            ' ping.
            If Me.CurrentControllerInMainScreenProcess.Value.ControlType >= ControllerType.PLATINUM_ALONE_2_1100 Then
                intControlType = Me.CurrentControllerInMainScreenProcess.Value.ControlType
                m_structDeviceProtocolInfo.DeviceType = DeviceTypes.PLATINUM
            ElseIf m_structDeviceProtocolInfo.DeviceType >= ControllerType.PLATINUM_ALONE_2_1100 Then
                m_structDeviceProtocolInfo.DeviceType = DeviceTypes.PLATINUM
            End If

            ' The device type is read again after the ping; if it is UNDEFINED, a True result from
            ' PingDevice is turned into a failure.
            Dim objRetVal As Boolean = PingDevice(Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, m_structDeviceProtocolInfo)
            If objRetVal And m_structDeviceProtocolInfo.DeviceType = DeviceTypes.UNDEFINED Then
                objRetVal = False
            End If
            ' A VISIONARY device type is replaced by the saved controller type, which is 0 when
            ' the first branch above did not run.
            If m_structDeviceProtocolInfo.DeviceType = DeviceTypes.VISIONARY Then
                m_structDeviceProtocolInfo.DeviceType = intControlType
            End If


            If objRetVal Then
                DalnoMex.Utilities.WriteLoggerFile("clsSite", "PingToRecoonect", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, " PING TO HOUSE: " & Me.CurrentControllerInMainScreenProcess.Value.ControlNumber.ToString & "  SUCCEDED", 0, config_set.DebugSet.LogMainScreenThread, True)
                ' An INACTIVE controller is rebuilt. Its old object is removed from
                ' controllers_list and a new node is created with the same control number and grid
                ' column. That node becomes the current controller with ControllerNeedToValidate
                ' set, so it counts as lost until ConnectLostController clears the flag.
                If Me.CurrentControllerInMainScreenProcess.Value.StatusItem = ConnectionStatus.INACTIVE Then
                    Me.controllers_list.Remove(Me.CurrentControllerInMainScreenProcess.Value)
                    objHouseNewObj = CreateControllerObject(Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, Me.CurrentControllerInMainScreenProcess.Value.ColumnIndexInMainScreenGrid, True)
                    Me.CurrentControllerInMainScreenProcess = objHouseNewObj
                    Me.CurrentControllerInMainScreenProcess.Value.ControllerNeedToValidate = True
                End If
                m_enumReconnectState = ReconnectStates.GET_CONTROLLER_VERSION
            Else
                m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
                m_enumMainScreenProcessState = MainScreenTableReadProcessStates.INCREASE_FAIL_CONNECT_COUNTER
                ' A failed ping blocks the calling thread for 3000 ms before the loop handles
                ' FAIL_RECONNECT, which delays whatever this thread does next.
                Thread.Sleep(3000)
            End If


        Catch ex As Exception
            ' An exception ends the attempt as FAIL_RECONNECT but leaves the outer state
            ' untouched, so the fail-counter path is not taken.
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "PingToRecoonect", 0, 0, ex.ToString)
            m_enumReconnectState = ReconnectStates.FAIL_RECONNECT

        End Try
    End Sub

    '''<summary>
    '''Get controller vesrion
    '''</summary>
    Private Sub GetRecconectedControllerVersion()
        ' IDLE is set first in this and the following step methods. Every path through their Try
        ' or Catch then overwrites it with the next state.
        m_enumReconnectState = ReconnectStates.IDLE
        Try
            ' A True result from SetControllerVersion(True) moves straight to CONNECT_CONTROLLER;
            ' this step does not enter the password or data-load states.
            If Me.CurrentControllerInMainScreenProcess.Value.SetControllerVersion(True) Then 'the controller connected succeesd
                m_enumReconnectState = ReconnectStates.CONNECT_CONTROLLER
            Else
                m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
            End If
            Exit Sub


        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "GetRecconectedControllerVersion", 0, 0, ex.ToString)
            m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
        End Try
    End Sub

    '''<summary>
    '''Check if controller need a password for receiving data
    '''</summary>
    Private Sub CheckReconnectedControllerPassword()
        m_enumReconnectState = ReconnectStates.IDLE
        Try
            ' CheckPassword runs first, and its outcome is read afterwards from AskUserForPWD.
            Me.CurrentControllerInMainScreenProcess.Value.CheckPassword()
            'if controller need password
            If Me.CurrentControllerInMainScreenProcess.Value.AskUserForPWD Then
                m_enumReconnectState = ReconnectStates.ASK_USER_FOR_PWD
            Else
                m_enumReconnectState = ReconnectStates.RELOAD_CONTROLLER_DATA
            End If

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "CheckReconnectedControllerPassword", 0, 0, ex.ToString)
            ' An exception while checking does not fail the attempt; it continues to
            ' RELOAD_CONTROLLER_DATA as if no password were needed.
            m_enumReconnectState = ReconnectStates.RELOAD_CONTROLLER_DATA
        End Try
    End Sub

    '''<summary>
    '''Display relvent password form
    '''</summary>
    Private Sub AskUserForPasswordDurringReconnect()
        m_enumReconnectState = ReconnectStates.IDLE
        Try
            ' LoadPassword receives the controller and 30. Only a True result lets the attempt
            ' continue; any other result fails it.
            If LoadPassword(Me.CurrentControllerInMainScreenProcess.Value, 30) Then
                'the controller connected succeesd
                m_enumReconnectState = ReconnectStates.RELOAD_CONTROLLER_DATA
            Else
                m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
            End If

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "AskUserForPassword", 0, 0, ex.ToString)
            m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
        End Try
    End Sub

    '''<summary>
    '''Receive the reconnected controller data once
    '''</summary>
    Private Sub GetReconnectedControllerReceiveOnceData()
        m_enumReconnectState = ReconnectStates.IDLE
        Try

            ' ReceiveOnce reports through LoadConfigProcessSucceded rather than a return value, so
            ' the flag is read right after the call.
            Me.CurrentControllerInMainScreenProcess.Value.ReceiveOnce()
            If Me.CurrentControllerInMainScreenProcess.Value.LoadConfigProcessSucceded Then
                DalnoMex.Utilities.WriteLoggerFile("clsSite", "GetReconnectedControllerReceiveOnceData", Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, 0, " GET HOUSE: " & Me.CurrentControllerInMainScreenProcess.Value.ControlNumber.ToString & " FIRST LOAD DATA SUCCEDED", 0, config_set.DebugSet.LogMainScreenThread, True)
                m_enumReconnectState = ReconnectStates.CONNECT_CONTROLLER
            Else
                m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
            End If

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "GetReconnectedControllerReceiveOnceData", 0, 0, ex.ToString)
            m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
        End Try
    End Sub

    '''<summary>
    '''Set the old HouseObject in the connecetd state 
    '''</summary>
    Private Sub ConnectLostController()
        m_enumReconnectState = ReconnectStates.IDLE
        Try
            ' ControllerNeedToValidate is cleared before LostControllersExist runs below. That
            ' check then sees only the other controllers, so the reconnect timer stops only when
            ' this controller was the last lost one.
            Me.CurrentControllerInMainScreenProcess.Value.ControllerNeedToValidate = False
            Me.CurrentControllerInMainScreenProcess.Value.StatusItem = ConnectionStatus.ACTIVE
            ' Restores the controller's settings tab and writes its name into the header of its
            ' own grid column.
            UpdateSettingTabs(Me.CurrentControllerInMainScreenProcess.Value.ControlNumber, _AddRemoveSettingTab.AddTab)
            UpdateMainScreenGridHeader(Me.CurrentControllerInMainScreenProcess.Value.NameItem, Me.CurrentControllerInMainScreenProcess.Value.ColumnIndexInMainScreenGrid)

            If Not Me.LostControllersExist() Then
                ApplicationTimersClassObj.StopReconnectTimer(Me.CurrentControllerInMainScreenProcess.Value.ColumnIndexInMainScreenGrid, Me.CurrentControllerInMainScreenProcess.Value.NameItem)
            End If

            ' BuildMenu runs only while MenuCreated is still false for this controller object.
            If Not Me.CurrentControllerInMainScreenProcess.Value.MenuCreated Then
                Me.CurrentControllerInMainScreenProcess.Value.BuildMenu()
            End If

            ' SUCCESS_RECONNECT is set before the bookkeeping below, so an exception there still
            ' turns the result into FAIL_RECONNECT.
            m_enumReconnectState = ReconnectStates.SUCCESS_RECONNECT
            ' While m_intCountControllersInReconnectState is positive, each success decrements it
            ' (2 becomes 1) and restarts the RECONNECT_TO_CONTROLLER2 countdown with 10. When
            ' LostConnectionToSite is set, the reconnected controller also takes the focus, its
            ' hot-key captions and the selection of its grid column.
            If m_intCountControllersInReconnectState > 0 Then
                If Me.LostConnectionToSite Then
                    m_objHouseInFocus = Me.CurrentControllerInMainScreenProcess
                    m_objHouseInFocus.Value.SetHotKeysCaption()
                    g_frmMainForm.grdMainShow.Columns(m_objHouseInFocus.Value.ColumnIndexInMainScreenGrid).Selected = True
                End If
                m_intCountControllersInReconnectState -= 1
                ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.RECONNECT_TO_CONTROLLER2, 10)
            End If

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "ConnectLostController", 0, 0, ex.ToString)
            m_enumReconnectState = ReconnectStates.FAIL_RECONNECT
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as any controller in controllers_list still has
    ''' ControllerNeedToValidate set; an empty list gives False.
    ''' </summary>
    Public Function LostControllersExist() As Boolean
        Try
            For Each objHouseTmp As cController In controllers_list
                If objHouseTmp.ControllerNeedToValidate Then
                    Return True
                End If
            Next
            Return False

        Catch ex As Exception
            ' Any exception during the walk, such as the list changing while it is enumerated, is
            ' reported as no lost controllers.
            Return False
        End Try
    End Function


#End Region

#Region "Mode Methods"

    ''' <summary>
    ''' The mode is stored before the Select, so it changes even for values that match neither case;
    ''' such values do nothing else.
    ''' </summary>
    Public Sub ChangeFromMainScreenToTableMode(ByVal ToMode As SystemGeneralState)
        m_enumMainScreenORTableSettingMode = ToMode
        Select Case ToMode
            Case SystemGeneralState.MAIN_SCREEN
                'actvate Collect button
                If m_enumCollectState = CollectStates.COLLECT_IDLE Then
                    g_frmMainForm.btnCollect.Enabled = True
                Else
                    'disable Collect button
                    g_frmMainForm.btnCollect.Enabled = False
                End If
                RunMainScreen()

            ' Table-reading mode always disables Collect and starts the alarm check used during
            ' setting mode.
            Case SystemGeneralState.TABLE_READING
                'disable Collect button
                g_frmMainForm.btnCollect.Enabled = False
                StartCheckForAlarmsWhileInSettingMode()
        End Select

    End Sub

    ''' <summary>
    ''' Resets the headers of columns 1 and up to their own index (column 3 reads "3"), colors them
    ''' LightSteelBlue and empties dt_main_screen. Column 0 keeps its header.
    ''' </summary>
    Public Sub ClearMainScreen()
        Try
            For chCounter As Integer = 1 To g_frmMainForm.grdMainShow.Columns.Count - 1
                g_frmMainForm.grdMainShow.Columns(chCounter).HeaderText = chCounter.ToString
                g_frmMainForm.grdMainShow.Columns(chCounter).HeaderCell.Style.ForeColor = Color.LightSteelBlue
            Next
            ' Clearing the DataTable removes its rows, so LoadMainScreenParameters needs rows
            ' added again before it can write names.
            g_frmMainForm.dt_main_screen.Clear()

        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("clsSite", "ClearMainScreen", 0, 0, ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Gives each site controller a grid column in the order of m_listIntSiteExistControllersIDs,
    ''' then applies visibility and widths from config_set for the current conn_type.
    ''' </summary>
    Public Sub SetMainScreenColsHeadersTextAndVisible()
        Dim columnController As cController
        Dim objMainScreenColumn As Short = 1
        Dim intHiddenHouses As Integer

        Try
            m_enumMainScreenORTableSettingMode = SystemGeneralState.MAIN_SCREEN

            'Set columns names(header)
            For intControllerCounter As Integer = 0 To m_listIntSiteExistControllersIDs.Count - 1
                ' objMainScreenColumn advances even for an ID with no node, so positions follow
                ' the ID list. For example, IDs {5, 7, 9} where 7 has no node fill columns 1 and 3
                ' and leave column 2's header and color as they were.
                If Me.Node(m_listIntSiteExistControllersIDs(intControllerCounter)) IsNot Nothing Then
                    g_frmMainForm.grdMainShow.Columns(objMainScreenColumn).HeaderCell.Style.ForeColor = Color.DodgerBlue
                    g_frmMainForm.grdMainShow.Columns(objMainScreenColumn).HeaderText = Me.Node(m_listIntSiteExistControllersIDs(intControllerCounter)).Value.NameItem
                    ' The column index stored here is the one ConnectLostController and
                    ' PingToRecoonect later use for this controller's grid column.
                    Me.Node(m_listIntSiteExistControllersIDs(intControllerCounter)).Value.ColumnIndexInMainScreenGrid = objMainScreenColumn
                End If
                objMainScreenColumn += 1
            Next
            'set visible and leave hidden houses hidden
            intHiddenHouses = 0

            For objMainScreenColumn = 1 To m_listIntSiteExistControllersIDs.Count
                columnController = Me.NodeByMainGridIndex(objMainScreenColumn)?.Value
                ' Each column is first shown and then hidden again if its bit is set, so the
                ' hidden state is rebuilt from the mask on every call.
                ShowController(objMainScreenColumn)

                ' hidden_columns holds one bit per column for the current conn_type, with bit 0
                ' for column 1. A mask of 5 (binary 101) hides columns 1 and 3 and counts two
                ' hidden houses.
                If ((config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) >> (objMainScreenColumn - 1)) And 1) = 1 Then 'cell is hidden

                    g_frmMainForm.grdMainShow.Columns(objMainScreenColumn).Visible = False
                    HideController(objMainScreenColumn)
                    intHiddenHouses += 1
                Else

                    g_frmMainForm.grdMainShow.Columns(objMainScreenColumn).Visible = True

                    If config_set.Preferences_set.general_set.main_screen_params.HideUnUsedCollumn Then
                        For intColumnCounter As Integer = controllers_list.Count + 1 To controllers_list.Count
                            g_frmMainForm.grdMainShow.Columns(intColumnCounter).Visible = False
                            Dim objTempHideColVal As Int64 = 1
                            objTempHideColVal = objTempHideColVal << (intColumnCounter - 1)
                            config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) = (objTempHideColVal Or config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type))
                        Next
                    End If
                End If
                'set column col width
                g_frmMainForm.grdMainShow.Columns(objMainScreenColumn).Width = config_set.cols_width(config_set.comm_set.conn_type).col_width(objMainScreenColumn)
            Next

            'house name column width 
            g_frmMainForm.grdMainShow.Columns(0).Width = config_set.cols_width(config_set.comm_set.conn_type).col_width(0)

            ' Comparing with Nothing tests the mask against zero. Any set bit, even for a column
            ' beyond the controller count, shows the hidden-count text, which counts only columns
            ' 1 to the ID count.
            If config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) <> Nothing Then
                g_frmMainForm.StatusBarHiddenCols.Text = intHiddenHouses & " " & Language("COMMON_Hidden_Cols")
            Else
                g_frmMainForm.StatusBarHiddenCols.Text = " "
            End If

            ' Resizing is re-enabled here and again in the Catch, so an error does not leave it
            ' disabled.
            g_frmMainForm.EnableMainGridResize = True
            g_frmMainForm.grdMainShow.Columns(1).Selected = True


        Catch ex As Exception
            g_frmMainForm.EnableMainGridResize = True
            WriteErrorToFile("", "", 0, 0, ex.ToString())
        End Try
    End Sub


#End Region

#Region "Collect Settings"

    ''' <summary>
    ''' Start sets and End clears m_boolSaveLoadSettingInProcess; a Start without a matching End
    ''' leaves the flag set.
    ''' </summary>
    Private Sub SaveLoadSettingsProcessStart()
        m_boolSaveLoadSettingInProcess = True
    End Sub

    Private Sub SaveLoadSettingsProcessEnd()
        m_boolSaveLoadSettingInProcess = False

    End Sub

#End Region

#Region "MainScreenData"

    ''' <summary>
    ''' Writes the display name of each displayed parameter key into column 0 of consecutive rows,
    ''' in the order of DisplayedItemsKeys. The table must already hold at least that many rows;
    ''' otherwise the exception is logged and the remaining names are not written.
    ''' </summary>
    Public Sub LoadMainScreenParameters(ByRef MainScreenGridData As DataTable)
        Dim intMainScreenGridRowCounter As Integer = 0
        Dim objItemDisplayedKey As MainScreenParametersKeys

        Try

            For intItemKeysCounter As Integer = 0 To Me.m_objMainScreenParametersManager.DisplayedItemsKeys.Count - 1
                objItemDisplayedKey = Me.m_objMainScreenParametersManager.DisplayedItemsKeys(intItemKeysCounter)
                ' The row index comes from Utilities.increase applied to a counter that starts at
                ' 0.
                MainScreenGridData.Rows(Utilities.increase(intMainScreenGridRowCounter))(0) = Me.m_objMainScreenParametersManager.GetItemNameByKey(objItemDisplayedKey)
            Next

        Catch ex As Exception
            WriteErrorToFile("", "", 0, 0, ex.ToString())
        End Try
    End Sub
    Public Sub UpdateDisplayedMainScreenParameterList()
        Me.m_objMainScreenParametersManager.UpdateItemsGridIndex()
    End Sub


    ''' <summary>
    ''' Returns False for EMPTY, Standby, IRRIGATION_Drain2Name and Relay12Test, and True for every
    ''' other key.
    ''' </summary>
    Private Function ValidMainScreenParameterKey(key As MainScreenParametersKeys) As Boolean
        If Not key = MainScreenParametersKeys.EMPTY _
            And Not key = MainScreenParametersKeys.Standby _
            And Not key = MainScreenParametersKeys.IRRIGATION_Drain2Name _
            And Not key = MainScreenParametersKeys.Relay12Test Then

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Create the main screen rows parameter, again after the user cancel between live &lt;-&gt; backup
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadMainScreenData()
        Dim listFoundControllerTypes As List(Of ControllerInfo)

        Try
            listFoundControllerTypes = New List(Of ControllerInfo)

            'It some kind of reload, so we need to reset current data
            Me.m_objMainScreenParametersManager = Nothing
            ' A new manager is built from LanguageMainScreen.CSV in LanguageFolder for the current
            ' language index, so item lists from an earlier load are dropped.
            Me.m_objMainScreenParametersManager = New clsMainScreenParametersManager(LanguageFolder & "LanguageMainScreen.CSV", config_set.global_set.languageIndex)
            ' Also rebuilds m_enumListAvailableLangauges as the languages every site controller
            ' supports; the language check below reads it.
            Me.GetReleventTypesMainScreenParameters(listFoundControllerTypes)

            ' The check needs at least two entries and at least one type below 1100 or above 1121.
            ' Types {1105, 1110} pass through unchanged, while {1105, 1200} mark the site as mixed
            ' and fall back to English when the current language is not shared by all controllers.
            If listFoundControllerTypes.Count > 1 Then
                If Not listFoundControllerTypes.FirstOrDefault(Function(x) x.ControllerType < 1100 Or x.ControllerType > 1121).IsNothing() Then
                    m_boolSiteContainsOneTypeOfControllers = False
                    If Not m_enumListAvailableLangauges.Contains(config_set.global_set.languageIndex) Then
                        MessageBox.Show("Not All Of The Controllers Support the " & config_set.global_set.languageIndex.ToString() & " Language, therefore load In English", My.Application.Info.ProductName, MessageBoxButtons.OK)
                        config_set.global_set.languageIndex = Lang.English
                    End If
                End If
            End If

            ' The order matters: the manager loads the gathered types before customization and row
            ' division run, and the defaults are pushed to the controllers only after both.
            Me.m_objMainScreenParametersManager.LoadSpecificTypes(listFoundControllerTypes)

            SetMainScreenCustomization()

            Me.m_objMainScreenParametersManager.SetMainScreenRowsDivision()
            SetMainScreenRowsDivision()


            Me.UpdateControllerMainScreenData()
            ' With 20 or fewer relevant keys the customize menu item is hidden; from 21 keys on,
            ' it is shown.
            If Me.m_objMainScreenParametersManager.RelevantItemsKeys.Count <= 20 Then
                g_frmMainForm.CustomizeMainScreenToolStripMenuItem.Visible = False
            Else
                g_frmMainForm.CustomizeMainScreenToolStripMenuItem.Visible = True
            End If

        Catch ex As Exception
            WriteErrorToFile("clsSite", "LoadMainScreenData", 0, 0, ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Adds one controller type's languages to m_enumListAvailableLangauges. A type matching no
    ''' case adds none, which in GetReleventTypesMainScreenParameters empties the shared list for
    ''' the whole site.
    ''' </summary>
    Private Sub GetControllerAvailableLangauges(ControllerType As DalnoMex.ControllerType)

        Select Case ControllerType
            Case DalnoMex.ControllerType.WaterX
                AddControllerLanguage(DalnoMex.Lang.English, DalnoMex.Lang.Czech, DalnoMex.Lang.Hebrew, DalnoMex.Lang.Italian, DalnoMex.Lang.Russian)
            ' The range case covers every enum value from PLATINUM_ALONE_2_1100 to
            ' PLATINUM_ALONE_2_1121 inclusive.
            Case DalnoMex.ControllerType.PLATINUM_ALONE_2,
                    DalnoMex.ControllerType.PLATINUM_ALONE_2_1100 To DalnoMex.ControllerType.PLATINUM_ALONE_2_1121
                AddControllerLanguage(DalnoMex.Lang.English, DalnoMex.Lang.Czech, DalnoMex.Lang.Hebrew, DalnoMex.Lang.Spanish, DalnoMex.Lang.German, DalnoMex.Lang.Italian, DalnoMex.Lang.French, DalnoMex.Lang.Russian, DalnoMex.Lang.Polish)

            Case DalnoMex.ControllerType.PLATINUM_DAIRY_MASTER
                AddControllerLanguage(DalnoMex.Lang.English, DalnoMex.Lang.Czech, DalnoMex.Lang.Hebrew, DalnoMex.Lang.Spanish, DalnoMex.Lang.German, DalnoMex.Lang.Italian, DalnoMex.Lang.French, DalnoMex.Lang.Russian)
            Case DalnoMex.ControllerType.POULTRY_ONYX2
                AddControllerLanguage(DalnoMex.Lang.English, DalnoMex.Lang.Hebrew, DalnoMex.Lang.Italian, DalnoMex.Lang.French, DalnoMex.Lang.Polish)
            Case DalnoMex.ControllerType.IrrigationX
                AddControllerLanguage(DalnoMex.Lang.English)
            Case DalnoMex.ControllerType.PLATINUM_ALONE_ETHERNET_TAP10
                AddControllerLanguage(DalnoMex.Lang.English, DalnoMex.Lang.Italian)
            Case DalnoMex.ControllerType.AC2000_BREEDER,
                    DalnoMex.ControllerType.Alpha,
                    DalnoMex.ControllerType.RSW2,
                    DalnoMex.ControllerType.CropX,
                    DalnoMex.ControllerType.SMART,
                    DalnoMex.ControllerType.AC2000_BROILER,
                    DalnoMex.ControllerType.RFS6
                AddControllerLanguage(DalnoMex.Lang.English, DalnoMex.Lang.Czech, DalnoMex.Lang.German, DalnoMex.Lang.Hebrew, DalnoMex.Lang.Spanish, DalnoMex.Lang.Italian, DalnoMex.Lang.French, DalnoMex.Lang.Russian, DalnoMex.Lang.Polish)

        End Select
    End Sub

    ''' <summary>
    ''' Adds each given language once and skips Hebrew whenever the product name is "FarmNet".
    ''' blndoAdd is recomputed for every language, so a skipped Hebrew does not affect the others.
    ''' </summary>
    Private Sub AddControllerLanguage(ParamArray langListToAdd() As DalnoMex.Lang)
        Dim blndoAdd As Boolean = True

        For Each objLangToAdd In langListToAdd

            'if the language currently is hebrew and the system is farmnet, but this language doesnt add
            If objLangToAdd = DalnoMex.Lang.Hebrew AndAlso My.Application.Info.ProductName = "FarmNet" Then
                blndoAdd = False
            Else
                blndoAdd = True
            End If

            If Not m_enumListAvailableLangauges.Contains(objLangToAdd) And blndoAdd Then
                m_enumListAvailableLangauges.Add(objLangToAdd)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Walks controllers_list from First through Next and hands the current parameters manager to
    ''' each controller's DefaultMainScreen; an empty list does nothing.
    ''' </summary>
    Public Sub UpdateControllerMainScreenData()
        Dim controllerNode As LinkedListNode(Of cController)
        controllerNode = Me.controllers_list.First
        controllerNode = Me.controllers_list.First
        While (controllerNode IsNot Nothing)
            controllerNode.Value.DefaultMainScreen(Me.m_objMainScreenParametersManager)
            controllerNode = controllerNode.Next
        End While
    End Sub


    ''' <summary>
    ''' Fills the caller's list with ControllerInfo entries for the parameter sets to load, and
    ''' rebuilds the site's type, version and shared-language lists as it goes.
    ''' </summary>
    Private Sub GetReleventTypesMainScreenParameters(ByRef listControllerTypeToLoad As List(Of ControllerInfo))
        Dim controllerNode As LinkedListNode(Of cController)

        controllerNode = Me.controllers_list.First
        ' The type, version and language lists are cleared here; the language list ends with
        ' the languages that every controller supports.
        m_enumListSiteControllersTypes.Clear()
        m_strListSiteControllersVersion.Clear()
        m_enumListAvailableLangauges.Clear()
        Dim blnFirstController As Boolean = True
        While (controllerNode IsNot Nothing)
            ' The version key joins major, minor and revision with dots; for example, 2, 13 and 5
            ' give "2.13.5".
            If (Not Me(controllerNode.Value.ControlType) Or Not Me.ControllerVersionExistInSite(New String() {controllerNode.Value.CtrlVerMajor.ToString() + "." + controllerNode.Value.CtrlVerMinor.ToString() + "." + controllerNode.Value.CtrlVerRevision.ToString()})) Then 'condition for adding if write if only one controller is in the site or the Shortened controller with below reversion coes not existing in the list

                ' A controller that passes the test above can add an entry in each branch it
                ' matches. Every AC-family controller is loaded as Alpha with its own version,
                ' while platinum-family controllers and RSW2, RFS6, SMART and PLATINUM_2_82 keep a
                ' copy of their full ControllerInfo.
                If Utilities.IsPLatinumFamily(controllerNode.Value.ControlType) Then 'check if the controller is kind of platinum
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(controllerNode.Value.ControllerInfo))
                End If
                If Utilities.IsACFamily(controllerNode.Value.ControlType) Then
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(DalnoMex.ControllerType.Alpha, CShort(controllerNode.Value.CtrlVerMajor), CShort(controllerNode.Value.CtrlVerMinor), CShort(controllerNode.Value.CtrlVerRevision)))
                End If
                If controllerNode.Value.ControlType = ControllerType.POULTRY_ONYX2 Then
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(DalnoMex.ControllerType.POULTRY_ONYX2, CShort(controllerNode.Value.CtrlVerMajor), CShort(controllerNode.Value.CtrlVerMinor), CShort(controllerNode.Value.CtrlVerRevision)))
                End If
                If controllerNode.Value.ControlType = ControllerType.WaterX Then
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(DalnoMex.ControllerType.WaterX, CShort(controllerNode.Value.CtrlVerMajor), CShort(controllerNode.Value.CtrlVerMinor), CShort(controllerNode.Value.CtrlVerRevision)))
                End If
                If controllerNode.Value.ControlType = ControllerType.PLATINUM_ALONE_ETHERNET_TAP10 Then
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(DalnoMex.ControllerType.PLATINUM_ALONE_ETHERNET_TAP10, CShort(controllerNode.Value.CtrlVerMajor), CShort(controllerNode.Value.CtrlVerMinor), CShort(controllerNode.Value.CtrlVerRevision)))
                End If
                If controllerNode.Value.ControlType = ControllerType.RSW2 Or controllerNode.Value.ControlType = ControllerType.RFS6 Or controllerNode.Value.ControlType = ControllerType.SMART Or controllerNode.Value.ControlType = ControllerType.PLATINUM_2_82 Then
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(controllerNode.Value.ControllerInfo))
                End If
                If controllerNode.Value.ControlType = ControllerType.IrrigationX Then
                    listControllerTypeToLoad.Add(New DalnoMex.ControllerInfo(DalnoMex.ControllerType.IrrigationX, CShort(controllerNode.Value.CtrlVerMajor), CShort(controllerNode.Value.CtrlVerMinor), CShort(controllerNode.Value.CtrlVerRevision)))
                End If
                If Not Me(controllerNode.Value.ControlType) Then
                    m_enumListSiteControllersTypes.Add(controllerNode.Value.ControlType)
                End If

                ' The version key is recorded only for controllers that passed the test above.
                m_strListSiteControllersVersion.Add(controllerNode.Value.CtrlVerMajor.ToString() + "." + controllerNode.Value.CtrlVerMinor.ToString() + "." + controllerNode.Value.CtrlVerRevision.ToString())
            End If

            ' The shared languages are an intersection. The list built from earlier controllers is
            ' saved, refilled with this controller's languages, then trimmed to those in the saved
            ' copy. For example, IrrigationX {English} followed by PLATINUM_ALONE_ETHERNET_TAP10
            ' {English, Italian} leaves {English}.
            Dim arrPrevLangs As DalnoMex.Lang() = m_enumListAvailableLangauges.ToArray()
            m_enumListAvailableLangauges.Clear()
            ' This step runs for every controller, including ones that added nothing to the type
            ' list above.
            GetControllerAvailableLangauges(controllerNode.Value.ControlType)
            If Not blnFirstController Then
                ' Iterates a copy, because removing items from the list while enumerating the list
                ' itself would throw.
                For Each objLang As DalnoMex.Lang In m_enumListAvailableLangauges.ToArray()
                    If Not arrPrevLangs.Contains(objLang) Then
                        m_enumListAvailableLangauges.Remove(objLang)
                    End If
                Next
            End If
            blnFirstController = False
            controllerNode = controllerNode.Next
        End While

    End Sub


#End Region


End Class
