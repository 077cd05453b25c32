Imports DalnoMex

''' <summary>
''' Loads the settings of a setting file on the PC into the houses (clsSaveAndLoad's upload
''' process): each house of the site takes the settings of the house of the file chosen in its
''' row (none leaves it out). The manager sets SaveLoadManager, SettingFileTargetFolder,
''' ExistControllersInSiteIDs and ExistControllersIDsInFile before it shows the form; the progress
''' comes back through the save-and-load events with the manager's SaveLoadGuiInfo.
''' </summary>
Public Class frmUploadSettingToController

    Public SaveLoadManager As clsSaveAndLoad
    Public SettingFileTargetFolder As String = ""
    Private m_listIntExistControllersInSiteIDs As New List(Of Integer)
    Private m_listIntExistControllersIDsInFile As New List(Of Integer)
    Private m_objGuiInfo As clsSaveAndLoad.SaveLoadGuiInfo
    Private Const NO_HOUSE As String = "-"

    Public Property ExistControllersInSiteIDs As List(Of Integer)
        Get
            Return m_listIntExistControllersInSiteIDs
        End Get
        Set(value As List(Of Integer))
            m_listIntExistControllersInSiteIDs = value
            FillUploadMap()
        End Set
    End Property

    ''' <summary>
    ''' The manager's list of the houses found in the file; it refills this same list when a file
    ''' is parsed.
    ''' </summary>
    Public Property ExistControllersIDsInFile As List(Of Integer)
        Get
            Return m_listIntExistControllersIDsInFile
        End Get
        Set(value As List(Of Integer))
            m_listIntExistControllersIDsInFile = value
            FillUploadMap()
        End Set
    End Property

    ''' <summary>
    ''' One row a house of the site; its choice is the house of the file with the same number,
    ''' when the file holds one.
    ''' </summary>
    Private Sub FillUploadMap()
        grdUploadMap.Columns.Clear()
        grdUploadMap.Rows.Clear()
        grdUploadMap.Columns.Add("colHouse", "House")
        grdUploadMap.Columns(0).ReadOnly = True
        Dim colFromFile As New DataGridViewComboBoxColumn
        colFromFile.Name = "colFromFile"
        colFromFile.HeaderText = "From file house"
        colFromFile.Items.Add(NO_HOUSE)
        For Each ID As Integer In m_listIntExistControllersIDsInFile.Distinct
            colFromFile.Items.Add(CStr(ID))
        Next
        grdUploadMap.Columns.Add(colFromFile)
        For Each ID As Integer In m_listIntExistControllersInSiteIDs
            grdUploadMap.Rows.Add(CStr(ID), If(m_listIntExistControllersIDsInFile.Contains(ID), CStr(ID), NO_HOUSE))
        Next
    End Sub

    ''' <summary>
    ''' Site house number -> house number in the file, for the rows that chose a house.
    ''' </summary>
    Public Function UploadMap() As SortedList(Of Integer, Integer)
        Dim listMap As New SortedList(Of Integer, Integer)
        For Each row As DataGridViewRow In grdUploadMap.Rows
            If CStr(row.Cells(1).Value) <> NO_HOUSE AndAlso CStr(row.Cells(1).Value) <> "" Then
                listMap.Add(CInt(row.Cells(0).Value), CInt(row.Cells(1).Value))
            End If
        Next
        Return listMap
    End Function

    Private Sub frmUploadSettingToController_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AddHandler EventManagerObj.SL_UploadDataToControllerStart, AddressOf HouseProcessStart
        AddHandler EventManagerObj.SL_StartTransmitTableDataToContoller, AddressOf TableProcessStart
        AddHandler EventManagerObj.SL_TransmitingDataToControllerDone, AddressOf TableProcessDone
        AddHandler EventManagerObj.SL_ProcessFinish, AddressOf ProcessFinish
    End Sub

    Private Sub frmUploadSettingToController_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler EventManagerObj.SL_UploadDataToControllerStart, AddressOf HouseProcessStart
        RemoveHandler EventManagerObj.SL_StartTransmitTableDataToContoller, AddressOf TableProcessStart
        RemoveHandler EventManagerObj.SL_TransmitingDataToControllerDone, AddressOf TableProcessDone
        RemoveHandler EventManagerObj.SL_ProcessFinish, AddressOf ProcessFinish
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        dlgOpenFile.InitialDirectory = SettingFileTargetFolder
        If dlgOpenFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        txtFile.Text = dlgOpenFile.FileName
        If SaveLoadManager.ParseSettingFileForUpload(dlgOpenFile.FileName) Then
            FillUploadMap()
        Else
            MessageBox.Show("The setting file could not be read.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub btnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim listMap As SortedList(Of Integer, Integer) = UploadMap()
        If txtFile.Text = "" OrElse listMap.Count = 0 Then Exit Sub
        btnStart.Enabled = False
        btnAbort.Enabled = True
        SaveLoadManager.StartUploadDataToControllerTables(listMap)
    End Sub

    ''' <summary>
    ''' The process pauses while the user is asked; No resumes it.
    ''' </summary>
    Private Sub btnAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        EventManagerObj.Raise_Event(clsEventsManager.Events.SL_RequestAbortUploadProcess)
        If MessageBox.Show("Abort the upload?", Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            EventManagerObj.Raise_Event(clsEventsManager.Events.SL_AbortUploadProcess)
        Else
            EventManagerObj.Raise_Event(clsEventsManager.Events.SL_ResumeUploadProcess)
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub HouseProcessStart(ByVal GUIInfo As Object)
        m_objGuiInfo = CType(GUIInfo, clsSaveAndLoad.SaveLoadGuiInfo)
        RunOnForm(Sub()
                      prgTables.Value = 0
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
                      If prgTables.Value < prgTables.Maximum Then prgTables.PerformStep()
                      UpdateFormInfoLablesAndProgressBar()
                  End Sub)
    End Sub

    Private Sub ProcessFinish()
        RunOnForm(Sub()
                      btnStart.Enabled = True
                      btnAbort.Enabled = False
                      prgTables.Value = prgTables.Maximum
                      lblTableInProcess.Text = "Done"
                  End Sub)
    End Sub

    ''' <summary>
    ''' Shows the house and table in process (the last SaveLoadGuiInfo received).
    ''' </summary>
    Public Sub UpdateFormInfoLablesAndProgressBar()
        If Me.InvokeRequired Then
            Me.BeginInvoke(New Action(AddressOf UpdateFormInfoLablesAndProgressBar))
            Exit Sub
        End If
        lblHouseInProcess.Text = m_objGuiInfo.HouseNameInProcess
        lblTableInProcess.Text = m_objGuiInfo.TableNameInProcess
    End Sub

    Private Sub RunOnForm(ByVal Work As Action)
        If Me.IsDisposed Then Exit Sub
        If Me.InvokeRequired Then Me.BeginInvoke(Work) Else Work()
    End Sub

End Class
