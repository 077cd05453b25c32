' The constructor lays out the controls and builds the list of resolution values; Load then fills
' the combo box in that same order and reads the current values from one of two settings sets,
' chosen by CollectSiloEvents. OK writes the controls back into that same set, saves config_set
' and closes; Cancel closes without writing anything. CollectSiloEvents is read in both Load and
' OK, so it has to be set before the form loads and left unchanged while it is open.
Imports DalnoMex

''' <summary>
''' Collect of the main screen: whether the main screen data are written to files, how often, to
''' which folder and with a title line (config_set.main_screen_set); opened for the silo events it
''' sets their collect instead (config_set.DebugSet). OK saves Config.xml.
''' </summary>
Public Class frmCollectMainScreen
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set before Show: the form edits the silo events collect.
    ''' </summary>
    Public CollectSiloEvents As Boolean = False

    Private chkCollect As New CheckBox
    Private cmbResolution As New ComboBox
    ''' <summary>
    ''' The resolutions in cmbResolution's order: an item shows its value's text, the selected
    ''' index picks the value.
    ''' </summary>
    Private m_listResolutions As New List(Of COLLECT_RESULOTION)
    Private txtFolder As New TextBox
    Private WithEvents btnFolder As New Button
    Private chkTitle As New CheckBox
    Private WithEvents btnOk As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(380, 160)
        chkCollect.SetBounds(12, 12, 356, 20)
        cmbResolution.DropDownStyle = ComboBoxStyle.DropDownList
        cmbResolution.SetBounds(12, 38, 200, 21)
        ' Enum.GetValues returns one entry per name, so two names sharing a value would repeat it;
        ' the Contains check keeps each value once, keeping combo item index and list index in
        ' step.
        For Each res As COLLECT_RESULOTION In [Enum].GetValues(GetType(COLLECT_RESULOTION))
            If Not m_listResolutions.Contains(res) Then m_listResolutions.Add(res)
        Next
        txtFolder.SetBounds(12, 66, 300, 20)
        btnFolder.SetBounds(318, 65, 50, 22)
        btnFolder.Text = "..."
        chkTitle.SetBounds(12, 94, 356, 20)
        btnOk.SetBounds(212, 125, 75, 25)
        btnCancel.SetBounds(293, 125, 75, 25)
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
        Me.Controls.AddRange(New Control() {chkCollect, cmbResolution, txtFolder, btnFolder, chkTitle, btnOk, btnCancel})
    End Sub

    Private Sub frmCollectMainScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_Collect_Main_Screen")
        chkCollect.Text = Language("COMMON_Collect")
        chkTitle.Text = Language("COMMON_Collect_With_Title")
        btnOk.Text = Language("COMMON_OK")
        btnCancel.Text = Language("COMMON_Cancel")
        For Each res As COLLECT_RESULOTION In m_listResolutions
            ' Items are added in list order, so item i names m_listResolutions(i); the text key is
            ' built from the value's name.
            cmbResolution.Items.Add(Language("COMMON_CollectResulotion_" & res.ToString))
        Next
        If CollectSiloEvents Then
            chkCollect.Checked = config_set.DebugSet.CollectSiloEvents
            ' IndexOf gives -1 for a stored value that is not in the list, and SelectedIndex -1
            ' leaves no item selected; OK then keeps the stored resolution.
            cmbResolution.SelectedIndex = m_listResolutions.IndexOf(config_set.DebugSet.SiloEventsCollectResolution)
            ' The silo events branch of OK writes only the switch and the resolution, so the
            ' folder and title controls are hidden.
            txtFolder.Visible = False
            btnFolder.Visible = False
            chkTitle.Visible = False
        Else
            chkCollect.Checked = config_set.main_screen_set.DoCollect
            cmbResolution.SelectedIndex = m_listResolutions.IndexOf(config_set.main_screen_set.CollectResolution)
            txtFolder.Text = config_set.main_screen_set.CollectDir
            chkTitle.Checked = config_set.main_screen_set.CollectWithTitle
        End If
    End Sub

    Private Sub btnFolder_Click(sender As Object, e As EventArgs) Handles btnFolder.Click
        Using dlg As New FolderBrowserDialog
            ' The dialog opens on the folder typed so far.
            dlg.SelectedPath = txtFolder.Text
            If dlg.ShowDialog(Me) = DialogResult.OK Then txtFolder.Text = dlg.SelectedPath
        End Using
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If CollectSiloEvents Then
            config_set.DebugSet.CollectSiloEvents = chkCollect.Checked
            If cmbResolution.SelectedIndex >= 0 Then config_set.DebugSet.SiloEventsCollectResolution = m_listResolutions(cmbResolution.SelectedIndex)
        Else
            config_set.main_screen_set.DoCollect = chkCollect.Checked
            If cmbResolution.SelectedIndex >= 0 Then config_set.main_screen_set.CollectResolution = m_listResolutions(cmbResolution.SelectedIndex)
            ' A blank or whitespace-only folder keeps the stored CollectDir; any other text is
            ' stored trimmed.
            If txtFolder.Text.Trim <> "" Then config_set.main_screen_set.CollectDir = txtFolder.Text.Trim
            config_set.main_screen_set.CollectWithTitle = chkTitle.Checked
        End If
        config_set.Save()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
