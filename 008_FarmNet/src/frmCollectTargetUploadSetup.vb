' Lets the user edit either the FTP or the e-mail upload settings held in config_set, depending on
' the upload method set before the form loads. Load calls SetForEmail or SetForFTP, which show the
' matching group boxes, localized captions and current values. Save calls SaveEMail or SaveFTP,
' which copy the fields back into config_set and set m_boolSaveDetails; only then is config_set
' saved and the form closed. E-mail addresses live in m_listTempMail, which is refilled from the
' settings on load and after the address dialog, and rebuilt when the address box loses focus.
Imports System.Net.Mail
Imports DalnoMex

Public Class frmCollectTargetUploadSetup

    ''' <summary>
    ''' These member names, or their numbers, are the only strings the UploaMethod setter can parse.
    ''' </summary>
    Public Enum uploadMethod
        FTP = 0
        EMail = 1
    End Enum

    ''' <summary>
    ''' Set only by a successful SaveEMail or SaveFTP, and never reset, so it decides in
    ''' btnSave_Click whether the config is saved and the form closes.
    ''' </summary>
    Private m_boolSaveDetails As Boolean = False

    ''' <summary>
    ''' Left unset, this is 0 (FTP), so Load shows the FTP layout.
    ''' </summary>
    Private m_enumUploadMethod As uploadMethod

    Private m_listStrFTPSet As List(Of String) = New List(Of String) From {
        "FTPAddress",
        "FTPPortNumber",
        "FTPFolder",
        "FTPUserName",
        "FTPPWD"}

    ''' <summary>
    ''' The addresses written as selected-for-receive on Save, replaced on every refresh from the
    ''' settings and on every LostFocus of txtMailAddress.
    ''' </summary>
    Private m_listTempMail As New List(Of String)

    ''' <summary>
    ''' Nothing means SaveEMail leaves the stored address list untouched.
    ''' </summary>
    Private m_listTempMailSetting As List(Of MailAddress_Setting) = Nothing

    Public WriteOnly Property UploaMethod As String
        Set(ByVal value As String)
            ' Must run before Load, which reads the field; Enum.Parse is case-sensitive and throws
            ' for any text that is not a member name or a number.
            m_enumUploadMethod = System.Enum.Parse(m_enumUploadMethod.GetType(), value)
        End Set
    End Property

    Private Sub frmCollectTargetUploadSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Select Case m_enumUploadMethod
            Case uploadMethod.EMail
                SetForEmail()
            Case uploadMethod.FTP
                SetForFTP()
        End Select
    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Assigning rather than OR-ing leaves only 0x200, the Win32 CS_NOCLOSE style, which
            ' disables the window's close command.
            cp.ClassStyle = &H200
            Return cp
        End Get
    End Property

    Private Sub SetForEmail()
        Me.grpEmailDetails.Visible = True
        Me.grpFTPServerDetails.Visible = False
        Me.grpFTPLogingDetails.Visible = False

        Me.Icon = New Icon(SkinFolder & "CommonIcons\email.ico")

        Me.Text = Language("COMMON_EMail")

        Me.grpEmailDetails.Text = Language("COMMON_EmailDetails")

        Me.btnMailAddress.Text = Language("COMMON_EmailAddress") & "..."
        Me.lblMailSubject.Text = Language("COMMON_EmailSubject")

        ShowSelectedMailAddressesForReceive()

        ' The FTP groups are hidden, so the buttons move to 15 px below the e-mail group and the
        ' form shrinks to fit them.
        btnSave.Top = grpEmailDetails.Top + grpEmailDetails.Height + 15
        btnCancel.Top = btnSave.Top
        Me.Height = btnSave.Top + btnSave.Height + 35

        txtMailSubject.Text = config_set.EMail_Setting.Subject
    End Sub

    Private Sub ShowSelectedMailAddressesForReceive()
        txtMailAddress.Text = ""
        For i As Integer = 0 To config_set.EMail_Setting.AddressesSelectedForReceive().Count - 1
            If txtMailAddress.Text <> "" Then txtMailAddress.Text &= ";"
            txtMailAddress.Text &= config_set.EMail_Setting.AddressesSelectedForReceive()(i)
        Next
        m_listTempMail.Clear()
        m_listTempMail.AddRange(config_set.EMail_Setting.AddressesSelectedForReceive())
        ' Drops any list staged by LostFocus so a later Save keeps the addresses just reloaded.
        m_listTempMailSetting = Nothing
    End Sub

    Private Sub SetForFTP()
        Me.grpEmailDetails.Visible = False
        Me.grpFTPServerDetails.Visible = True
        Me.grpFTPLogingDetails.Visible = True

        Me.Icon = New Icon(SkinFolder & "CommonIcons\ftp.ico")

        Me.Text = Language("COMMON_FTP")

        Me.grpFTPServerDetails.Text = Language("COMMON_FTPServerDetails")

        Me.grpFTPLogingDetails.Text = Language("COMMON_FTPLogIn")

        Me.lblFTPAddress.Text = Language("COMMON_FTPAddress")
        Me.lblFTPFolder.Text = Language("COMMON_FTPFolder")
        Me.lblFTPPortNumber.Text = Language("COMMON_FTPPortNumber")

        Me.lblFTPPWD.Text = Language("COMMON_FTPPWD")
        Me.lblFTPUserName.Text = Language("COMMON_FTPUserName")

        txtFTPAddress.Text = config_set.FTP_Setting.URL
        txtFTPFolder.Text = config_set.FTP_Setting.Folder
        txtFTPPortNumber.Text = config_set.FTP_Setting.Port
        txtFTPPWD.Text = config_set.FTP_Setting.PWD
        txtFTPUserName.Text = config_set.FTP_Setting.UserName
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Select Case m_enumUploadMethod
            Case uploadMethod.EMail
                SaveEMail()
            Case uploadMethod.FTP
                SaveFTP()
        End Select

        ' A failed FTP check leaves the flag false, so the form stays open for correction.
        If Me.m_boolSaveDetails Then
            config_set.Save()
            Me.Close()
        End If
    End Sub

    Private Sub SaveEMail()
        ' Takes the pieces split out on the last LostFocus of txtMailAddress, or the addresses
        ' last shown from the settings.
        If m_listTempMailSetting IsNot Nothing Then
            config_set.EMail_Setting.AddressesSetting.Clear()
            Try
                config_set.EMail_Setting.AddressesSetting.AddRange(m_listTempMailSetting)
            Catch ex As Exception

            End Try
        End If
        config_set.EMail_Setting.AddressesSelectedForReceive().Clear()
        config_set.EMail_Setting.AddressesSelectedForReceive().AddRange(m_listTempMail)
        ' The sender is blanked on every e-mail save.
        config_set.EMail_Setting.Sender = ""
        config_set.EMail_Setting.Subject = txtMailSubject.Text
        m_boolSaveDetails = True
    End Sub

    Private Sub SaveFTP()
        Dim strError As String = ""
        ' Only an empty address is rejected; port, folder and login are stored as typed.
        If txtFTPAddress.Text = "" Then strError = ":" & vbCrLf & Language("COMMON_FTPInvalidURL")
        If strError <> "" Then
            MessageBox.Show(Language("COMMON_InvalidParams") & strError, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            config_set.FTP_Setting.URL = txtFTPAddress.Text
            config_set.FTP_Setting.Port = txtFTPPortNumber.Text
            config_set.FTP_Setting.Folder = txtFTPFolder.Text

            config_set.FTP_Setting.UserName = txtFTPUserName.Text
            config_set.FTP_Setting.PWD = txtFTPPWD.Text
            m_boolSaveDetails = True
        End If
    End Sub

    Private Function ValidMailAddress(ByVal MailAddress As String) As Boolean
        Try
            ' The MailAddress constructor throws on malformed or empty text, and any exception
            ' counts as invalid.
            Dim m As MailAddress = New MailAddress(MailAddress)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub btnMailAddress_Click(sender As Object, e As EventArgs) Handles btnMailAddress.Click
        Dim frmMailAddres As New frmMailAddress
        ' Shown modally; afterwards the box and lists are reloaded from the settings the dialog
        ' may have changed.
        frmMailAddres.ShowDialog()
        ShowSelectedMailAddressesForReceive()
    End Sub

    Private Sub txtMailAddress_LostFocus(sender As Object, e As EventArgs) Handles txtMailAddress.LostFocus
        Dim listSeperator As New List(Of String) From {";", ",", ":"}
        Dim strSeperator As String = ""
        Dim strValidAddresses As String = ""
        Dim strInValidAddresses As String = ""
        Dim mailSetting As New List(Of MailAddress_Setting)
        Dim item As MailAddress_Setting


        m_listTempMail.Clear()

        ' Empty text leaves m_listTempMail empty, so a Save would clear the receive list.
        If txtMailAddress.Text <> "" Then
            For Each sep As String In listSeperator
                If txtMailAddress.Text.Contains(sep) Then
                    m_listTempMail.AddRange(txtMailAddress.Text.Split(sep))
                    strSeperator = sep
                    Exit For
                End If
            Next

            ' No separator found, so the whole text is treated as one address.
            If m_listTempMail.Count = 0 Then
                m_listTempMail.Add(txtMailAddress.Text)
            End If

            For Each strMail As String In m_listTempMail
                If ValidMailAddress(strMail) Then
                    If strValidAddresses <> "" Then strValidAddresses &= strSeperator
                    strValidAddresses &= strMail
                    item = New MailAddress_Setting
                    item.Address = strMail
                    item.SelectedForSendTo = True
                    mailSetting.Add(item)
                Else
                    If strInValidAddresses <> "" Then strInValidAddresses &= vbCrLf
                    strInValidAddresses &= strMail
                End If
            Next
        End If

        ' On this path the staged list in m_listTempMailSetting is not replaced, and focus returns
        ' to the box.
        If strInValidAddresses <> "" Then
            MessageBox.Show(Language("COMMON_InvalidMailAddr") & ": " & strInValidAddresses, My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            txtMailAddress.Text = strValidAddresses
            txtMailAddress.Focus()
        Else
            If strValidAddresses <> "" Then
                txtMailAddress.Text = strValidAddresses
                ' Holds the typed addresses, each marked SelectedForSendTo, to replace the whole
                ' stored address list on Save.
                m_listTempMailSetting = mailSetting
            End If
        End If
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs) Handles btnHelp.Click
        ' The localized help text uses "~" to mark its line breaks.
        MessageBox.Show(Language("COMMON_FTPHelp").ToString.Replace("~", vbCrLf), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
End Class
