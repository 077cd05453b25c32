' Drives clsFilesUploader and clsMail against local SmtpStandIn and FtpStandIn servers and checks
' what reaches them. For mail that is the *.eml files in a per-test folder; for FTP it is the
' files under the FTP root. Each test starts its own server on a fresh folder, sends, stops the
' server, then reads what arrived or checks the returned error code. CollectedFiles supplies the
' upload input and hands back its bytes, so a test can match them in the mail's base64 attachment
' or in the stored FTP file. All servers share one certificate, made once for the class and
' accepted by the process-wide validation callback set in the shared constructor.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports FilesUploader
Imports MailFtpServer
Imports Xunit

Public Class cFilesUploaderTests

    Private Const USER As String = "farm"
    Private Const PWD As String = "secret"

    ''' <summary>
    ''' One folder under the system temp path per test run. Every server folder and collected file
    ''' is created beneath it, each under its own GUID name, so tests do not share files.
    ''' </summary>
    Private Shared ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "filesuploader_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This is created or loaded once for the class, before the shared constructor body runs. It is
    ''' handed to every SmtpStandIn, so each server presents the certificate the callback compares
    ''' against.
    ''' </summary>
    Friend Shared ReadOnly m_objCertificate As System.Security.Cryptography.X509Certificates.X509Certificate2 = Program.LoadOrCreateCertificate(m_strFolder)

    ''' <summary>
    ''' The callback is process-wide, so it applies to every TLS connection made through
    ''' ServicePointManager once this class is first used. A certificate passes when it has no
    ''' policy errors, or when its SHA-1 hash string equals this certificate's thumbprint.
    ''' </summary>
    Shared Sub New()
        ' The mail stand-in's self-signed certificate is trusted here as the program's machine
        ' would trust it (see README).
        ServicePointManager.ServerCertificateValidationCallback = Function(sender, cert, chain, errors) errors = System.Net.Security.SslPolicyErrors.None OrElse cert.GetCertHashString() = m_objCertificate.Thumbprint
    End Sub

    ''' <summary>A collected Excel file, saved as .xlsx though its collect name says .xls.</summary>
    Private Shared Function CollectedFiles(ByRef Content As Byte()) As List(Of String)
        ' Each call gets its own folder, so a test that collects twice does not write two House1
        ' files into the same place.
        Dim strFolder As String = Path.Combine(m_strFolder, "collect_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(strFolder)
        ' The GUID makes each content unique, so a base64 match in a mail can only come from this
        ' call's file.
        Content = Text.Encoding.ASCII.GetBytes("house 1 collect " & Guid.NewGuid().ToString())
        ' Only House1.xlsx is written, while the returned path ends in .xls. The uploader has to
        ' find the .xlsx beside it, as the assertions on House1.xlsx in the mail and on the FTP
        ' server expect.
        File.WriteAllBytes(Path.Combine(strFolder, "House1.xlsx"), Content)
        Return New List(Of String) From {Path.Combine(strFolder, "House1.xls")}
    End Function

    ''' <summary>
    ''' Yields a loopback port that nothing listens on. Binding to port 0 lets the system pick a
    ''' free port, which is read back and released at once, so a later connection to it is refused.
    ''' </summary>
    Private Shared Function ClosedPort() As String
        Dim objListener As New TcpListener(IPAddress.Loopback, 0)
        objListener.Start()
        Dim intPort As Integer = CType(objListener.LocalEndpoint, IPEndPoint).Port
        objListener.Stop()
        Return intPort.ToString()
    End Function

    <Fact>
    Public Sub MailUploadReachesTheMailServerWithTheAttachment()
        Dim strMailFolder As String = Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(strMailFolder, USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim objUploader As New clsFilesUploader("Email")

        ' As used here, the arguments are host, port, FTP folder (empty for mail), farm name,
        ' user, password, files, receivers, message text and a last empty string.
        Dim boolSent As Boolean = objUploader.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, PWD, CollectedFiles(bytContent),
                                                         New List(Of String) From {"farmer@example.com"}, "Excel Of Collect Result", "")
        objServer.Stop()

        Assert.True(boolSent, objUploader.ErrorDescription)
        ' Single fails the test unless exactly one mail file arrived.
        Dim strMail As String = File.ReadAllText(Directory.GetFiles(strMailFolder, "*.eml").Single())
        Assert.Contains("farmer@example.com", strMail)
        ' The subject joins the message text with the farm name passed to UploadFile.
        Assert.Contains("Excel Of Collect Result - Farm: North", strMail)
        Assert.Contains("House1.xlsx", strMail)
        ' Line breaks are removed because MIME base64 bodies are wrapped into short lines, which
        ' would split the encoded content.
        Assert.Contains(Convert.ToBase64String(bytContent), strMail.Replace(vbCrLf, ""))
    End Sub

    <Fact>
    Public Sub MailUploadOfOneFileToOneAddressReachesTheMailServer()
        Dim strMailFolder As String = Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(strMailFolder, USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim objMail As New clsMail()

        ' clsMail.UploadFile takes one file path and one receiver address rather than lists.
        Dim boolSent As Boolean = objMail.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, PWD, CollectedFiles(bytContent)(0), "farmer@example.com", "", "Collect")
        objServer.Stop()

        Assert.True(boolSent, objMail.ErrorDescription)
        Dim strMail As String = File.ReadAllText(Directory.GetFiles(strMailFolder, "*.eml").Single())
        Assert.Contains("farmer@example.com", strMail)
        Assert.Contains(Convert.ToBase64String(bytContent), strMail.Replace(vbCrLf, ""))
    End Sub

    ''' <summary>
    ''' A mail that failed with its attachment (wrong password), then the next on the same sender:
    ''' it reaches the server (the failed message was dropped, and every later send threw).
    ''' </summary>
    <Fact>
    Public Sub AMailAfterAFailedOneIsSent()
        Dim strMailFolder As String = Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(strMailFolder, USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim objMail As New clsMail()

        ' The wrong password makes the server refuse the first mail; the same clsMail then sends
        ' again with the right one.
        Assert.False(objMail.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, "wrong", CollectedFiles(bytContent)(0), "farmer@example.com", "", "Collect"))
        Dim boolSent As Boolean = objMail.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, PWD, CollectedFiles(bytContent)(0), "farmer@example.com", "", "Collect")
        objServer.Stop()

        Assert.True(boolSent, objMail.ErrorDescription)
        ' Single also shows that the refused mail left no file, so the one mail found is the
        ' second, carrying its own content.
        Assert.Contains(Convert.ToBase64String(bytContent), File.ReadAllText(Directory.GetFiles(strMailFolder, "*.eml").Single()).Replace(vbCrLf, ""))
    End Sub

    ''' <summary>
    ''' Uploads and a send on the same sender, each to another address: each mail goes only to its
    ''' own address (the earlier ones stayed on the message and got every later mail).
    ''' </summary>
    <Fact>
    Public Sub EachMailOnTheSameSenderGoesOnlyToItsOwnAddresses()
        Dim strMailFolder As String = Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(strMailFolder, USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim objMail As New clsMail()

        Assert.True(objMail.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, PWD, CollectedFiles(bytContent)(0), "farmer@example.com", "", "Collect"), objMail.ErrorDescription)
        Assert.True(objMail.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, PWD, CollectedFiles(bytContent)(0), "vet@example.com", "", "Collect"), objMail.ErrorDescription)
        ' SendMail is given no server here, so the test relies on the sender keeping the host,
        ' port and credentials from the UploadFile calls above.
        Assert.True(objMail.SendMail("North", Nothing, New List(Of String) From {"owner@example.com"}, "", "Alarm", "House 1"), objMail.ErrorDescription)
        objServer.Stop()

        ' Files are taken in name order and only their second line, the envelope header, is kept.
        ' The expected array lists one recipient per mail, in send order.
        Dim arrMails As String() = Directory.GetFiles(strMailFolder, "*.eml").OrderBy(Function(x) x).Select(Function(x) File.ReadAllText(x).Split({vbCrLf}, StringSplitOptions.None)(1)).ToArray()
        Assert.Equal({"X-Envelope-To: farmer@example.com", "X-Envelope-To: vet@example.com", "X-Envelope-To: owner@example.com"}, arrMails)
    End Sub

    ''' <summary>
    ''' A send on a new sender, with a sender name: it reaches the server from the program's sender
    ''' address (the stored, unset name replaced the given one and no address could be made).
    ''' </summary>
    <Fact>
    Public Sub AMailSentOnANewSenderReachesTheServer()
        Dim strMailFolder As String = Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New SmtpStandIn(strMailFolder, USER, PWD, m_objCertificate)
        objServer.Start()
        ' SendMail takes no server arguments, so host, port and credentials are set as properties
        ' first.
        Dim objMail As New clsMail() With {.Domain = "127.0.0.1", .DomainPortNumber = objServer.Port.ToString(), .CredentialUserName = USER, .CredentialPassword = PWD}

        Dim boolSent As Boolean = objMail.SendMail("North", Nothing, New List(Of String) From {"farmer@example.com"}, "farm@example.com", "Alarm", "House 1")
        objServer.Stop()

        Assert.True(boolSent, objMail.ErrorDescription)
        Assert.Contains("farmer@example.com", File.ReadAllText(Directory.GetFiles(strMailFolder, "*.eml").Single()))
    End Sub

    ''' <summary>
    ''' A collect mailed with no address selected, and a send to no address: both come back as a
    ''' failed mail, and the workbook is let go (the error text threw on the empty list, so the
    ''' upload threw and kept the workbook open).
    ''' </summary>
    <Fact>
    Public Sub AMailToNoAddressFails()
        Dim objServer As New SmtpStandIn(Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N")), USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim listFiles As List(Of String) = CollectedFiles(bytContent)

        Dim objUploader As New clsFilesUploader("Email")
        ' An empty receiver list has to come back as False with the general mail code rather than
        ' throwing.
        Assert.False(objUploader.UploadFile("127.0.0.1", objServer.Port.ToString(), "", "North", USER, PWD, listFiles, New List(Of String), "Collect", ""))
        Assert.Equal(UploaderErrorsCodes.GeneralMailFailore, objUploader.ErrorCode)
        ' Rewriting the collected path checks that the failed upload holds no open handle on it;
        ' the write would throw if it did.
        File.WriteAllBytes(listFiles(0), bytContent)

        Dim objMail As New clsMail() With {.Domain = "127.0.0.1", .DomainPortNumber = objServer.Port.ToString(), .CredentialUserName = USER, .CredentialPassword = PWD}
        ' The same holds for SendMail with no receivers and no attachments.
        Assert.False(objMail.SendMail("North", Nothing, New List(Of String), "", "Alarm", "House 1"))
        Assert.Equal(UploaderErrorsCodes.GeneralMailFailore, objMail.ErrorCode)
        objServer.Stop()
    End Sub

    ''' <summary>
    ''' A send with an attachment that the server refuses (wrong password): the attached file is
    ''' let go, so it can be written again (it stayed open until the collector ran).
    ''' </summary>
    <Fact>
    Public Sub AFailedSendLetsGoOfItsAttachment()
        Dim objServer As New SmtpStandIn(Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N")), USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        ' SendMail attaches the path as given, so it is pointed at the .xlsx actually written on
        ' disk.
        Dim strFile As String = Path.ChangeExtension(CollectedFiles(bytContent)(0), ".xlsx")
        Dim objMail As New clsMail() With {.Domain = "127.0.0.1", .DomainPortNumber = objServer.Port.ToString(), .CredentialUserName = USER, .CredentialPassword = "wrong"}

        Assert.False(objMail.SendMail("North", New List(Of String) From {strFile}, New List(Of String) From {"farmer@example.com"}, "", "Collect", ""))
        objServer.Stop()

        ' This write succeeds only once the refused send has released the attachment.
        File.WriteAllBytes(strFile, bytContent)
    End Sub

    <Fact>
    Public Sub FtpUploadStoresTheFileInTheTargetFolder()
        Dim strRoot As String = Path.Combine(m_strFolder, "ftp_" & Guid.NewGuid().ToString("N"))
        Dim objServer As New FtpStandIn(strRoot, USER, PWD)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim objUploader As New clsFilesUploader("FTP")

        ' Farms/North names nested folders under the FTP root. The file is expected in Farms\North
        ' under its .xlsx name.
        Dim boolSent As Boolean = objUploader.UploadFile("127.0.0.1", objServer.Port.ToString(), "Farms/North", "North", USER, PWD, CollectedFiles(bytContent),
                                                         New List(Of String), "", "")
        objServer.Stop()

        Assert.True(boolSent, objUploader.ErrorDescription)
        Assert.Equal(bytContent, File.ReadAllBytes(Path.Combine(strRoot, "Farms", "North", "House1.xlsx")))
    End Sub

    <Fact>
    Public Sub FtpFailuresComeBackAsTheirErrorCodes()
        Dim objServer As New FtpStandIn(Path.Combine(m_strFolder, "ftp_" & Guid.NewGuid().ToString("N")), USER, PWD)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim strPort As String = objServer.Port.ToString()

        ' A new uploader for each case keeps one case's error code from carrying into the next.
        Dim objUploader As New clsFilesUploader("FTP")
        Assert.False(objUploader.UploadFile("127.0.0.1", strPort, "", "North", USER, "wrong", CollectedFiles(bytContent), New List(Of String), "", ""))
        Assert.Equal(UploaderErrorsCodes.InvalidCredential, objUploader.ErrorCode)

        objUploader = New clsFilesUploader("FTP")
        ' The server is up and the credentials are right, so only the missing file can fail this
        ' upload.
        Assert.False(objUploader.UploadFile("127.0.0.1", strPort, "", "North", USER, PWD, New List(Of String) From {Path.Combine(m_strFolder, "none.xls")}, New List(Of String), "", ""))
        Assert.Equal(UploaderErrorsCodes.UploadedFileNotFound, objUploader.ErrorCode)
        objServer.Stop()

        ' With the server stopped and a closed port, the connection itself fails, which maps to
        ' the general FTP code.
        objUploader = New clsFilesUploader("FTP")
        Assert.False(objUploader.UploadFile("127.0.0.1", ClosedPort(), "", "North", USER, PWD, CollectedFiles(bytContent), New List(Of String), "", ""))
        Assert.Equal(UploaderErrorsCodes.GeneralFTPFailore, objUploader.ErrorCode)
    End Sub

    <Fact>
    Public Sub MailFailuresComeBackAsTheirErrorCodes()
        Dim objServer As New SmtpStandIn(Path.Combine(m_strFolder, "mail_" & Guid.NewGuid().ToString("N")), USER, PWD, m_objCertificate)
        objServer.Start()
        Dim bytContent As Byte() = Nothing
        Dim strPort As String = objServer.Port.ToString()

        Dim objUploader As New clsFilesUploader("Email")
        ' A receiver that is not an address fails with the general mail code, even though the
        ' server and password are valid.
        Assert.False(objUploader.UploadFile("127.0.0.1", strPort, "", "North", USER, PWD, CollectedFiles(bytContent), New List(Of String) From {"not an address"}, "Collect", ""))
        Assert.Equal(UploaderErrorsCodes.GeneralMailFailore, objUploader.ErrorCode)

        objUploader = New clsFilesUploader("Email")
        ' A wrong password maps to the credential code for mail as it does for FTP.
        Assert.False(objUploader.UploadFile("127.0.0.1", strPort, "", "North", USER, "wrong", CollectedFiles(bytContent), New List(Of String) From {"farmer@example.com"}, "Collect", ""))
        Assert.Equal(UploaderErrorsCodes.InvalidCredential, objUploader.ErrorCode)
        objServer.Stop()

        objUploader = New clsFilesUploader("Email")
        ' A refused connection gives the general mail code, not the credential one.
        Assert.False(objUploader.UploadFile("127.0.0.1", ClosedPort(), "", "North", USER, PWD, CollectedFiles(bytContent), New List(Of String) From {"farmer@example.com"}, "Collect", ""))
        Assert.Equal(UploaderErrorsCodes.GeneralMailFailore, objUploader.ErrorCode)
    End Sub

End Class
