Imports System.IO
Imports DalnoMex

''' <summary>
''' The members of the main window that its own files and the site call: the tables menu of the
''' house in focus, the communication message, the log menu items and the form helpers.
''' </summary>
Partial Friend Class mfrmMain

    ''' <summary>
    ''' Closes the form held in frm, then shows NewForm in its place: modal when Modal is True
    ''' (the caller reads the result after it closes), else modeless.
    ''' </summary>
    Public Sub OpenForm(ByRef frm As Form, NewForm As Form, Optional Modal As Boolean = False)
        CloseForm(frm)
        frm = NewForm
        If Modal Then
            frm.ShowDialog(Me)
        Else
            frm.Show()
        End If
    End Sub

    Public Sub CloseForm(ByRef frm As Form)
        If frm Is Nothing Then Exit Sub
        If Not frm.IsDisposed Then
            frm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills the tables menu (the tree at the side of the setting screen) with the main menus of the
    ''' house in focus, each with its tables under it.
    ''' </summary>
    Public Sub BuildMenuForSelectedController()
        m_treeViewCtrlSubMenuItems.Nodes.Clear()
        If Not PanelTablesMenu.Controls.Contains(m_treeViewCtrlSubMenuItems) Then
            m_treeViewCtrlSubMenuItems.Dock = DockStyle.Fill
            m_treeViewCtrlSubMenuItems.ImageList = ImageListTablesMenu
            PanelTablesMenu.Controls.Add(m_treeViewCtrlSubMenuItems)
            AddHandler m_treeViewCtrlSubMenuItems.AfterSelect, AddressOf TablesMenuAfterSelect
        End If
        If mySite Is Nothing OrElse mySite.m_objHouseInFocus Is Nothing Then Exit Sub
        Dim control As cController = mySite.m_objHouseInFocus.Value
        If Not control.MenuCreated() Then Exit Sub
        For intMain As Integer = 0 To control.NumberOfMainMenuItems - 1
            Dim strMenuKey As String = control.MainMenuItemKey(CByte(intMain))
            Dim mainNode As TreeNode = m_treeViewCtrlSubMenuItems.Nodes.Add(strMenuKey, control.MainMenuItemName(CByte(intMain)))
            For intItem As Integer = 0 To control.NumberOfMenuItems(strMenuKey) - 1
                mainNode.Nodes.Add(control.MenuItemKey(strMenuKey, CByte(intItem)), control.MenuItemName(strMenuKey, CByte(intItem)))
            Next
        Next
        SetMenuPanelWidth()
    End Sub

    ''' <summary>
    ''' Widens the tables menu to its longest item, once per start unless m_boolResetMenuWidth is
    ''' set again.
    ''' </summary>
    Public Sub SetMenuPanelWidth()
        If Not m_boolResetMenuWidth And m_intMenuWidth > 0 Then
            PanelTablesMenu.Width = m_intMenuWidth
            Exit Sub
        End If
        Dim intWidth As Integer = PanelTablesMenu.MinimumSize.Width
        For Each node As TreeNode In m_treeViewCtrlSubMenuItems.Nodes
            intWidth = Math.Max(intWidth, TextRenderer.MeasureText(node.Text, m_treeViewCtrlSubMenuItems.Font).Width + 40)
            For Each subNode As TreeNode In node.Nodes
                intWidth = Math.Max(intWidth, TextRenderer.MeasureText(subNode.Text, m_treeViewCtrlSubMenuItems.Font).Width + 60)
            Next
        Next
        If intWidth > 0 Then
            m_intMenuWidth = intWidth
            PanelTablesMenu.Width = m_intMenuWidth
            m_boolResetMenuWidth = False
        End If
    End Sub

    ''' <summary>
    ''' A table chosen in the tables menu (a node under a main menu) is requested from the house in
    ''' focus.
    ''' </summary>
    Private Sub TablesMenuAfterSelect(sender As Object, e As TreeViewEventArgs)
        If e.Node Is Nothing OrElse e.Node.Parent Is Nothing Then Exit Sub
        m_strLastMainMenuSelectedKey = e.Node.Parent.Name
        m_strSelectedTableKey = e.Node.Name
        m_strSelectedTableName = e.Node.Text
        m_objListSettingTablesGridEventRequest.Clear()
        mySite.SettingModeRequest(m_strLastMainMenuSelectedKey, m_strSelectedTableKey, m_strSelectedTableName, m_objListSettingTablesGridEventRequest)
    End Sub

    ''' <summary>
    ''' Opens again the table last chosen in the tables menu.
    ''' </summary>
    Public Sub ReLoadTable()
        If m_strSelectedTableKey = "" Then Exit Sub
        Dim nodes() As TreeNode = m_treeViewCtrlSubMenuItems.Nodes.Find(m_strSelectedTableKey, True)
        If nodes.Length > 0 Then
            m_treeViewCtrlSubMenuItems.SelectedNode = Nothing
            m_treeViewCtrlSubMenuItems.SelectedNode = nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' Shows the "please wait" message while data goes to or comes from a house.
    ''' </summary>
    Public Sub ShowCommunicationInfoForm(Direction As DataDirection)
        DisplayUserMessage("", 0)
    End Sub

    Public Sub CloseCommunicationInfoForm()
        HideUserMessage()
    End Sub

    ''' <summary>
    ''' Opens a log file (LogsFolder\NAME.Log) with the program the system gives for it.
    ''' </summary>
    Private Sub ViewLog(LogName As String)
        Dim strFile As String = LogsFolder & LogName & ".Log"
        If File.Exists(strFile) Then
            Try
                Process.Start(strFile)
            Catch ex As Exception
                MessageBox.Show(ex.Message.ToString, My.Application.Info.Title)
            End Try
        Else
            MessageBox.Show(strFile, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The program's own log is reset through its logger; the others are archived and emptied.
    ''' </summary>
    Private Sub RestartLog(LogName As String)
        If LogName = "RotenNet" Then
            Utilities.ResetLog()
            Exit Sub
        End If
        Dim strFile As String = LogsFolder & LogName & ".Log"
        If File.Exists(strFile) Then
            Directory.CreateDirectory(LogsFolder & "Archive")
            File.Copy(strFile, LogsFolder & "Archive\" & LogName & "_" & Format(Now, "yyyyMMdd_HHmmss") & ".Log", True)
            File.WriteAllText(strFile, "")
        End If
    End Sub

    ''' <summary>
    ''' True when the house in focus is an AC2000 controller (broiler, breeder or pigs).
    ''' </summary>
    Private Function AC2000FamilyController() As Boolean
        If mySite Is Nothing OrElse mySite.m_objHouseInFocus Is Nothing Then Return False
        Return TypeOf mySite.m_objHouseInFocus.Value Is cControl_AC2000Broiler Or TypeOf mySite.m_objHouseInFocus.Value Is cControl_AC2000Breeder
    End Function

    Private Sub ShowWEBServicesRegistrationForm()
        Dim frmRegister As New frmSensorsDBServiceRegister
        frmRegister.ShowDialog(Me)
    End Sub

End Class
