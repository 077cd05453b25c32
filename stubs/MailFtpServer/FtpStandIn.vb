' Stand-in for the outside FTP server of 011_FilesUploader. It listens on 127.0.0.1, checks the
' user name and password it was started with, and supports what FtpWebRequest's upload and
' directory creation use (USER, PASS, PWD, CWD, CDUP, TYPE, PASV, STOR, MKD, QUIT), storing the
' files under its root folder.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Accepts FTP control connections on the loopback interface and serves each on its own background
''' thread, keeping per connection the login state, the current directory and at most one passive
''' data listener, which the next STOR uses and then closes. Paths resolve under the root folder
''' given to the constructor.
''' </summary>
Public Class FtpStandIn

    Private m_objListener As TcpListener
    Private m_strRootFolder As String
    Private m_strUserName As String
    Private m_strPassword As String

    ''' <summary>Files are stored under RootFolder; an empty UserName accepts any login.</summary>
    Public Sub New(RootFolder As String, UserName As String, Password As String)
        m_strRootFolder = Path.GetFullPath(RootFolder)
        m_strUserName = UserName
        m_strPassword = Password
        Directory.CreateDirectory(m_strRootFolder)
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
        Dim objPassive As TcpListener = Nothing
        Using Client
            Try
                Dim objStream As NetworkStream = Client.GetStream()
                Dim objReader As New StreamReader(objStream, Encoding.UTF8)
                Dim strUser As String = ""
                Dim boolLoggedIn As Boolean = False
                Dim strCurrent As String = "/"
                Reply(objStream, "220 127.0.0.1 FTP stand-in ready")
                While True
                    Dim strLine As String = objReader.ReadLine()
                    If strLine Is Nothing Then Exit While
                    Dim strCommand As String = strLine.Split(" "c)(0).ToUpperInvariant()
                    Dim strArgument As String = If(strLine.Length > strCommand.Length, strLine.Substring(strCommand.Length + 1), "")
                    If Not boolLoggedIn AndAlso strCommand <> "USER" AndAlso strCommand <> "PASS" AndAlso strCommand <> "QUIT" Then
                        Reply(objStream, "530 Not logged in")
                        Continue While
                    End If
                    ' Only passive uploads are served here: PORT, RETR, MODE and STRU answer 502,
                    ' whereas the FTP standard's minimum implementation includes them.
                    Select Case strCommand
                        Case "USER"
                            strUser = strArgument
                            Reply(objStream, "331 Password required")
                        Case "PASS"
                            If m_strUserName = "" OrElse (strUser = m_strUserName AndAlso strArgument = m_strPassword) Then
                                boolLoggedIn = True
                                Reply(objStream, "230 Logged in")
                            Else
                                Reply(objStream, "530 Login incorrect")
                            End If
                        Case "PWD", "XPWD"
                            Reply(objStream, "257 """ & strCurrent & """ is the current directory")
                        Case "CWD", "XCWD"
                            Dim strPath As String = Combine(strCurrent, strArgument)
                            If Directory.Exists(LocalPath(strPath)) Then
                                strCurrent = strPath
                                Reply(objStream, "250 Directory changed")
                            Else
                                Reply(objStream, "550 No such directory")
                            End If
                        Case "CDUP"
                            strCurrent = Combine(strCurrent, "..")
                            Reply(objStream, "250 Directory changed")
                        ' TYPE is accepted whatever its argument, and STOR writes the bytes as
                        ' they arrive, so ASCII type gets none of the line-ending conversion the
                        ' FTP standard describes.
                        Case "TYPE"
                            Reply(objStream, "200 Type set")
                        Case "PASV"
                            If objPassive IsNot Nothing Then objPassive.Stop()
                            objPassive = New TcpListener(IPAddress.Loopback, 0)
                            objPassive.Start()
                            Dim intPort As Integer = CType(objPassive.LocalEndpoint, IPEndPoint).Port
                            Reply(objStream, "227 Entering Passive Mode (127,0,0,1," & (intPort \ 256) & "," & (intPort Mod 256) & ")")
                        Case "STOR"
                            Dim strFile As String = LocalPath(Combine(strCurrent, strArgument))
                            If objPassive Is Nothing Then
                                Reply(objStream, "425 Use PASV first")
                            ElseIf Not Directory.Exists(Path.GetDirectoryName(strFile)) Then
                                Reply(objStream, "550 No such directory")
                            Else
                                Reply(objStream, "150 Opening data connection")
                                Using objData As TcpClient = objPassive.AcceptTcpClient()
                                    Using objFile As FileStream = File.Create(strFile)
                                        objData.GetStream().CopyTo(objFile)
                                    End Using
                                End Using
                                objPassive.Stop()
                                objPassive = Nothing
                                Reply(objStream, "226 Transfer complete")
                            End If
                        Case "MKD", "XMKD"
                            Dim strPath As String = Combine(strCurrent, strArgument)
                            If Directory.Exists(LocalPath(strPath)) Then
                                Reply(objStream, "550 Directory already exists")
                            Else
                                Directory.CreateDirectory(LocalPath(strPath))
                                Reply(objStream, "257 """ & strPath & """ created")
                            End If
                        Case "NOOP"
                            Reply(objStream, "200 OK")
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
            If objPassive IsNot Nothing Then objPassive.Stop()
        End Using
    End Sub

    ''' <summary>Joins a path to the current one, resolving "." and ".."; never above "/".</summary>
    Private Shared Function Combine(Current As String, Argument As String) As String
        Dim listParts As New List(Of String)
        Dim strPath As String = If(Argument.StartsWith("/"), Argument, Current & "/" & Argument)
        For Each strPart As String In strPath.Split("/"c)
            If strPart = "" OrElse strPart = "." Then Continue For
            If strPart = ".." Then
                If listParts.Count > 0 Then listParts.RemoveAt(listParts.Count - 1)
            Else
                listParts.Add(strPart)
            End If
        Next
        Return "/" & String.Join("/", listParts)
    End Function

    Private Function LocalPath(FtpPath As String) As String
        Return Path.Combine(m_strRootFolder, FtpPath.TrimStart("/"c).Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    Private Shared Sub Reply(Stream As Stream, Text As String)
        Dim bytText As Byte() = Encoding.UTF8.GetBytes(Text & vbCrLf)
        Stream.Write(bytText, 0, bytText.Length)
        Stream.Flush()
    End Sub

End Class
