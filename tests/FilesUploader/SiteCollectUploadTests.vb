' Runs a collect's e-mail upload from start to finish. A local SMTP server is started, the site
' object is given a farm name, and the farm's collect preferences, upload target and recipient are
' set in the global configuration. Two collect events then report an Excel file saved for house 1.
' The test looks for the message as an .eml file in the server's mail folder and keeps window
' messages pumping while it waits. The configuration must be complete before the events are
' raised.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports FarmNet
Imports MailFtpServer
Imports Xunit

''' <summary>
''' The collect's upload as the site runs it: the farm's collect is set to e-mail and the upload
''' target (Config's FTP_Setting) is the mail stand-in on 127.0.0.1; when the collect reports the
''' house's Excel file saved (CollectSaveToFileStart, CollectSaveToFileDone), clsSite mails it
''' through clsFilesUploader.
''' </summary>
<Collection("WinForms")>
Public Class SiteCollectUploadTests

    <Fact>
    Public Sub ACollectSetToMailSendsItsExcelFileToTheMailServer()
        Dim strFolder As String = Path.Combine(Path.GetTempPath(), "siteupload_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(Path.Combine(strFolder, "mail"), "farm", "secret", cFilesUploaderTests.m_objCertificate)
        objServer.Start()
        Using objProgram As New ProgramController(<ControllerStandIn Address="127.0.0.1" Port="0"/>)
            ' The reflection flags cover public and non-public statics, so the field is found
            ' whatever its visibility; the farm name matches the "North" used by the collect
            ' settings below.
            Dim objSite As Object = GetType(modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
            objSite.GetType().GetField("m_strFarmName", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(objSite, "North")
            With modGlobals.config_set
                .CollectSetting.AddFarm("North")
                .CollectSetting.AddHouse("North", 1, New List(Of String) From {"Daily History"})
                Dim objPreferences As CollectPreferences = .CollectSetting.FarmCollectPreferences("North")
                objPreferences.SelectedUploadMethod = "Email"
                .CollectSetting.UpdateFarmCollectPreferences("North", objPreferences)
                ' The upload target is the local server's own port, and these credentials match
                ' the ones the server was started with.
                .FTP_Setting.URL = "127.0.0.1" : .FTP_Setting.Port = CStr(objServer.Port)
                .FTP_Setting.UserName = "farm" : .FTP_Setting.PWD = "secret"
                .EMail_Setting.AddressesSetting.Add(New MailAddress_Setting With {.Address = "farmer@example.com", .SelectedForSendTo = True})
            End With
            Dim strExcel As String = Path.Combine(strFolder, "House1.xlsx")
            File.WriteAllText(strExcel, "house 1 collect")

            ' The payload gives the file type, house number and path, separated by semicolons;
            ' Start is raised before Done.
            modGlobals.EventManagerObj.Raise_Event(clsEventsManager.Events.CollectSaveToFileStart, "Excel;1;" & strExcel)
            modGlobals.EventManagerObj.Raise_Event(clsEventsManager.Events.CollectSaveToFileDone, "Excel;1;" & strExcel)

            Dim strMail As String = Nothing
            Dim objEnd As DateTime = Now.AddSeconds(30)
            ' Checks every 50 ms and calls DoEvents so handlers on the window thread can run; if
            ' no message arrives within 30 seconds, strMail stays Nothing and the NotNull
            ' assertion fails.
            Do While strMail Is Nothing AndAlso Now < objEnd
                Application.DoEvents()
                Threading.Thread.Sleep(50)
                ' The mail folder may not exist before the first message arrives, so an empty
                ' array is used until it does.
                Dim arrFiles As String() = If(Directory.Exists(Path.Combine(strFolder, "mail")), Directory.GetFiles(Path.Combine(strFolder, "mail"), "*.eml"), New String() {})
                If arrFiles.Length > 0 Then strMail = File.ReadAllText(arrFiles(0))
            Loop
            ' The server is stopped before the assertions, so it stops whether or not they pass.
            objServer.Stop()
            Assert.NotNull(strMail)
            Assert.Contains("farmer@example.com", strMail)
            Assert.Contains("Farm: North", strMail)
            Assert.Contains("House1.xlsx", strMail)
        End Using
    End Sub

End Class
