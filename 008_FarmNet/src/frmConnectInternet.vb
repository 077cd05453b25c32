' Shows a farm list in a grid and lets the user connect to the selected farm over the internet,
' disconnect from it, and add, edit or delete farm records. The DirectInternetConnection setting
' decides which list is shown from the shared farm list manager: either account, farm name and
' device serial, or IP address, farm name and port. Both layouts add a hidden record ID column and
' a hidden empty-row flag column, and blank rows pad the grid to 50. Clicking or entering a filled
' row stores the grid row index and makes its record the manager's current record, which Connect
' and deletion then use. Disconnect starts a timer; when it expires, dialing is re-enabled and,
' after a confirmed redial, Connect is called again.
Imports DalnoMex
Imports DalnoMex.Parent

Friend Class frmConnectInternet

    Inherits modMain.ConnectionForm
    Const DIRECT_CONNECTION As Boolean = True
    ''' <summary>
    ''' Column positions follow the order of fields requested from GetActiveListData: the record ID
    ''' is the fourth field (index 3) and the new-row indicator is the fifth (index 4).
    ''' </summary>
    Const RECORD_ID_COLUMN As Integer = 3
    Const EMPTY_ROW_FLAG_COLUMN As Integer = 4

    ''' <summary>
    ''' Read from DirectInternetConnection in Set_Grid. When True, the grid shows the direct IP list
    ''' instead of the account list, and reload_grid and Connect make the same choice.
    ''' </summary>
    Private m_boolInternetMode As Boolean
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed off the UI thread, which is why EnableDialup marshals
    ''' itself. The Load handler sets its interval from WaitTimeToInternetDisconnect.
    ''' </summary>
    Private WithEvents m_objTimer As New System.Timers.Timer
    ''' <summary>
    ''' Set by a confirmed redial so that the timer's expiry after Disconnect calls Connect.
    ''' EnableDialup clears it before that call, so the redial reconnects only once.
    ''' </summary>
    Private m_boolReConnect As Boolean
    ''' <summary>
    ''' The one table bound to the grid; reload_grid clears and refills this same table rather than
    ''' creating a new one.
    ''' </summary>
    Private m_objDtForGird As New DataTable
    ''' <summary>
    ''' Holds a grid row index, not a record ID; the record ID is read from RECORD_ID_COLUMN of this
    ''' row.
    ''' </summary>
    Private m_intSelectedRow As Short
    ''' <summary>
    ''' Stays False until Load finishes, so RowEnter events raised while the grid is first bound
    ''' only store the row index.
    ''' </summary>
    Private m_boolLoaded As Boolean = False
    Private m_frmEdit As frmAddListModem
    Private Enum EDIT_MODE
        ADD_NEW_ROW
        UPDATE_ROW
        DELETE_ROW
    End Enum
    ''' <summary>
    ''' Set by the add, edit and delete handlers. reload_grid moves the selection to the last record
    ''' only for ADD_NEW_ROW.
    ''' </summary>
    Private m_enumEditMode As EDIT_MODE
    ''' <summary>
    ''' True only while a handler runs reload_grid, so RowEnter events raised by rebinding and
    ''' reselecting do not overwrite m_intSelectedRow or the current record.
    ''' </summary>
    Private m_boolReloadGrid As Boolean = False

    ''' <summary>
    ''' Lets EnableDialup call itself back through Invoke when it runs on the timer thread.
    ''' </summary>
    Private Delegate Sub EnableDialupDelegate()

    Public Sub New()

        InitializeComponent()
        ' Set_Grid must run first, because SetMyWidth sums the widths of the columns that Set_Grid
        ' binds.
        Me.Set_Grid()
        SetMyWidth()

    End Sub

    Public Sub Set_Grid()

        Dim l_lstColNames As New List(Of String)
        l_lstColNames.AddRange({Language.Item("Account"), Language.Item("COMMON_Farm_Name"), Language.Item("COMMON_Device_SN")})
        ' The IChip list is always loaded first. In direct mode the active list is then switched
        ' and the table replaced, so the manager's ActiveList ends up matching what the grid
        ' shows.
        m_boolInternetMode = config_set.Preferences_set.comm_set.internet_comm_params.DirectInternetConnection

        Try

            g_objFarmListDBManager.ActiveList = clsFarmListDB.enumConnectionModeListType.IChipInternetList
            m_objDtForGird = g_objFarmListDBManager.GetActiveListData({clsFarmListDB.enumFieldNames.AccountName,
                                                                       clsFarmListDB.enumFieldNames.FarmName,
                                                                       clsFarmListDB.enumFieldNames.iChipSN,
                                                                       clsFarmListDB.enumFieldNames.RecordID,
                                                                        clsFarmListDB.enumFieldNames.NewRowIndicator})
            If m_boolInternetMode Then
                g_objFarmListDBManager.ActiveList = clsFarmListDB.enumConnectionModeListType.DirectInternetList
                l_lstColNames.Clear()
                l_lstColNames.AddRange({"IP Address", Language.Item("COMMON_Farm_Name"), "Port #"})
                m_objDtForGird = g_objFarmListDBManager.GetActiveListData({clsFarmListDB.enumFieldNames.DirectIP,
                                                                           clsFarmListDB.enumFieldNames.FarmName,
                                                                           clsFarmListDB.enumFieldNames.DirectPort,
                                                                           clsFarmListDB.enumFieldNames.RecordID,
                                                                           clsFarmListDB.enumFieldNames.NewRowIndicator})
            End If

        Catch ex As Exception
            ' On failure the grid is left unbound and the field keeps the last table assigned to
            ' it. The Load handler rebuilds the grid when that table has no rows.
            Utilities.WriteErrorToFile("frmConnectInternet", "Set_Grid", ErrorSeverity.Normal, Nothing, ex.ToString, LogLevel.Normal, False, "", False)
            Exit Sub

        End Try

        Dim l_intMaxColIndex As Integer = l_lstColNames.Count - 1
        Dim l_objDatagridDisplay As New datagridDisplay
        Dim l_objDataGridTable As New datagridTable
        l_objDataGridTable.Initialize(m_objDtForGird)

        'add extra empty line, if need
        Dim l_intCurrentRowInDisplay As Integer = m_objDtForGird.Rows.Count
        ' Pads the grid to 50 rows. With 3 records, j runs from 3 to 49 and adds 47 blank rows;
        ' with 50 or more records, nothing is added.
        For j As Integer = l_intCurrentRowInDisplay To 49
            l_objDataGridTable.AddRow()
        Next

        FarmListGrid.DataSource = m_objDtForGird
        l_objDatagridDisplay.Initialize(FarmListGrid)
        l_objDatagridDisplay.ColumnWidth(0) = 120
        l_objDatagridDisplay.ColumnWidth(1) = 120
        l_objDatagridDisplay.ColumnWidth(2) = 120
        ' These trailing columns hold the empty-row flag and record ID that IsRowEmpty,
        ' SetSelctedRow and deletion read, so they are hidden rather than removed.
        l_objDatagridDisplay.TheDataGrid.Columns(EMPTY_ROW_FLAG_COLUMN).Visible = False
        l_objDatagridDisplay.TheDataGrid.Columns(3).Visible = False  'This is the Record ID Column

        FarmListGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        For i As Integer = 0 To l_intMaxColIndex  'all but the recordd id column
            FarmListGrid.Columns(i).HeaderText = l_lstColNames.Item(i)
            ' Grid row indexes are used directly as DataTable row indexes elsewhere, which holds
            ' only while the grid keeps the table's order.
            FarmListGrid.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
            l_objDatagridDisplay.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        FarmListGrid.Refresh()

    End Sub

    Public Sub SetMyWidth()

        Dim l_sngTotal As Integer = 0
        Dim i As Integer
        Dim l_intColCount As Integer = FarmListGrid.Columns.Count

        ' Sums every column except the last two hidden ones. Three 120-wide columns give 360, and
        ' the form width adds the row header width and 27 to that.
        For i = 0 To l_intColCount - 3
            l_sngTotal += FarmListGrid.Columns(i).Width
        Next i
        Me.Width = l_sngTotal + FarmListGrid.RowHeadersWidth + 27

    End Sub

    Public Function GetServerURL() As String

        'Get the server URL
        Dim l_strBaseUrl As String = config_set.Preferences_set.comm_set.internet_comm_params.LastUsedURL
        ' An empty URL shows an error and returns an empty string, which Connect takes as no
        ' connection to make.
        If l_strBaseUrl = "" Then
            Dim l_strMessage As String = Language.Item("Server_URL_Error")
            l_strMessage += ControlChars.NewLine & Language.Item("Contact_Dealer_msg")
            MessageBox.Show(l_strMessage, My.Application.Info.ProductName + " - Connect to Server", MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Return ""
        End If
        ' Strips one trailing slash so the path joins with a single slash: "srv/app/" and
        ' "srv/app" both become "srv/app/utils.asp".
        If l_strBaseUrl.LastIndexOf("/") = l_strBaseUrl.Length() - 1 Then
            l_strBaseUrl = l_strBaseUrl.Substring(0, l_strBaseUrl.Length() - 1)
        End If
        l_strBaseUrl += "/utils.asp"
        Return l_strBaseUrl

    End Function

    Public Sub Disconnect()

        ' The message is shown for the same wait time the Load handler uses for the timer
        ' interval.
        mySite.UpdateUserMessage(Language.Item("COMMON_WaitForInternetDisconnect"), config_set.global_set.WaitTimeToInternetDisconnect, True, True, True)

        ' Dial stays disabled until the timer's Elapsed event runs EnableDialup.
        btnDial.Enabled = False
        m_objTimer.Start()
        Utilities.WriteLoggerFile("frmConnectInternet", "btnHangUp_Click", ErrorSeverity.Normal, False, "Main_Timer.Stop", LogLevel.Normal, True, False, "", False, True)

        mySite.StopAllTimers(False)
        mySite.ThreadsStop()

        ' Only an open connection is closed; the timer and thread stops above, and the screen
        ' changes below, run either way.
        If mySite.CommunicationStatusIsConnect() Then
            mySite.DisconnectConnection()
            mySite.UpdateStatusBar(" " & Language.Item("COMMON_Modem_msg4"), Color.Green, 1)
        End If


        ' Hides the main and settings panels, disables the tools, and re-enables the network setup
        ' menu item.
        g_frmMainForm.MainScreenPanel.Visible = False
        g_frmMainForm.SettingTablesScreenPanel.Visible = False
        EnableDisableTools(False)
        g_frmMainForm.NetworkSetupToolStripMenuItem.Enabled = True

    End Sub

    ''' <summary>
    ''' Defaults to the selected row. A row counts as empty when the grid is unbound, when its flag
    ''' is DBNull or "True", or when its first column is empty.
    ''' </summary>
    Private Function IsRowEmpty(Optional ByVal RowNumber As Integer = -1) As Boolean

        If RowNumber = -1 Then
            RowNumber = m_intSelectedRow
        End If

        If FarmListGrid.DataSource Is Nothing Then
            Return True
        End If

        ' DataSource is typed Object, so Rows and Item are resolved at run time against the bound
        ' DataTable.
        If FarmListGrid.DataSource.Rows(RowNumber).Item(EMPTY_ROW_FLAG_COLUMN) Is DBNull.Value Then
            Return True
        Else
            If FarmListGrid.DataSource.Rows(RowNumber).Item(EMPTY_ROW_FLAG_COLUMN) = "True" OrElse
                FarmListGrid.DataSource.Rows(RowNumber).Item(0) = "" Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Private Sub frmConnectInternet_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Debug.Write("I'm closed")

    End Sub

    Private Sub frmConnectInternet_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub frmConnectInternet_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        btnDial.Image = ImageList1.Images.Item(0)
        btnHangUp.Image = ImageList1.Images.Item(1)
        btnAddRecord.Image = ImageList1.Images.Item(3)
        btnDeleteRecord.Image = ImageList1.Images.Item(4)
        btnEditRecord.Image = ImageList1.Images.Item(5)
        btnExit.Image = ImageList1.Images.Item(6)
        btnDial.ToolTipText = Language.Item("COMMON_Internet_Connect")
        btnHangUp.ToolTipText = Language.Item("COMMON_Internet_Disconnect")
        btnAddRecord.ToolTipText = Language.Item("COMMON_Modem_ToolTip3")
        btnDeleteRecord.ToolTipText = Language.Item("COMMON_Modem_ToolTip4")
        btnEditRecord.ToolTipText = Language.Item("COMMON_Modem_ToolTip5")
        btnExit.ToolTipText = Language.Item("COMMON_Modem_ToolTip6")
        btnAccountManager.ToolTipText = Language.Item("AccountSetting")
        Me.Text = Language.Item("COMMON_Internet_Comm")
        ' Arabic switches the tool strip and the grid to right-to-left.
        If config_set.global_set.languageIndex = Lang.Arabic Then
            ToolStrip1.BringToFront()
            ToolStrip1.RightToLeft = RightToLeft.Yes
            FarmListGrid.BringToFront()
            FarmListGrid.RightToLeft = RightToLeft.Yes
        End If
        Me.TopMost = True
        btnDial.Enabled = True
        btnHangUp.Enabled = False
        btnAddRecord.Enabled = True
        btnDeleteRecord.Enabled = False
        btnEditRecord.Enabled = False
        btnAccountManager.Visible = False
        ' Rebuilds only when the table has no rows, which happens when the constructor's Set_Grid
        ' stopped early on an error.
        If m_objDtForGird.Rows.Count = 0 Then
            Set_Grid()
            SetMyWidth()
        End If

        ' m_intSelectedRow still holds its earlier value at this point; it is reset to 0 below,
        ' and row 0 then decides the final button state.
        If Not IsRowEmpty() Then
            btnDial.Enabled = True
            btnHangUp.Enabled = True
            btnAddRecord.Enabled = True
            btnDeleteRecord.Enabled = True
            btnEditRecord.Enabled = True
        Else
            btnDial.Enabled = False
            btnHangUp.Enabled = False
        End If
        ' Replaces the width that SetMyWidth set in the constructor.
        Me.Width = FarmListGrid.Width + 25
        m_objTimer.Stop()
        ' The setting is in seconds; for example, 10 gives an interval of 10000 ms.
        m_objTimer.Interval = config_set.global_set.WaitTimeToInternetDisconnect * 1000
        m_boolReConnect = False

        m_intSelectedRow = 0
        ' An empty first row means the list has no records, so nothing can be dialed, edited or
        ' deleted.
        If IsRowEmpty() And m_intSelectedRow = 0 Then
            btnDeleteRecord.Enabled = False
            btnEditRecord.Enabled = False
            btnDial.Enabled = False
        End If
        m_boolLoaded = True

    End Sub

    Private Sub reload_grid()

        Dim l_intCurrentRowInDisplay As Integer
        Dim l_objDataGridTable As New datagridTable
        ' The edit mode set by the last add, edit or delete decides which row is selected after
        ' the reload.
        ' The records go into the table Set_Grid bound and named: a new table would rebind the grid,
        ' its columns back under the field names and the record ID shown.
        m_objDtForGird.Clear()
        If m_boolInternetMode Then
            m_objDtForGird.Merge(g_objFarmListDBManager.GetActiveListData({clsFarmListDB.enumFieldNames.DirectIP, clsFarmListDB.enumFieldNames.FarmName, clsFarmListDB.enumFieldNames.DirectPort, clsFarmListDB.enumFieldNames.RecordID, clsFarmListDB.enumFieldNames.NewRowIndicator}))
        Else
            m_objDtForGird.Merge(g_objFarmListDBManager.GetActiveListData({clsFarmListDB.enumFieldNames.AccountName, clsFarmListDB.enumFieldNames.FarmName, clsFarmListDB.enumFieldNames.iChipSN, clsFarmListDB.enumFieldNames.RecordID, clsFarmListDB.enumFieldNames.NewRowIndicator}))
        End If

        l_objDataGridTable.Initialize(m_objDtForGird)

        l_intCurrentRowInDisplay = m_objDtForGird.Rows.Count
        For j As Integer = l_intCurrentRowInDisplay To 49
            l_objDataGridTable.AddRow()
        Next
        FarmListGrid.DataSource = m_objDtForGird
        ' After an add, the new record is taken to be the last one: with 4 records in the active
        ' list, row 3 is selected. Edit keeps the current row, and delete uses the row it chose.
        If m_enumEditMode = EDIT_MODE.ADD_NEW_ROW Then
            m_intSelectedRow = g_objFarmListDBManager.NofRecordsInActiveList - 1
        End If
        ' Setting the current cell raises RowEnter, which the callers' m_boolReloadGrid flag tells
        ' the handler to ignore.
        FarmListGrid.CurrentCell = FarmListGrid.Rows(m_intSelectedRow).Cells(1)
        FarmListGrid.Rows(m_intSelectedRow).Selected = True

        'Activate or deactivate selected row
        If Not IsRowEmpty() Then
            FarmListGrid.CurrentCell = FarmListGrid.Rows(m_intSelectedRow).Cells(1)
            FarmListGrid.Rows(m_intSelectedRow).Selected = True
            btnDeleteRecord.Enabled = True
            btnEditRecord.Enabled = True
            btnDial.Enabled = True
        ElseIf IsRowEmpty() And m_intSelectedRow = 0 Then
            btnDeleteRecord.Enabled = False
            btnEditRecord.Enabled = False
            btnDial.Enabled = False
        End If

        FarmListGrid.Refresh()

    End Sub

    Private Sub SetSelctedRow(Optional ByVal OpenForm As Boolean = False)

        ' A click on the header row gives RowIndex -1, which is ignored here.
        If m_intSelectedRow < 0 Then
            Exit Sub
        End If

        If IsRowEmpty() Then
            btnDeleteRecord.Enabled = False
            btnEditRecord.Enabled = False
            btnDial.Enabled = False

            ' A double-click on a blank row opens the add form instead of the edit form.
            If OpenForm Then
                btnAddRecord.PerformClick()
            End If
            Exit Sub
        Else
            btnDial.Enabled = True
            btnDeleteRecord.Enabled = True
            btnEditRecord.Enabled = True
            ' On the double-click path no record is set here, so the current record stays the one
            ' last passed to SetCurrentRecord, for example by the CellClick raised before the
            ' double-click.
            If OpenForm Then
                btnEditRecord.PerformClick()
            Else
                g_objFarmListDBManager.SetCurrentRecord(FarmListGrid.DataSource.Rows(m_intSelectedRow).Item(RECORD_ID_COLUMN)) 'RecordId represent the record index in the dt m_objDtFarmView (-1 to enter a new record)
            End If
        End If

    End Sub

    Private Sub Connect()

        Dim l_intNumberOfSystemInSite As Integer
        Dim l_lngNumberOfAcons As Long
        Dim l_strBaseUrl As String
        Dim l_intPort As Integer
        l_strBaseUrl = GetServerURL()
        l_intPort = -1
        ' Works on the manager's current record and does nothing when that record is empty.
        If g_objFarmListDBManager.CurrentRowIsEmpty Then Exit Sub

        Me.TopMost = False

        ' Direct mode replaces the server URL with the record's IP and passes the record's port;
        ' otherwise the port stays -1.
        If m_boolInternetMode Then
            l_strBaseUrl = g_objFarmListDBManager.DirectIP
            l_intPort = g_objFarmListDBManager.DirectPort

        End If
        l_intNumberOfSystemInSite = g_objFarmListDBManager.NumberOfControllersInSite
        l_lngNumberOfAcons = g_objFarmListDBManager.NumberOfControllersInSite
        If (l_intNumberOfSystemInSite <> l_lngNumberOfAcons) Then
            l_lngNumberOfAcons = 0
        End If
        If mySite Is Nothing Then
            mySite = New clsSite()
        End If

        My.Application.DoEvents()
        Me.TopMost = False '-started, next frm is start wait, just change the window order
        Me.SendToBack()
        ' Stores the farm name under the current connection type and the device serial as the last
        ' farm connected.
        config_set.global_set(config_set.comm_set.conn_type) = g_objFarmListDBManager.FarmName
        config_set.global_set.LastFarmConnected_ID = g_objFarmListDBManager.iChipSN
        If config_set.SensorsUpload_Set.EnableSensorDBRemoteUpload Then
            ' Sensor upload registration needs all three values: server, account and password.
            If g_objFarmListDBManager.SensorDBServerIP <> "" And g_objFarmListDBManager.SensorDBAccountName <> "" And g_objFarmListDBManager.SensorDBAccountPWD <> "" Then

                g_objSensorsDBManager.RegisterForServices(g_objFarmListDBManager.SensorDBServerIP, g_objFarmListDBManager.SensorDBAccountName, g_objFarmListDBManager.SensorDBAccountPWD)

            End If
        End If
        ' Only a non-empty URL or IP starts a connection. NextConnectionFormToOpen is set to the
        ' internet farm list before EstablishConnection is called.
        If l_strBaseUrl <> "" Then

            NextConnectionFormToOpen = ConnectionFormsType.InternetFarmList
            mySite.EstablishConnection("", "", 0, g_objFarmListDBManager.iChipSN,
                                       g_objFarmListDBManager.AccountName, g_objFarmListDBManager.AccountPwd, l_strBaseUrl,
                                       g_objFarmListDBManager.FarmName, False, l_intPort)
        End If

    End Sub

    ''' <summary>
    ''' Builds 64 "n-n" entries joined by "@", as in "1-1@2-2@...@63-63@64-64". After the loop i is
    ''' 64, which is appended without a trailing separator. The function's own name collects the
    ''' text, starting from Nothing, which &amp; treats as empty.
    ''' </summary>
    Private Function SetDefaultNames() As String

        Dim i As Integer
        For i = 1 To 63
            SetDefaultNames &= i & "-" & i & "@"
        Next
        SetDefaultNames &= i & "-" & i

    End Function

    Private Sub m_objTimer_Elapsed(ByVal sender As Object, e As System.Timers.ElapsedEventArgs) Handles m_objTimer.Elapsed

        ' Stopped first so it fires only once for each Disconnect.
        m_objTimer.Stop()
        EnableDialup()

    End Sub

    Private Sub EnableDialup()

        Dim l_NewInvoker As EnableDialupDelegate
        ' When called from the timer thread, runs itself again on the UI thread through the main
        ' form's Invoke.
        If Me.InvokeRequired Then
            l_NewInvoker = New EnableDialupDelegate(AddressOf EnableDialup)
            Call g_frmMainForm.Invoke(l_NewInvoker)
        Else

            mySite.HideUserMessage()
            btnDial.Enabled = True

            If m_boolReConnect Then
                m_boolReConnect = False
                Connect()
            End If

        End If

    End Sub

    Private Sub btnAddRecord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddRecord.Click

        ' Declared as Object, so the form's DefaultNames, EditMode and CanceldBtnPressed members
        ' are bound at run time.
        Using l_frmNewRecord As Object = New frmAddListInternet

            m_enumEditMode = EDIT_MODE.ADD_NEW_ROW
            g_objFarmListDBManager.SetCurrentRecord(-1)
            l_frmNewRecord.Text = Language.Item("COMMON_Internet_Msg2")
            l_frmNewRecord.TopMost = True
            l_frmNewRecord.DefaultNames = SetDefaultNames()
            l_frmNewRecord.EditMode = EDIT_MODE.ADD_NEW_ROW
            l_frmNewRecord.ShowDialog()

            ' A cancelled add leaves the grid and buttons as they were.
            If Not (l_frmNewRecord.CanceldBtnPressed) Then
                btnDial.Enabled = True
                btnHangUp.Enabled = True
                btnAddRecord.Enabled = True
                btnDeleteRecord.Enabled = True
                btnEditRecord.Enabled = True
                m_boolReloadGrid = True
                reload_grid()
                m_boolReloadGrid = False
            End If

        End Using

    End Sub

    Private Sub btnEditRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditRecord.Click

        ' UPDATE_ROW makes reload_grid keep the currently selected row.
        m_enumEditMode = EDIT_MODE.UPDATE_ROW

        Using l_frmEditRecord As Object = New frmAddListInternet
            l_frmEditRecord.Text = Language.Item("COMMON_Internet_Msg3")
            l_frmEditRecord.EditMode = EDIT_MODE.UPDATE_ROW
            l_frmEditRecord.TopMost = True

            l_frmEditRecord.ShowDialog()

            If Not (l_frmEditRecord.CanceldBtnPressed) Then
                m_boolReloadGrid = True
                reload_grid()
            End If

            ' Cleared whether or not the edit was cancelled.
            m_boolReloadGrid = False

        End Using

    End Sub

    Private Sub btnDeleteRecord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDeleteRecord.Click

        Dim l_intdeleteAnswer As Integer
        ' The record ID is read before the selection moves, because m_intSelectedRow changes
        ' below.
        Dim l_intRowIndexToDelete As Integer = FarmListGrid.DataSource.Rows(m_intSelectedRow).Item(RECORD_ID_COLUMN)
        Dim l_intCurrentRowIndex As Integer = m_intSelectedRow
        Dim l_intNofLinesShiftLeft As Integer = 0
        Dim l_strMsg As String

        m_enumEditMode = EDIT_MODE.DELETE_ROW
        l_strMsg = Language.Item("COMMON_Question7") & " " & Language.Item("COMMON_Farm") & ": " & g_objFarmListDBManager.FarmName
        ' Any question mark in the translated text is removed, so exactly one ends the message.
        l_strMsg = l_strMsg.Replace("?", "")

        l_strMsg += "?"
        ' No is the default button.
        l_intdeleteAnswer = MessageBox.Show(l_strMsg, My.Application.Info.ProductName + " Farm List", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If l_intdeleteAnswer = vbYes Then

            'Set current index to the next not empty row
            If IsRowEmpty(m_intSelectedRow + 1) Then 'The new curren row index will be decreesed
                If l_intCurrentRowIndex - 1 >= 0 Then
                    l_intCurrentRowIndex -= 1
                Else
                    l_intCurrentRowIndex = -1
                End If
            Else
                l_intCurrentRowIndex += 1
                l_intNofLinesShiftLeft = 1  'the current row index will be incresed since the deleted element will shift the list
            End If

            'Set current record
            If l_intCurrentRowIndex = -1 Then
                ' Deleting the only record at row 0 selects row 0 and sets no new current record.
                m_intSelectedRow = 0
            Else
                g_objFarmListDBManager.SetCurrentRecord(FarmListGrid.DataSource.Rows(l_intCurrentRowIndex).Item(RECORD_ID_COLUMN)) 'RecordId represent the record index in the dt m_objDtFarmView (-1 to enter a new record)
                ' Example: deleting row 2 while row 3 is filled makes row 3's record current and
                ' selects 3 - 1 = 2, where that record sits after the reload. If row 3 is empty
                ' instead, row 1 becomes current and selected.
                m_intSelectedRow = l_intCurrentRowIndex - l_intNofLinesShiftLeft
            End If

            g_objFarmListDBManager.DeleteRecord(l_intRowIndexToDelete) 'First delete the record
        End If

        ' The grid is reloaded even when the user answered No.
        m_boolReloadGrid = True
        reload_grid() '... then reload the now updated table
        m_boolReloadGrid = False


    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click

        CloseCommunicationForm()

    End Sub

    Private Sub btnDial_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDial.Click

        Dim l_strMessage As String

        m_boolReConnect = False

        ' An open connection is closed first, and Connect then runs from EnableDialup once the
        ' disconnect wait has passed.
        If mySite.CommunicationStatusIsConnect Then
            l_strMessage = Language.Item("ReDial_Warning")
            ' The translated warning marks its line breaks with #.
            l_strMessage = l_strMessage.Replace("#", ControlChars.CrLf)
            If MessageBox.Show(l_strMessage, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.No Then
                Exit Sub
            End If
            m_boolReConnect = True

            Utilities.WriteLoggerFile("frmConnectInternet", "btnDial_Click", ErrorSeverity.Normal, False, "On redial - Disconnect first", LogLevel.Normal, True, True, "", False, False)
            Disconnect()

        Else
            Connect()
        End If

    End Sub

    Private Sub btnHangUp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHangUp.Click

        ' No reconnect follows unless a redial has set m_boolReConnect.
        Disconnect()

    End Sub

    Private Sub FarmListGrid_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FarmListGrid.CellClick

        m_intSelectedRow = e.RowIndex
        SetSelctedRow()

    End Sub

    Private Sub FarmListGrid_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FarmListGrid.CellDoubleClick

        m_intSelectedRow = e.RowIndex
        ' True makes SetSelctedRow open the add form on a blank row and the edit form on a filled
        ' one.
        SetSelctedRow(True)

    End Sub

    Private Sub FarmListGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FarmListGrid.KeyDown

        If e.KeyCode = Keys.Delete Then
            ' Pressing Delete on a blank row does nothing.
            If Not (IsRowEmpty()) Then btnDeleteRecord.PerformClick()
        End If

    End Sub

    Private Sub FarmListGrid_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles FarmListGrid.RowEnter

        ' Ignores rows entered while a handler reloads the grid; before Load finishes, the handler
        ' only stores the row index.
        If m_boolReloadGrid = True Then Exit Sub

        m_intSelectedRow = e.RowIndex
        If m_boolLoaded Then
            SetSelctedRow()
        End If

    End Sub

End Class
