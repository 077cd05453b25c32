Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' Registering for the web services as a user does: the main window is up (its start made the
''' manager with no server), Setup > Register For WEB Services opens frmSensorsDBServiceRegister, the
''' user types the server, port, account and password and presses Register.
''' </summary>
<Collection("WinForms")>
Public Class SensorsRegisterFormTests

    <Fact>
    Public Sub RegisterForm_WrongPasswordIsRefused_ThenTheAccountIsRegisteredAndSaved()
        Using objServer As New SensorsStandIn(), objProgram As New ProgramController(<ControllerStandIn Address="127.0.0.1" Port="0"/>)
            Dim intAccount As Integer = objServer.AddAccount("farm", "secret", "Daily History")
            Dim frm As Form = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.frmSensorsDBServiceRegister")), Form)
            Try
                frm.Show()
                Dim strFields As String() = {"txtServerIP1", "127", "txtServerIP2", "0", "txtServerIP3", "0", "txtServerIP4", "1",
                                             "txtPortNumber", CStr(objServer.Port), "txtAccountName", "farm", "txtAccountPwd", "wrong"}
                For i As Integer = 0 To strFields.Length - 1 Step 2
                    frm.Controls.Find(strFields(i), True)(0).Text = strFields(i + 1)
                Next
                CType(frm.Controls.Find("btnRegister", True)(0), Button).PerformClick()
                Dim txtMessage As Control = frm.Controls.Find("txtRegisterMsg", True)(0)
                Assert.True(WaitFor(Function() txtMessage.Text.Contains("Registration Failed")))
                Assert.Contains("Wrong Pwd", txtMessage.Text)
                Assert.Equal(0, CInt(FarmNet.modGlobals.config_set.SensorsUpload_Set.AccountID))

                frm.Controls.Find("txtAccountPwd", True)(0).Text = "secret"
                CType(frm.Controls.Find("btnRegister", True)(0), Button).PerformClick()

                ' The form closes once the account is saved and the site is sent.
                Assert.True(WaitFor(Function() frm.IsDisposed))
                Assert.Equal(intAccount, CInt(FarmNet.modGlobals.config_set.SensorsUpload_Set.AccountID))
                Assert.Equal(objServer.ServerIP, FarmNet.modGlobals.config_set.SensorsUpload_Set.ServerIPAddress)
                Assert.Equal(1, objServer.Store.Table("ClientHousesConfiguration").Rows.Count)
            Finally
                frm.Dispose()
            End Try
        End Using
    End Sub

    Private Shared Function WaitFor(ByVal Condition As Func(Of Boolean)) As Boolean
        Dim objEnd As DateTime = Now.AddSeconds(30)
        Do Until Condition()
            If Now > objEnd Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return True
    End Function

End Class
