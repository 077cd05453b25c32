' Shows the modem farm list of the shared farm-list manager in a grid and keeps the manager's
' current record on the grid's current row; every button then acts on that record. ReloadGrid
' switches the manager to the modem list, rebinds the table, titles the columns and hides the
' record ID, then SelectCurrentRow syncs the record and the button states. Dial stores the farm
' name in config_set, names this list as the connection form to reopen and asks the site to dial
' the farm's phone. Add and Edit open frmAddListModem on the current record and reload the grid
' unless it reports cancel.
Imports DalnoMex

''' <summary>
''' The modem farm list: the farms the modem can dial (name and phone), kept by the farm list
''' manager. Dial connects to the selected farm; Add, Edit and Delete change the list through
''' frmAddListModem.
''' </summary>
Friend Class frmModemDial
    Inherits modMain.ConnectionForm

    ''' <summary>
    ''' Position of RecordID in the columns GetActiveListData returns below.
    ''' </summary>
    Const RECORD_ID_COLUMN As Integer = 2

    ''' <summary>
    ''' Grid rows are read back from this table by the grid's current row index.
    ''' </summary>
    Private m_objDtForGrid As New DataTable

    Public Sub New()
        InitializeComponent()
        ' Loaded here too, so the table and the manager's current record exist before Load runs.
        ReloadGrid()
    End Sub

    Private Sub frmModemDial_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Modem_Comm")
        btnDial.Text = Language("COMMON_Modem_Dial")
        btnHangUp.Text = Language("COMMON_Modem_HangUp")
        btnAddRecord.Text = Language("COMMON_Modem_ToolTip3")
        btnDeleteRecord.Text = Language("COMMON_Modem_ToolTip4")
        btnEditRecord.Text = Language("COMMON_Modem_ToolTip5")
        btnExit.Text = Language("COMMON_Modem_ToolTip6")
        ' Dial clears this again before it connects.
        Me.TopMost = True
        ' Bound again now that the form lays out its grid: the columns and the current row are there.
        ReloadGrid()
    End Sub

    Private Sub ReloadGrid()
        g_objFarmListDBManager.ActiveList = clsFarmListDB.enumConnectionModeListType.ModemList
        m_objDtForGrid = g_objFarmListDBManager.GetActiveListData(clsFarmListDB.enumFieldNames.FarmName, clsFarmListDB.enumFieldNames.FarmPhone, clsFarmListDB.enumFieldNames.RecordID)
        FarmListGrid.DataSource = m_objDtForGrid
        ' Headers are set only when all three columns came back. For example, a count of 3 is
        ' greater than 2, so the RecordID column exists and can be hidden.
        If FarmListGrid.Columns.Count > RECORD_ID_COLUMN Then
            FarmListGrid.Columns(0).HeaderText = Language("COMMON_Farm_Name")
            FarmListGrid.Columns(1).HeaderText = Language("COMMON_Phone_Number")
            FarmListGrid.Columns(RECORD_ID_COLUMN).Visible = False
        End If
        SelectCurrentRow()
    End Sub

    Private Function SelectedRecordID() As Integer
        ' -1 means no farm. It covers no current row or a row index past the table's rows, and
        ' every caller tests for it.
        If FarmListGrid.CurrentRow Is Nothing OrElse FarmListGrid.CurrentRow.Index >= m_objDtForGrid.Rows.Count Then Return -1
        Return CInt(m_objDtForGrid.Rows(FarmListGrid.CurrentRow.Index).Item(RECORD_ID_COLUMN))
    End Function

    ''' <summary>
    ''' The farm list's current record follows the selected farm; with none selected it stays (-1
    ''' would begin a new, empty record).
    ''' </summary>
    Private Sub SelectCurrentRow()
        If SelectedRecordID() >= 0 Then g_objFarmListDBManager.SetCurrentRecord(SelectedRecordID())
        EnableRecordButtons()
    End Sub

    Private Sub EnableRecordButtons()
        ' Dial, Edit and Delete need a selected farm. HangUp instead follows the site's link
        ' state, and mySite may still be Nothing.
        Dim boolRecord As Boolean = SelectedRecordID() >= 0
        btnDial.Enabled = boolRecord
        btnEditRecord.Enabled = boolRecord
        btnDeleteRecord.Enabled = boolRecord
        btnHangUp.Enabled = mySite IsNot Nothing AndAlso mySite.CommunicationStatusIsConnect
    End Sub

    ''' <summary>
    ''' CellClick is handled as well, so clicking the row that is already current syncs the manager
    ''' again.
    ''' </summary>
    Private Sub FarmListGrid_SelectionChanged(sender As Object, e As EventArgs) Handles FarmListGrid.SelectionChanged, FarmListGrid.CellClick
        SelectCurrentRow()
    End Sub

    Private Sub FarmListGrid_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles FarmListGrid.CellDoubleClick
        ' RowIndex is -1 on the header row, so a double click there does not dial.
        If e.RowIndex >= 0 Then btnDial.PerformClick()
    End Sub

    Private Sub btnDial_Click(sender As Object, e As EventArgs) Handles btnDial.Click
        ' Synced again so that the manager's FarmName and FarmPhone are those of the selected row.
        SelectCurrentRow()
        If g_objFarmListDBManager.CurrentRowIsEmpty Then Exit Sub
        Me.TopMost = False
        ' The farm name is kept under the current connection type's entry.
        config_set.global_set(config_set.comm_set.conn_type) = g_objFarmListDBManager.FarmName
        NextConnectionFormToOpen = ConnectionFormsType.ModemFarmList
        ' Dials with the farm's phone and the modem port and baud rate from config_set; the
        ' optional arguments between them are left at their defaults.
        mySite.EstablishConnection(g_objFarmListDBManager.FarmPhone, config_set.comm_set.modem_name, config_set.comm_set.baud_rate, , , , , g_objFarmListDBManager.FarmName)
    End Sub

    Private Sub btnHangUp_Click(sender As Object, e As EventArgs) Handles btnHangUp.Click
        mySite.DisconnectConnection()
        ' Refreshes HangUp from the site's new link state.
        EnableRecordButtons()
    End Sub

    Private Sub btnAddRecord_Click(sender As Object, e As EventArgs) Handles btnAddRecord.Click
        ' -1 makes the manager start a new, empty record for the editor to fill.
        g_objFarmListDBManager.SetCurrentRecord(-1)
        EditRecord()
    End Sub

    Private Sub btnEditRecord_Click(sender As Object, e As EventArgs) Handles btnEditRecord.Click
        SelectCurrentRow()
        EditRecord()
    End Sub

    Private Sub EditRecord()
        Using frmEdit As New frmAddListModem
            frmEdit.ShowDialog(Me)
            ' After a cancel, the grid and the manager's current record are left as they were.
            If Not frmEdit.CanceldBtnPressed Then ReloadGrid()
        End Using
    End Sub

    Private Sub btnDeleteRecord_Click(sender As Object, e As EventArgs) Handles btnDeleteRecord.Click
        ' The ID is taken before the question; the message names the manager's FarmName, which
        ' SelectCurrentRow keeps on the same row.
        Dim intRecordID As Integer = SelectedRecordID()
        If intRecordID < 0 Then Exit Sub
        ' The default button is No, so Enter does not delete.
        If MessageBox.Show(Language("COMMON_Question7") & " " & Language("COMMON_Farm") & ": " & g_objFarmListDBManager.FarmName & "?", My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            g_objFarmListDBManager.DeleteRecord(intRecordID)
            ReloadGrid()
        End If
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        ' Closing goes through the connection-form base rather than Me.Close.
        CloseCommunicationForm()
    End Sub

End Class
