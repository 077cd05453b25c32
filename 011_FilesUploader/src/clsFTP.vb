' Uploads each listed file to an FTP server with FtpWebRequest: it first tries to create the
' target folder, then sends each file to the address built from domain, port and folder. Every
' public overload ends in the parameterless UploadFile, which reads the shared definition set and
' must set the credential field before any request is built. The first failure records an error
' code and description and returns False; files sent before it stay on the server.
Imports System.IO
Imports System.Net
Imports System.Collections.Generic
''' <summary>
''' Uploads the files to an FTP server: ftp://Domain:DomainPortNumber/TargetDomainDirectory/name,
''' logging in with the credential of the upload definition.
''' </summary>
Public Class clsFTP
    Inherits clsBaseUploader

    Sub New()
        m_objUploadDefinitionSet = New UploadDefinitionSet()
        m_objUploadDefinitionSet.UploadedFilePath = New List(Of String)
        m_objUploadDefinitionSet.MailTargetAddress = New List(Of String)
        m_strErrorDescription = String.Empty
    End Sub

    Private Function FTPAddress() As String
        Dim strAddress As String = m_objUploadDefinitionSet.Domain
        If Not strAddress.ToLower.StartsWith("ftp://") Then strAddress = "ftp://" & strAddress
        If m_objUploadDefinitionSet.DomainPortNumber <> "" Then strAddress &= ":" & m_objUploadDefinitionSet.DomainPortNumber
        If m_objUploadDefinitionSet.TargetDomainDirectory <> "" Then strAddress &= "/" & m_objUploadDefinitionSet.TargetDomainDirectory.Trim("/"c)
        Return strAddress
    End Function

    ''' <summary>
    ''' Each request uses a new connection (KeepAlive off) and a binary transfer, so file bytes are
    ''' sent unchanged, with no proxy.
    ''' </summary>
    Private Function CreateRequest(Address As String, Method As String) As FtpWebRequest
        Dim objRequest As FtpWebRequest = DirectCast(WebRequest.Create(Address), FtpWebRequest)
        objRequest.Credentials = m_objCredential
        objRequest.Method = Method
        objRequest.KeepAlive = False
        objRequest.UseBinary = True
        objRequest.Proxy = Nothing
        Return objRequest
    End Function

    Public Overrides Function UploadFile() As Boolean
        Dim strFile As String = ""
        Try
            m_strErrorDescription = String.Empty
            m_objCredential = New NetworkCredential(m_objUploadDefinitionSet.CredentialUserName, m_objUploadDefinitionSet.CredentialPassword)

            ' The target folder is created first; a server that already has it refuses, which is
            ' no error.
            If m_objUploadDefinitionSet.TargetDomainDirectory <> "" Then
                Try
                    ' Only status 550 is ignored; any other refusal or network failure reaches the
                    ' outer catch and stops all uploads.
                    CreateRequest(FTPAddress(), WebRequestMethods.Ftp.MakeDirectory).GetResponse().Close()
                Catch ex As WebException When TypeOf ex.Response Is FtpWebResponse AndAlso CType(ex.Response, FtpWebResponse).StatusCode = FtpStatusCode.ActionNotTakenFileUnavailable
                End Try
            End If

            For i As Integer = 0 To UploadedFilePath.Count - 1
                ' As in the mail upload, a missing .xls file is looked for as .xlsx.
                If Not File.Exists(UploadedFilePath(i)) Then
                    ' Replaces every ".xls" in the path and overwrites the list entry. If that
                    ' file is also missing, ReadAllBytes throws and the upload fails.
                    UploadedFilePath(i) = UploadedFilePath(i).Replace(".xls", ".xlsx")
                End If
                ' Held outside the loop so the catch can name the file that failed.
                strFile = UploadedFilePath(i)
                Dim objRequest As FtpWebRequest = CreateRequest(FTPAddress() & "/" & Path.GetFileName(strFile), WebRequestMethods.Ftp.UploadFile)
                ' The whole file is read into memory, which lets ContentLength be set exactly.
                Dim bytContent As Byte() = File.ReadAllBytes(strFile)
                objRequest.ContentLength = bytContent.Length
                Using objStream As Stream = objRequest.GetRequestStream()
                    objStream.Write(bytContent, 0, bytContent.Length)
                End Using
                ' The server's answer arrives only here, so a rejected upload throws at this
                ' point.
                objRequest.GetResponse().Close()
            Next
            Return True
        Catch ex As Exception
            SetErrorCode(ex, UploaderErrorsCodes.GeneralFTPFailore)
            m_strErrorDescription = String.Format("[FTP Server: {0}],[File: {1}],[Error: {2}{3}]", m_objUploadDefinitionSet.Domain & ":" & m_objUploadDefinitionSet.DomainPortNumber, strFile, vbCrLf, ex.ToString())
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the shared set; the credential is rebuilt from it on each call.
    ''' </summary>
    Public Overrides Function UploadFile(UploadDefinitionSet As UploadDefinitionSet) As Boolean
        m_objUploadDefinitionSet = UploadDefinitionSet
        Return UploadFile()
    End Function

    Public Overrides Function UploadFile(Domain As String, DomainPortNumber As String, TargetDomainDirectory As String, FarmName As String, CredentialUserName As String, CredentialPassword As String, UploadedFilePath As String, TargetMailAddress As String, Optional MailSenderName As String = "", Optional MailSubject As String = "", Optional MailBody As String = "") As Boolean
        Dim objSet As New UploadDefinitionSet
        objSet.Domain = Domain
        objSet.DomainPortNumber = DomainPortNumber
        objSet.TargetDomainDirectory = TargetDomainDirectory
        objSet.FarmName = FarmName
        objSet.CredentialUserName = CredentialUserName
        objSet.CredentialPassword = CredentialPassword
        ' Wraps the single path as a one-item list for the loop.
        objSet.UploadedFilePath = New List(Of String) From {UploadedFilePath}
        objSet.MailTargetAddress = New List(Of String)
        Return UploadFile(objSet)
    End Function

End Class
