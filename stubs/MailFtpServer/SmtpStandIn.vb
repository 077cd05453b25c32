' Stand-in for the outside mail server (SMTP) of 011_FilesUploader. It listens on 127.0.0.1,
' offers STARTTLS (self-signed certificate, see ServerCertificate) and AUTH LOGIN/PLAIN, checks
' the user name and password it was started with, and keeps each message it receives, with its
' attachments, as a .eml file in its mail folder.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Public Class SmtpStandIn

    Private m_objListener As TcpListener
    Private m_strMailFolder As String
    Private m_strUserName As String
    Private m_strPassword As String
    Private m_objCertificate As X509Certificate2
    Private Shared ReadOnly m_objLatin1 As Encoding = Encoding.GetEncoding(28591)

    ''' <summary>Messages are written to MailFolder; an empty UserName accepts any login.</summary>
    Public Sub New(MailFolder As String, UserName As String, Password As String, Certificate As X509Certificate2)
        m_strMailFolder = MailFolder
        m_strUserName = UserName
        m_strPassword = Password
        m_objCertificate = Certificate
        Directory.CreateDirectory(MailFolder)
    End Sub

    Public ReadOnly Property Port As Integer
        Get
            Return CType(m_objListener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    ''' <summary>Starts listening on 127.0.0.1:Port (0 takes a free port).</summary>
    Public Sub Start(Optional Port As Integer = 0)
        m_objListener = New TcpListener(IPAddress.Loopback, Port)
        m_objListener.Start()
        Dim objThread As New Thread(AddressOf AcceptLoop)
        objThread.IsBackground = True
        objThread.Start()
    End Sub

    Public Sub [Stop]()
        m_objListener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            While True
                Dim objClient As TcpClient = m_objListener.AcceptTcpClient()
                Dim objThread As New Thread(Sub() Serve(objClient))
                objThread.IsBackground = True
                objThread.Start()
            End While
        Catch ex As Exception
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub Serve(Client As TcpClient)
        Using Client
            Try
                Dim objStream As Stream = Client.GetStream()
                Dim objReader As New StreamReader(objStream, m_objLatin1)
                Dim boolTls As Boolean = False
                Dim boolLoggedIn As Boolean = (m_strUserName = "")
                Dim strFrom As String = ""
                Dim listTo As New List(Of String)
                Reply(objStream, "220 127.0.0.1 mail stand-in ready")
                While True
                    Dim strLine As String = objReader.ReadLine()
                    If strLine Is Nothing Then Exit While
                    Dim strCommand As String = strLine.Split(" "c)(0).ToUpperInvariant()
                    Dim strArgument As String = If(strLine.Length > strCommand.Length, strLine.Substring(strCommand.Length + 1), "")
                    Select Case strCommand
                        Case "EHLO", "HELO"
                            If strCommand = "HELO" Then
                                Reply(objStream, "250 127.0.0.1")
                            ElseIf boolTls Then
                                Reply(objStream, "250-127.0.0.1" & vbCrLf & "250 AUTH LOGIN PLAIN")
                            Else
                                Reply(objStream, "250-127.0.0.1" & vbCrLf & "250-STARTTLS" & vbCrLf & "250 AUTH LOGIN PLAIN")
                            End If
                        Case "STARTTLS"
                            Reply(objStream, "220 Go ahead")
                            Dim objSsl As New SslStream(objStream, False)
                            objSsl.AuthenticateAsServer(m_objCertificate, False, System.Security.Authentication.SslProtocols.Tls12 Or System.Security.Authentication.SslProtocols.Tls11 Or System.Security.Authentication.SslProtocols.Tls, False)
                            objStream = objSsl
                            objReader = New StreamReader(objStream, m_objLatin1)
                            boolTls = True
                        Case "AUTH"
                            Dim strParts As String() = strArgument.Split(" "c)
                            Dim strUser As String
                            Dim strPassword As String
                            If strParts(0).ToUpperInvariant() = "PLAIN" Then
                                Dim strPlain As String = If(strParts.Length > 1, strParts(1), "")
                                If strPlain = "" Then
                                    Reply(objStream, "334 ")
                                    strPlain = objReader.ReadLine()
                                End If
                                ' A reply that is not valid base64, or that has fewer than three
                                ' NUL-separated fields, throws here and the session simply closes
                                ' with no reply; RFC 4954 has a real server answer 501 instead,
                                ' including for a "*" cancel.
                                Dim strFields As String() = FromBase64(strPlain).Split(ChrW(0))
                                strUser = strFields(1)
                                strPassword = strFields(2)
                            Else
                                Reply(objStream, "334 " & Convert.ToBase64String(Encoding.ASCII.GetBytes("Username:")))
                                strUser = FromBase64(objReader.ReadLine())
                                Reply(objStream, "334 " & Convert.ToBase64String(Encoding.ASCII.GetBytes("Password:")))
                                strPassword = FromBase64(objReader.ReadLine())
                            End If
                            If m_strUserName = "" OrElse (strUser = m_strUserName AndAlso strPassword = m_strPassword) Then
                                boolLoggedIn = True
                                Reply(objStream, "235 Authentication successful")
                            Else
                                Reply(objStream, "535 Authentication credentials invalid")
                            End If
                        Case "MAIL"
                            If Not boolLoggedIn Then
                                Reply(objStream, "530 Authentication required")
                            Else
                                strFrom = Address(strArgument)
                                listTo.Clear()
                                Reply(objStream, "250 OK")
                            End If
                        Case "RCPT"
                            Dim strTo As String = Address(strArgument)
                            If strFrom = "" Then
                                Reply(objStream, "503 MAIL first")
                            ElseIf Not strTo.Contains("@") Then
                                Reply(objStream, "501 Bad recipient address")
                            Else
                                listTo.Add(strTo)
                                Reply(objStream, "250 OK")
                            End If
                        Case "DATA"
                            If listTo.Count = 0 Then
                                Reply(objStream, "503 RCPT first")
                            Else
                                Reply(objStream, "354 End data with <CR><LF>.<CR><LF>")
                                Dim objMessage As New StringBuilder()
                                ' The envelope is kept as X-Envelope-From and X-Envelope-To header
                                ' lines, and no Received trace header is added, unlike a real SMTP
                                ' server under RFC 5321.
                                objMessage.Append("X-Envelope-From: " & strFrom & vbCrLf)
                                objMessage.Append("X-Envelope-To: " & String.Join(", ", listTo) & vbCrLf)
                                While True
                                    Dim strData As String = objReader.ReadLine()
                                    If strData Is Nothing OrElse strData = "." Then Exit While
                                    ' Undo the dot-stuffing of lines that start with a dot.
                                    If strData.StartsWith("..") Then strData = strData.Substring(1)
                                    ' Only lines that begin with two dots lose a dot, so a line
                                    ' such as ".x" keeps its dot here, whereas RFC 5321 drops the
                                    ' first dot of every line that begins with one.
                                    objMessage.Append(strData & vbCrLf)
                                End While
                                Dim strFile As String = Path.Combine(m_strMailFolder, DateTime.Now.ToString("yyyyMMdd_HHmmss_fff") & "_" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".eml")
                                ' Written beside it and renamed, so a reader never finds the message half written.
                                File.WriteAllText(strFile & ".tmp", objMessage.ToString(), m_objLatin1)
                                File.Move(strFile & ".tmp", strFile)
                                strFrom = ""
                                listTo.Clear()
                                Reply(objStream, "250 OK message kept")
                            End If
                        Case "RSET"
                            strFrom = ""
                            listTo.Clear()
                            Reply(objStream, "250 OK")
                        Case "NOOP"
                            Reply(objStream, "250 OK")
                        Case "QUIT"
                            Reply(objStream, "221 Bye")
                            Exit While
                        Case Else
                            Reply(objStream, "502 Command not implemented")
                    End Select
                End While
            Catch ex As Exception
                ' The client went away.
            End Try
        End Using
    End Sub

    Private Shared Function Address(Argument As String) As String
        ' "FROM:<a@b>" or "TO:<a@b>" gives a@b.
        Dim intStart As Integer = Argument.IndexOf("<"c)
        Dim intEnd As Integer = Argument.IndexOf(">"c)
        If intStart < 0 OrElse intEnd < intStart Then Return Argument.Substring(Argument.IndexOf(":"c) + 1).Trim()
        Return Argument.Substring(intStart + 1, intEnd - intStart - 1)
    End Function

    Private Shared Function FromBase64(Text As String) As String
        Return Encoding.UTF8.GetString(Convert.FromBase64String(Text))
    End Function

    Private Shared Sub Reply(Stream As Stream, Text As String)
        Dim bytText As Byte() = m_objLatin1.GetBytes(Text & vbCrLf)
        Stream.Write(bytText, 0, bytText.Length)
        Stream.Flush()
    End Sub

End Class
