Imports System.IO
Imports System.Windows.Forms
Imports DalnoMex
Imports MailFtpServer
Imports Xunit

''' <summary>
''' The main window's Application Logs menu: the core log cleared to its archive, and the log
''' mailed to the program's support with the user's subject and message.
''' </summary>
<Collection("WinForms")>
Public Class LogMenuTests

    <Fact>
    Public Sub ClearLogMovesTheCoreLogToTheArchive()
        Using program As New ProgramWindow
            Dim strMarker As String = "before clear " & Guid.NewGuid().ToString("N")
            Utilities.WriteLoggerFile("LogMenuTests", "Clear", 0, 0, strMarker, 0, True, True, "", False, False)
            Dim strLog As String = Directory.GetFiles(modConsts.LogsFolder).Single(Function(f) File.ReadAllText(f).Contains(strMarker))
            program.Click("ResetVelvonoNetLogToolStripMenuItem")
            Assert.DoesNotContain(strMarker, File.ReadAllText(strLog))
            Assert.Contains(Directory.GetFiles(modConsts.LogsFolder & "Archive"), Function(f) File.ReadAllText(f).Contains(strMarker))
        End Using
    End Sub

    ''' <summary>
    ''' Send Log To Velvono opens the mail form with the program's log attached; Send mails it
    ''' through the upload settings' mail server (set to the mail stand-in on this machine).
    ''' </summary>
    <Fact>
    Public Sub TheLogIsMailedToSupportWithTheUsersMessage()
        Dim strMail As String = Path.Combine(Path.GetTempPath(), "logmail_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(strMail, "farm", "secret", cFilesUploaderTests.m_objCertificate)
        objServer.Start()
        Dim strLog As String = Nothing
        Using program As New ProgramWindow
            With FarmNet.modGlobals.config_set
                .FTP_Setting.URL = "127.0.0.1" : .FTP_Setting.Port = CStr(objServer.Port)
                .FTP_Setting.UserName = "farm" : .FTP_Setting.PWD = "secret"
            End With
            ProgramWindow.WhenShown("frmVelvonoLogMail", Sub(frm)
                                                             strLog = ProgramWindow.Find(Of TextBox)(frm, "txtAttach").Text
                                                             File.AppendAllText(strLog, "log line")
                                                             ProgramWindow.Find(Of TextBox)(frm, "txtSubject").Text = "Stops at night"
                                                             ProgramWindow.Find(Of RichTextBox)(frm, "RichTextBox1").Text = "Please look"
                                                             ProgramWindow.Find(Of Button)(frm, "btnSend").PerformClick()
                                                         End Sub)
            program.Click("SendLogToVelvonoToolStripMenuItem")
        End Using
        objServer.Stop()
        Assert.StartsWith(modConsts.LogsFolder, strLog)
        Dim strSent As String = File.ReadAllText(Directory.GetFiles(strMail, "*.eml").Single())
        Assert.Contains("support@vendor.example", strSent)
        Assert.Contains("Stops at night - Farm:", strSent)
        Assert.Contains(Path.GetFileName(strLog), strSent)
        Directory.Delete(strMail, True)
    End Sub

End Class
