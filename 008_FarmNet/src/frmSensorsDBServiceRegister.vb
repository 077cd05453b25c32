' Dialog that collects a sensors-database server address, port and account credentials, registers
' them with g_objSensorsDBManager on a background thread and, on success, stores the results in
' config_set.SensorsUpload_Set. Load pre-fills the fields from the saved settings, KeyUp moves
' focus across the four address boxes, and TextChanged rebuilds m_strServerIP and enables Register
' once the required fields are filled. btnRegister_Click copies the credentials and starts
' Register, which raises RegEnd. RegisterEnd moves back to the UI thread to either save and close
' or show the failure text.
Imports System.Threading

Public Class frmSensorsDBServiceRegister

    ''' <summary>
    ''' Passed to RegisterForServices on the worker thread; on failure it becomes the suffix of a
    ''' COMMON_WCF_ language key.
    ''' </summary>
    Private m_strRegistrationErrorMsg As String
    ''' <summary>
    ''' Address in the form a.b.c.d:port, rebuilt by CheckRegistrationFields and read by Register.
    ''' </summary>
    Private m_strServerIP As String
    Private m_objTestThread As Thread
    ''' <summary>
    ''' Name and password are copied here on the UI thread, so Register does not read controls from
    ''' its worker thread.
    ''' </summary>
    Private m_strAccountName As String
    Private m_strAccountPwd As String

    Private Sub frmWEBServiceAccount_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Stays disabled until CheckRegistrationFields finds every required field non-empty.
        btnRegister.Enabled = False

        ' RegEnd is raised from the worker thread by Register, so RegisterEnd must marshal before
        ' touching controls.
        AddHandler RegEnd, AddressOf RegisterEnd

        lblAccount.Text = CStr(Language("COMMON_AccountName"))
        lblCrPwd.Text = CStr(Language("COMMON_AccountCRPwd"))
        Text = CStr(Language("COMMON_ServerRegister"))
        btnCancel.Text = CStr(Language("COMMON_Cancel"))
        lblWaitForRegister.Text = CStr(Language("COMMON_WaitForRegister"))

        txtServerIP1.Focus()

        If config_set.SensorsUpload_Set.ServerIP <> "" Then
            Dim lastOctet As String = config_set.SensorsUpload_Set.ServerIP.Split("."c)(3)
            If lastOctet.Contains(":") Then
                lastOctet = lastOctet.Substring(0, lastOctet.IndexOf(":"))
            End If
            txtServerIP1.Text = config_set.SensorsUpload_Set.ServerIP.Split("."c)(0)
            txtServerIP2.Text = config_set.SensorsUpload_Set.ServerIP.Split("."c)(1)
            txtServerIP3.Text = config_set.SensorsUpload_Set.ServerIP.Split("."c)(2)
            txtServerIP4.Text = lastOctet
        End If

        If g_objSensorsDBManager.IsActive Then
            ' The first "~" becomes the account name and the next "~" becomes the account ID,
            ' because each Replace is limited to one occurrence.
            txtRegisterMsg.Text = Strings.Replace(Strings.Replace(Language("COMMON_CurrentAccountConnected").ToString(), "~", config_set.SensorsUpload_Set.AccountName, 1, 1), "~", CStr(CInt(config_set.SensorsUpload_Set.AccountID)), 1, 1)
        End If

        If config_set.SensorsUpload_Set.ServerPortNumber <> 0 Then
            txtPortNumber.Text = CStr(CInt(config_set.SensorsUpload_Set.ServerPortNumber))
        End If

        If config_set.SensorsUpload_Set.AccountName <> "" Then
            txtAccountName.Text = config_set.SensorsUpload_Set.AccountName
        End If

    End Sub

    Private Sub txtServerIP_KeyUp(sender As Object, e As KeyEventArgs) Handles txtServerIP1.KeyUp, txtServerIP2.KeyUp, txtServerIP3.KeyUp, txtServerIP4.KeyUp

        ' Navigation and deletion keys leave the box alone.
        If e.KeyCode = Keys.Tab Then Exit Sub
        If e.KeyCode = Keys.Back Then Exit Sub
        If e.KeyCode = Keys.Delete Then Exit Sub

        Dim strLastChar As String
        ' An empty box is treated as if "." were typed, so it only advances focus.
        If e.KeyCode = Keys.Space Then
            strLastChar = " "
        ElseIf CType(sender, TextBox).Text = "" Then
            strLastChar = "."
        Else
            strLastChar = CType(sender, TextBox).Text.Substring(CType(sender, TextBox).Text.Length - 1, 1)
        End If

        If Not IsNumeric(strLastChar) Then
            e.SuppressKeyPress = True
            ' A separator, or a fourth character, ends the octet: for example "19." loses the "."
            ' and focus jumps to the next box, and "12a" becomes "12" and advances.
            If (strLastChar = ".") Or (strLastChar = " ") Or (CType(sender, TextBox).Text.Length >= 3) Then
                Select Case DirectCast(sender, TextBox).Name
                    Case "txtServerIP1"
                        txtServerIP1.Text = txtServerIP1.Text.Replace(strLastChar, "")
                        txtServerIP2.Focus()
                        txtServerIP2.Select()

                    Case "txtServerIP2"
                        txtServerIP2.Text = txtServerIP2.Text.Replace(strLastChar, "")
                        txtServerIP3.Focus()
                        txtServerIP3.Select()

                    Case "txtServerIP3"
                        txtServerIP3.Text = txtServerIP3.Text.Replace(strLastChar, "")
                        txtServerIP4.Focus()
                        txtServerIP4.Select()

                    Case "txtServerIP4"
                        txtServerIP4.Text = txtServerIP4.Text.Replace(strLastChar, "")
                        txtPortNumber.Focus()
                        txtPortNumber.Select()

                End Select

            Else
                ' Any other non-digit in a shorter entry is dropped, for example "1a" becomes "1"
                ' and focus stays.
                CType(sender, TextBox).Text = CType(sender, TextBox).Text.Substring(0, CType(sender, TextBox).Text.Length - 1)
            End If
        Else
            ' Three digits fill an octet, so extra characters are cut and focus moves on
            ' automatically.
            If CType(sender, TextBox).Text.Length >= 3 Then
                CType(sender, TextBox).Text = CType(sender, TextBox).Text.Substring(0, 3)
                Select Case DirectCast(sender, TextBox).Name
                    Case "txtServerIP1"
                        txtServerIP2.Focus()
                        txtServerIP2.Select()

                    Case "txtServerIP2"
                        txtServerIP3.Focus()
                        txtServerIP3.Select()

                    Case "txtServerIP3"
                        txtServerIP4.Focus()
                        txtServerIP4.Select()

                    Case "txtServerIP4"
                        txtPortNumber.Focus()
                        txtPortNumber.Select()

                End Select
            End If
        End If

    End Sub

    Private Sub CheckRegistrationFields(sender As Object, e As EventArgs) Handles txtServerIP1.TextChanged, txtServerIP2.TextChanged, txtServerIP3.TextChanged, txtServerIP4.TextChanged, txtAccountPwd.TextChanged, txtAccountName.TextChanged, txtPortNumber.TextChanged

        btnRegister.Enabled = False
        ' The port is not required, so an empty port yields an address ending in ":".
        If txtServerIP1.Text <> "" And txtServerIP2.Text <> "" And txtServerIP3.Text <> "" And txtServerIP4.Text <> "" _
        And txtAccountPwd.Text <> "" And txtAccountName.Text <> "" Then
            btnRegister.Enabled = True
            m_strServerIP = String.Format("{0}{1}{2}{1}{3}{1}{4}:{5}", txtServerIP1.Text, ".", txtServerIP2.Text, txtServerIP3.Text, txtServerIP4.Text, txtPortNumber.Text)
        End If
    End Sub


    Private Sub btnRegister_Click(sender As Object, e As EventArgs) Handles btnRegister.Click
        picSpinner.Visible = True
        txtRegisterMsg.Text = ""
        lblWaitForRegister.Visible = True
        m_strAccountName = txtAccountName.Text
        m_strAccountPwd = txtAccountPwd.Text
        ' Background thread so the form keeps responding while registration runs, and it does not
        ' keep the process alive if the form is closed.
        m_objTestThread = New Thread(AddressOf Register)
        m_objTestThread.IsBackground = True
        m_objTestThread.Start()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub Register()

        If g_objSensorsDBManager.RegisterForServices(m_strServerIP, m_strAccountName, m_strAccountPwd, m_strRegistrationErrorMsg) Then
            RaiseEvent RegEnd(True)
        Else
            RaiseEvent RegEnd(False)
        End If

    End Sub

    Public Delegate Sub RegisterEndDelegate(ByVal Success As Boolean)
    Private Event RegEnd(ByVal Success As Boolean)
    Private Sub RegisterEnd(ByVal Success As Boolean)
        ' Invoke runs this same method again on the UI thread and waits for it.
        If Me.InvokeRequired Then
            Me.Invoke(New RegisterEndDelegate(AddressOf RegisterEnd), Success)
        Else
            lblWaitForRegister.Visible = False
            If Success Then

                config_set.SensorsUpload_Set.WCFVersion = g_objSensorsDBManager.WCFVersion
                config_set.SensorsUpload_Set.AccountID = CShort(g_objSensorsDBManager.AccountID)
                config_set.SensorsUpload_Set.ServerIP = g_objSensorsDBManager.ServerIP

                config_set.SensorsUpload_Set.ServerCultureName = g_objSensorsDBManager.ServerCulruteObj.m_strServerCultureName
                config_set.SensorsUpload_Set.ServerDatePattern = g_objSensorsDBManager.ServerCulruteObj.m_strServerDatePattern
                config_set.SensorsUpload_Set.ServerDateSeperator = g_objSensorsDBManager.ServerCulruteObj.m_strServerDateSeperator

                ' The server IP from the manager may include ":port", and only the address part is
                ' saved because the port is stored separately.
                If config_set.SensorsUpload_Set.ServerIP.Contains(":") Then
                    config_set.SensorsUpload_Set.ServerIP = config_set.SensorsUpload_Set.ServerIP.Substring(0, g_objSensorsDBManager.ServerIP.IndexOf(":"))
                End If
                ' Val turns an empty or non-numeric port into 0, which Load treats as "no saved
                ' port".
                config_set.SensorsUpload_Set.ServerPortNumber = CShort(Val(txtPortNumber.Text))

                config_set.global_set.DebugAcc1 = "!@#~1958" & txtAccountPwd.Text
                config_set.SensorsUpload_Set.AccountName = txtAccountName.Text
                ' Settings are saved before the site configuration upload, so they persist even if
                ' the upload does not finish.
                config_set.Save()

                g_objSensorsDBManager.UploadSiteConfigurationToServer(mySite.SiteControllersList)
                Close()
            Else
                picSpinner.Visible = False
                ' The error key selects a localized message, and "^" in that text marks line
                ' breaks.
                txtRegisterMsg.Text = "Registration Failed:" & vbCrLf & Language("COMMON_WCF_" & m_strRegistrationErrorMsg).replace("^", vbCrLf)
            End If
        End If
    End Sub

End Class
