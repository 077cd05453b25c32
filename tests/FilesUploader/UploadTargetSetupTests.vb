Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The upload target as the user sets it: Setup > FTP / E-Mail > FTP opens
''' frmCollectTargetUploadSetup; Save writes Config.xml, which the next start reads.
''' </summary>
<Collection("WinForms")>
Public Class UploadTargetSetupTests

    <Fact>
    Public Sub TheFTPTargetSavedInTheSetupFormIsReadAtTheNextStart()
        Using farm As New ProgramFarm()
            farm.MainForm = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
            farm.MainForm.Show()
            Using frm As New FarmNet.frmCollectTargetUploadSetup With {.UploaMethod = "FTP"}
                frm.Show()
                For Each arrField As String() In {({"txtFTPAddress", "127.0.0.1"}), ({"txtFTPPortNumber", "2121"}), ({"txtFTPFolder", "North"}), ({"txtFTPUserName", "farm"}), ({"txtFTPPWD", "secret"})}
                    frm.Controls.Find(arrField(0), True)(0).Text = arrField(1)
                Next
                CType(frm.Controls.Find("btnSave", True)(0), Button).PerformClick()
            End Using

            Dim objGetConfigData As MethodInfo = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.modMain").GetMethod("GetConfigData", BindingFlags.Static Or BindingFlags.NonPublic)
            Assert.True(CBool(objGetConfigData.Invoke(Nothing, {modConsts.SettingFolder & "Config"})), farm.Logs())
            With FarmNet.modGlobals.config_set.FTP_Setting
                Assert.Equal({"127.0.0.1", "2121", "North", "farm", "secret"}, { .URL, .Port, .Folder, .UserName, .PWD})
            End With
        End Using
    End Sub

    ''' <summary>
    ''' Setup > FTP / E-Mail > E-Mail shows the addresses ticked for receiving; addresses typed and then
    ''' cancelled leave the stored list as it was, and saved they replace it.
    ''' </summary>
    <Fact>
    Public Sub TheEMailSetupShowsTheReceiversAndKeepsTypedAddressesOnlyWhenSaved()
        Using program As New ProgramWindow("<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><EMail_Setting><AddressesSetting>" &
                                           "<MailAddress_Setting><Address>farm@example.org</Address><SelectedForSendTo>false</SelectedForSendTo></MailAddress_Setting>" &
                                           "<MailAddress_Setting><Address>office@example.org</Address><SelectedForSendTo>true</SelectedForSendTo></MailAddress_Setting>" &
                                           "</AddressesSetting></EMail_Setting></Config>")
            For Each strButton As String In {"btnCancel", "btnSave"}
                Using frm As New FarmNet.frmCollectTargetUploadSetup With {.UploaMethod = "EMail"}
                    frm.Show()
                    Dim txtMail As TextBox = ProgramWindow.Find(Of TextBox)(frm, "txtMailAddress")
                    Assert.Equal("office@example.org", txtMail.Text)
                    txtMail.Text = "vet@example.org"
                    ' The user leaves the box (the form has no focus here, so its LostFocus is raised in code).
                    GetType(Control).GetMethod("OnLostFocus", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(txtMail, {EventArgs.Empty})
                    ProgramWindow.Find(Of Button)(frm, strButton).PerformClick()
                End Using
            Next
            Assert.Equal({"vet@example.org"}, ProgramWindow.Restart().EMail_Setting.AddressesSelectedForReceive())
        End Using
    End Sub

End Class
