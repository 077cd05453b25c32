Imports DalnoMex

''' <summary>
''' Collect: the houses and the history tables to collect from this farm (kept in
''' config_set.CollectSetting), Start, and the progress of the collect the site runs (house,
''' table and file bars that clsSite.UpdateCollectForm moves). Abort raises the abort event.
''' </summary>
Public Class frmNewCollect

    ''' <summary>
    ''' Opened by the auto collect: only the selection is edited, nothing is started from here.
    ''' </summary>
    Public ForAutoCollect As Boolean = False

    Private Sub frmNewCollect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Collect")
        btnStart.Text = Language("COMMON_Start")
        btnAbort.Text = Language("COMMON_Abort")
        btnClose.Text = Language("COMMON_Close")
        btnStart.Enabled = Not ForAutoCollect
        btnAbort.Enabled = False
        prgBarFiles.Visible = False
        FillHouses()
    End Sub

    ''' <summary>
    ''' One node a house of the site, with the tables it can collect under it, checked as the farm's
    ''' collect setting has them.
    ''' </summary>
    Private Sub FillHouses()
        tvHouses.Nodes.Clear()
        If mySite Is Nothing Then Exit Sub
        For Each control As cController In mySite.controllers_list
            Dim houseNode As TreeNode = tvHouses.Nodes.Add(control.ControlNumber.ToString, control.ControlNumber.ToString & " - " & control.NameItem)
            houseNode.Tag = CInt(control.ControlNumber)
            If control.AvailableTablesForCollect Is Nothing Then Continue For
            For Each table As KeyValuePair(Of String, String) In control.AvailableTablesForCollect
                Dim tableNode As TreeNode = houseNode.Nodes.Add(table.Key, table.Value)
                tableNode.Checked = config_set.CollectSetting.IsTableSelectedForCollectInHouse(mySite.FarmName, control.ControlNumber, table.Key)
                If tableNode.Checked Then houseNode.Checked = True
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stores the checked houses and tables as the farm's collect setting.
    ''' </summary>
    Private Sub SaveSelection()
        For Each houseNode As TreeNode In tvHouses.Nodes
            Dim tables As New List(Of String)
            For Each tableNode As TreeNode In houseNode.Nodes
                If tableNode.Checked Then tables.Add(tableNode.Name)
            Next
            If houseNode.Checked And tables.Count > 0 Then
                config_set.CollectSetting.AddHouse(mySite.FarmName, CInt(houseNode.Tag), tables)
            Else
                config_set.CollectSetting.RemoveHouse(mySite.FarmName, CInt(houseNode.Tag))
            End If
        Next
        config_set.Save()
    End Sub

    Private Sub tvHouses_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvHouses.AfterCheck
        ' Checking a house checks its tables; unchecking clears them.
        If e.Action = TreeViewAction.Unknown Or e.Node.Parent IsNot Nothing Then Exit Sub
        For Each tableNode As TreeNode In e.Node.Nodes
            tableNode.Checked = e.Node.Checked
        Next
    End Sub

    Private Sub btnStart_Click(sender As Object, e As EventArgs) Handles btnStart.Click
        SaveSelection()
        btnStart.Enabled = False
        btnAbort.Enabled = True
        mySite.StartCollectProcess()
    End Sub

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        EventManagerObj.Raise_Event(clsEventsManager.Events.AbortCollectingProcess, Nothing)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        If ForAutoCollect Then SaveSelection()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The text beside the bars (which table is being collected).
    ''' </summary>
    Public Sub ChangeControlText(ByVal Text As String)
        lblProgressBar.Text = Text
    End Sub

    ''' <summary>
    ''' The site calls this when the collect ends: a new one can start.
    ''' </summary>
    Public Sub CollectProcessDone()
        btnStart.Enabled = Not ForAutoCollect
        btnAbort.Enabled = False
        prgBarFiles.Visible = False
    End Sub

End Class
