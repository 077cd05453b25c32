' Stand-in for the outside mail and FTP servers of 011_FilesUploader: starts SmtpStandIn and
' FtpStandIn on 127.0.0.1 and keeps them running until Enter (or the process is stopped).
'   mono MailFtpServer.exe [--folder DIR] [--smtp-port 2525] [--ftp-port 2121] [--user U] [--password P]
' Mail goes to DIR/mail (*.eml), FTP files to DIR/ftp. The SMTP certificate is DIR/MailFtpServer.pem.
Imports System.IO
Imports System.Security.Cryptography.X509Certificates

Public Module Program

    ''' <summary>
    ''' The self-signed certificate (CN and IP 127.0.0.1) of the SMTP stand-in, made with openssl
    ''' on first use and kept in Folder as MailFtpServer.pem and MailFtpServer.pfx.
    ''' </summary>
    Public Function LoadOrCreateCertificate(Folder As String) As X509Certificate2
        Directory.CreateDirectory(Folder)
        Dim strPem As String = Path.Combine(Folder, "MailFtpServer.pem")
        Dim strKey As String = Path.Combine(Folder, "MailFtpServer.key")
        Dim strPfx As String = Path.Combine(Folder, "MailFtpServer.pfx")
        If Not File.Exists(strPfx) Then
            RunOpenssl("req -x509 -newkey rsa:2048 -nodes -days 3650 -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1 -addext basicConstraints=critical,CA:TRUE -keyout """ & strKey & """ -out """ & strPem & """")
            ' Mono reads PKCS#12 only with the older algorithms.
            RunOpenssl("pkcs12 -export -in """ & strPem & """ -inkey """ & strKey & """ -out """ & strPfx & """ -passout pass: -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1")
        End If
        Return New X509Certificate2(strPfx, "")
    End Function

    Private Sub RunOpenssl(Arguments As String)
        Dim objInfo As New ProcessStartInfo("openssl", Arguments)
        objInfo.UseShellExecute = False
        objInfo.RedirectStandardError = True
        Using objProcess As Process = Process.Start(objInfo)
            Dim strError As String = objProcess.StandardError.ReadToEnd()
            objProcess.WaitForExit()
            If objProcess.ExitCode <> 0 Then Throw New InvalidOperationException("openssl " & Arguments & ": " & strError)
        End Using
    End Sub

    Sub Main(args As String())
        Dim strFolder As String = Path.Combine(Directory.GetCurrentDirectory(), "MailFtpServerData")
        Dim intSmtpPort As Integer = 2525
        Dim intFtpPort As Integer = 2121
        Dim strUser As String = ""
        Dim strPassword As String = ""
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--folder" : strFolder = args(i + 1)
                Case "--smtp-port" : intSmtpPort = CInt(args(i + 1))
                Case "--ftp-port" : intFtpPort = CInt(args(i + 1))
                Case "--user" : strUser = args(i + 1)
                Case "--password" : strPassword = args(i + 1)
            End Select
        Next

        Dim objSmtp As New SmtpStandIn(Path.Combine(strFolder, "mail"), strUser, strPassword, LoadOrCreateCertificate(strFolder))
        Dim objFtp As New FtpStandIn(Path.Combine(strFolder, "ftp"), strUser, strPassword)
        objSmtp.Start(intSmtpPort)
        objFtp.Start(intFtpPort)
        Console.WriteLine("SMTP stand-in on 127.0.0.1:" & objSmtp.Port & ", mail kept in " & Path.Combine(strFolder, "mail"))
        Console.WriteLine("FTP stand-in on 127.0.0.1:" & objFtp.Port & ", files kept in " & Path.Combine(strFolder, "ftp"))
        Console.WriteLine("SMTP certificate: " & Path.Combine(strFolder, "MailFtpServer.pem"))
        If Console.IsInputRedirected Then
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Else
            Console.ReadLine()
        End If
        objSmtp.Stop()
        objFtp.Stop()
    End Sub

End Module
