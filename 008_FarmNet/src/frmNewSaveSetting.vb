' Lets the user check houses and pick a folder and file name, then starts SaveLoadManager's
' download and follows it through EventManagerObj events. The four handlers are added in Load and
' removed in FormClosed, so a closed form gets no more callbacks. Each handler stores the
' SaveLoadGuiInfo it receives in m_objGuiInfo and hands its control work to RunOnForm, which runs
' it on the form's thread. Start is disabled and Abort enabled while a download runs, and
' ProcessFinish swaps them back.
Imports DalnoMex

''' <summary>
''' Saves the settings of the checked houses to a setting file on the PC (clsSaveAndLoad's
''' download process). The manager sets SaveLoadManager, SettingFileTargetFolder and
''' ExistControllersInSiteIDs before it shows the form; the progress comes back through the
''' save-and-load events with the manager's SaveLoadGuiInfo.
''' </summary>
Public Class frmNewSaveSetting

    ''' <summary>
    ''' Used only by Start, so it must be set before the user presses it.
    ''' </summary>
    Public SaveLoadManager As clsSaveAndLoad
    Private m_listIntExistControllersInSiteIDs As New List(Of Integer)
    ''' <summary>
    ''' Replaced by each progress event and read when the labels are updated.
    ''' </summary>
    Private m_objGuiInfo As clsSaveAndLoad.SaveLoadGuiInfo

    ''' <summary>
    ''' The folder lives only in the text box; setting it before the form is shown prefills the
    ''' field.
    ''' </summary>
    Public Property SettingFileTargetFolder As String
        Get
            Return txtFolder.Text
        End Get
        Set(value As String)
            txtFolder.Text = value
        End Set
    End Property

    Public Property ExistControllersInSiteIDs As List(Of Integer)
        Get
            Return m_listIntExistControllersInSiteIDs
        End Get
        Set(value As List(Of Integer))
            ' The caller's list is kept as given, not copied.
            m_listIntExistControllersInSiteIDs = value
            clbHouses.Items.Clear()
            For Each ID As Integer In value
                ' Each ID goes in as a boxed Integer, checked by default; btnStart reads them back
                ' as Integer.
                clbHouses.Items.Add(ID, True)
            Next
        End Set
    End Property

    Private Sub frmNewSaveSetting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A file name set before showing is kept; otherwise the farm name of the current
        ' connection type is used.
        If txtFileName.Text = "" Then txtFileName.Text = config_set.global_set.FarmName(config_set.comm_set.conn_type)
        AddHandler EventManagerObj.SL_DownloadDataFromControllerStart, AddressOf HouseProcessStart
        AddHandler EventManagerObj.SL_StartReadTable, AddressOf TableProcessStart
        AddHandler EventManagerObj.SL_ReadTableDone, AddressOf TableProcessDone
        AddHandler EventManagerObj.SL_ProcessFinish, AddressOf ProcessFinish
    End Sub

    Private Sub frmNewSaveSetting_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' AddressOf builds delegates equal to those added in Load, so these removals detach them.
        RemoveHandler EventManagerObj.SL_DownloadDataFromControllerStart, AddressOf HouseProcessStart
        RemoveHandler EventManagerObj.SL_StartReadTable, AddressOf TableProcessStart
        RemoveHandler EventManagerObj.SL_ReadTableDone, AddressOf TableProcessDone
        RemoveHandler EventManagerObj.SL_ProcessFinish, AddressOf ProcessFinish
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' The folder browser opens at the folder already typed.
        dlgFolder.SelectedPath = txtFolder.Text
        If dlgFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then txtFolder.Text = dlgFolder.SelectedPath
    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim listSelected As New List(Of Integer)
        For Each ID As Integer In clbHouses.CheckedItems
            listSelected.Add(ID)
        Next
        ' Returns without a message when no house is checked or the folder or file name is blank.
        If listSelected.Count = 0 OrElse txtFolder.Text.Trim = "" OrElse txtFileName.Text.Trim = "" Then Exit Sub
        ' Creates the whole path, and does nothing when the folder already exists.
        IO.Directory.CreateDirectory(txtFolder.Text)
        btnStart.Enabled = False
        btnAbort.Enabled = True
        ' The file name is trimmed here, but the folder is passed as typed.
        SaveLoadManager.StartDownloadControllerTablesToPC(listSelected, txtFolder.Text, txtFileName.Text.Trim)
    End Sub

    ''' <summary>
    ''' The process pauses while the user is asked; No resumes it.
    ''' </summary>
    Private Sub btnAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        EventManagerObj.Raise_Event(clsEventsManager.Events.SL_RequestAbortDownloadProcess)
        If MessageBox.Show("Abort the download?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            EventManagerObj.Raise_Event(clsEventsManager.Events.SL_AbortDownloadProcess)
        Else
            EventManagerObj.Raise_Event(clsEventsManager.Events.SL_ResumeDownloadProcess)
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub HouseProcessStart(ByVal GUIInfo As Object)
        m_objGuiInfo = CType(GUIInfo, clsSaveAndLoad.SaveLoadGuiInfo)
        ' The lambda reads m_objGuiInfo when it runs, so a later event may already have replaced
        ' it.
        RunOnForm(Sub()
                      prgTables.Value = 0
                      ' Value is reset before Maximum changes. Maximum is at least 1, so a house
                      ' with 0 tables still gives a 0 to 1 bar, while 5 tables give 0 to 5.
                      prgTables.Maximum = Math.Max(1, m_objGuiInfo.NumberOfTablesToProcess)
                      UpdateFormInfoLablesAndProgressBar()
                  End Sub)
    End Sub

    Private Sub TableProcessStart(ByVal GUIInfo As Object)
        m_objGuiInfo = CType(GUIInfo, clsSaveAndLoad.SaveLoadGuiInfo)
        RunOnForm(AddressOf UpdateFormInfoLablesAndProgressBar)
    End Sub

    Private Sub TableProcessDone(ByVal GUIInfo As Object)
        m_objGuiInfo = CType(GUIInfo, clsSaveAndLoad.SaveLoadGuiInfo)
        RunOnForm(Sub()
                      ' Steps once per finished table, by the bar's Step, and never beyond
                      ' Maximum.
                      If prgTables.Value < prgTables.Maximum Then prgTables.PerformStep()
                      UpdateFormInfoLablesAndProgressBar()
                  End Sub)
    End Sub

    Private Sub ProcessFinish()
        RunOnForm(Sub()
                      btnStart.Enabled = True
                      btnAbort.Enabled = False
                      ' The bar is filled and the label says Done even if fewer table events
                      ' arrived; the house label keeps its last text.
                      prgTables.Value = prgTables.Maximum
                      lblTableInProcess.Text = "Done"
                  End Sub)
    End Sub

    ''' <summary>
    ''' Shows the house and table in process (the last SaveLoadGuiInfo received).
    ''' </summary>
    Public Sub UpdateFormInfoLablesAndProgressBar()
        ' Public and callable from any thread: it re-queues itself on the form's thread. Through
        ' RunOnForm it is already there.
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(AddressOf UpdateFormInfoLablesAndProgressBar))
            Exit Sub
        End If
        lblHouseInProcess.Text = m_objGuiInfo.HouseNameInProcess
        lblTableInProcess.Text = m_objGuiInfo.TableNameInProcess
    End Sub

    Private Sub RunOnForm(ByVal Work As Action)
        ' A queued event after the form is disposed is dropped instead of touching disposed
        ' controls.
        If Me.IsDisposed Then Exit Sub
        ' BeginInvoke queues the work without making the event's thread wait; on the form's thread
        ' it runs at once.
        If Me.InvokeRequired Then Me.BeginInvoke(Work) Else Work()
    End Sub

End Class
