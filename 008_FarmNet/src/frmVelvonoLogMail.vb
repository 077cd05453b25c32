Public Class frmVelvonoLogMail
    Public AttachFileSelector As New OpenFileDialog
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' The form is only hidden, not closed, so the subject, message and attachment fields stay
        ' readable; the dialog result ends the caller's ShowDialog (under Mono hiding alone leaves
        ' the main window disabled).
        Me.Hide()
        Me.DialogResult = DialogResult.OK
        SendLogMail()
    End Sub

    ''' <summary>
    ''' Mails the subject, message and attached files to the support address of the program's skin
    ''' through the mail sender of the collect uploads (clsMail, with the server and account of
    ''' config_set.FTP_Setting); a failure is shown.
    ''' </summary>
    Private Sub SendLogMail()
        Dim objMail As New FilesUploader.clsMail
        Dim objSet As New FilesUploader.UploadDefinitionSet
        Dim objSkins As New Skin_Setting
        objSkins.init()
        objSet.Domain = config_set.FTP_Setting.URL
        objSet.DomainPortNumber = config_set.FTP_Setting.Port
        objSet.CredentialUserName = config_set.FTP_Setting.UserName
        objSet.CredentialPassword = config_set.FTP_Setting.PWD
        objSet.FarmName = config_set.global_set(config_set.comm_set.conn_type)
        objSet.UploadedFilePath = txtAttach.Text.Split({";"c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        objSet.MailTargetAddress = New List(Of String) From {objSkins.Skins(objSkins.Active_Skin).SupportMail.Replace("mailto:", "")}
        objSet.MailSubject = txtSubject.Text
        objSet.MailBody = RichTextBox1.Text
        If Not objMail.UploadFile(objSet) Then
            MessageBox.Show(objMail.ErrorDescription, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Send is enabled only while the subject is not empty.
    ''' </summary>
    Private Sub txtSubject_TextChanged(sender As Object, e As EventArgs) Handles txtSubject.TextChanged
        If txtSubject.Text <> "" Then
            btnSend.Enabled = True
        Else
            btnSend.Enabled = False
        End If
    End Sub

    Private Sub btnAddAttach_Click(sender As Object, e As EventArgs) Handles btnAddAttach.Click
        AttachFileSelector.Multiselect = True
        If AttachFileSelector.ShowDialog() <> DialogResult.OK Then Exit Sub
        If AttachFileSelector.FileNames.Length > 0 Then
            For Each FilePath As String In AttachFileSelector.FileNames
                ' Paths are separated by ";". Each pick adds to the text already there, so
                ' repeated picks accumulate.
                If txtAttach.Text <> "" Then txtAttach.Text &= ";"
                txtAttach.Text &= FilePath
            Next
        End If
    End Sub

    Private Sub frmVelvonoLogMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AttachFileSelector.FileName = Nothing
        ' The program's log is attached to begin with.
        txtAttach.Text = LogsFolder & My.Application.Info.ProductName & ".Log"
    End Sub

End Class
