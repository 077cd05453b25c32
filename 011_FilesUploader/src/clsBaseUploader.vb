' Abstract base that every uploader builds on through the IUploader interface. Each settings
' property reads and writes straight through to the upload definition set, so UploadDefinitionSet
' must be assigned before any of them is used. Subclasses supply the three UploadFile overloads
' and may override SendMail. After a failed call, the caller reads ErrorCode and ErrorDescription,
' which the subclass fills, with SetErrorCode choosing the code from the exception it caught.
Imports System.Net
Imports System.Net.Mail
Imports System.Collections.Generic
''' <summary>
''' Common part of the uploaders: holds the upload definition, the credential, the error code and
''' the error description of the last failure. The properties read and write the definition set.
''' </summary>
Public MustInherit Class clsBaseUploader
    Implements IUploader

    ''' <summary>
    ''' Nothing until the UploadDefinitionSet property or a subclass assigns it; until then every
    ''' pass-through property throws a NullReferenceException.
    ''' </summary>
    Protected m_objUploadDefinitionSet As UploadDefinitionSet
    Protected m_objCredential As NetworkCredential
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so a caller can read ErrorDescription before
    ''' any failure without a null check.
    ''' </summary>
    Protected m_strErrorDescription As String = String.Empty
    ''' <summary>
    ''' Holds the enum's zero value until SetErrorCode or a subclass sets it; nothing here resets it
    ''' between uploads.
    ''' </summary>
    Protected m_enumErrorCode As UploaderErrorsCodes

    Public ReadOnly Property ErrorCode() As UploaderErrorsCodes Implements IUploader.ErrorCode
        Get
            Return m_enumErrorCode
        End Get
    End Property

    Public ReadOnly Property ErrorDescription() As String Implements IUploader.ErrorDescription
        Get
            Return m_strErrorDescription
        End Get
    End Property

    Public Property Domain() As String Implements IUploader.Domain
        Get
            Return m_objUploadDefinitionSet.Domain
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.Domain = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as text and passed through unparsed; no check that it is a number or a valid port.
    ''' </summary>
    Public Property DomainPortNumber() As String Implements IUploader.DomainPortNumber
        Get
            Return m_objUploadDefinitionSet.DomainPortNumber
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.DomainPortNumber = value
        End Set
    End Property

    Public Property CredentialUserName() As String Implements IUploader.CredentialUserName
        Get
            Return m_objUploadDefinitionSet.CredentialUserName
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.CredentialUserName = value
        End Set
    End Property

    Public Property CredentialPassword() As String Implements IUploader.CredentialPassword
        Get
            Return m_objUploadDefinitionSet.CredentialPassword
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.CredentialPassword = value
        End Set
    End Property

    ''' <summary>
    ''' Hands back the set's own list object, so adding to the returned list changes the definition
    ''' set itself.
    ''' </summary>
    Public Property UploadedFilePath() As List(Of String) Implements IUploader.UploadedFilePath
        Get
            Return m_objUploadDefinitionSet.UploadedFilePath
        End Get
        Set(value As List(Of String))
            m_objUploadDefinitionSet.UploadedFilePath = value
        End Set
    End Property

    Public Property MailTargetAddress() As List(Of String) Implements IUploader.MailTargetAddress
        Get
            Return m_objUploadDefinitionSet.MailTargetAddress
        End Get
        Set(value As List(Of String))
            m_objUploadDefinitionSet.MailTargetAddress = value
        End Set
    End Property

    Public Property MailSubject() As String Implements IUploader.MailSubject
        Get
            Return m_objUploadDefinitionSet.MailSubject
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.MailSubject = value
        End Set
    End Property

    Public Property MailSenderName() As String Implements IUploader.MailSenderName
        Get
            Return m_objUploadDefinitionSet.MailSenderName
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.MailSenderName = value
        End Set
    End Property

    Public Property MailBody() As String Implements IUploader.MailBody
        Get
            Return m_objUploadDefinitionSet.MailBody
        End Get
        Set(value As String)
            m_objUploadDefinitionSet.MailBody = value
        End Set
    End Property

    ''' <summary>
    ''' Swapping the set in one step changes what all the pass-through properties above read and
    ''' write.
    ''' </summary>
    Public Property UploadDefinitionSet() As UploadDefinitionSet Implements IUploader.UploadDefinitionSet
        Get
            Return m_objUploadDefinitionSet
        End Get
        Set(value As UploadDefinitionSet)
            m_objUploadDefinitionSet = value
        End Set
    End Property

    Public MustOverride Function UploadFile() As Boolean Implements IUploader.UploadFile
    Public MustOverride Function UploadFile(UploadDefinitionSet As UploadDefinitionSet) As Boolean Implements IUploader.UploadFile
    ''' <summary>
    ''' Unlike the definition set, which holds lists of files and mail addresses, this overload
    ''' takes a single file path and a single target address.
    ''' </summary>
    Public MustOverride Function UploadFile(Domain As String, DomainPortNumber As String, TargetDomainDirectory As String, FarmName As String, CredentialUserName As String, CredentialPassword As String, UploadedFilePath As String, TargetMailAddress As String, Optional MailSenderName As String = "", Optional MailSubject As String = "", Optional MailBody As String = "") As Boolean Implements IUploader.UploadFile

    ''' <summary>
    ''' Only the mail uploader sends mail; the others report that they do not.
    ''' </summary>
    Public Overridable Function SendMail(FarmName As String, AttachmentFilesPath As List(Of String), TargetMailAddresses As List(Of String), MailSenderName As String, MailSubject As String, MailBody As String) As Boolean Implements IUploader.SendMail
        ' GetType gives the runtime type, so the message names the derived uploader, not this base
        ' class.
        m_strErrorDescription = "SendMail is not supported by " & Me.GetType.Name
        ' Only the description is set here; ErrorCode keeps whatever value it had before.
        Return False
    End Function

    ''' <summary>
    ''' Sets the error code of a failure: a missing file, a refused login and a timeout have their
    ''' own codes; anything else takes the uploader's general code.
    ''' </summary>
    Protected Sub SetErrorCode(ex As Exception, GeneralErrorCode As UploaderErrorsCodes)
        ' The general code is set first, so it stays in place when no exception in the chain
        ' matches a known case.
        m_enumErrorCode = GeneralErrorCode
        Dim objException As Exception = ex
        ' Walks from the outermost exception inward, and the first match wins. For example, a
        ' general exception wrapping a SocketException with TimedOut matches nothing on the first
        ' pass, then becomes TimeOut on the second.
        While objException IsNot Nothing
            If TypeOf objException Is System.IO.FileNotFoundException Then
                m_enumErrorCode = UploaderErrorsCodes.UploadedFileNotFound
                Exit Sub
            ElseIf TypeOf objException Is TimeoutException Then
                m_enumErrorCode = UploaderErrorsCodes.TimeOut
                Exit Sub
            ElseIf TypeOf objException Is Sockets.SocketException AndAlso CType(objException, Sockets.SocketException).SocketErrorCode = Sockets.SocketError.TimedOut Then
                m_enumErrorCode = UploaderErrorsCodes.TimeOut
                Exit Sub
            ElseIf TypeOf objException Is WebException Then
                Dim objWebException As WebException = CType(objException, WebException)
                ' A WebException that is neither a timeout nor an FTP 530 exits no early and falls
                ' through to check its inner exception.
                If objWebException.Status = WebExceptionStatus.Timeout Then
                    m_enumErrorCode = UploaderErrorsCodes.TimeOut
                    Exit Sub
                End If
                ' 530: the FTP server refused the user name or the password.
                If TypeOf objWebException.Response Is FtpWebResponse AndAlso CType(objWebException.Response, FtpWebResponse).StatusCode = FtpStatusCode.NotLoggedIn Then
                    m_enumErrorCode = UploaderErrorsCodes.InvalidCredential
                    Exit Sub
                End If
            ElseIf TypeOf objException Is SmtpException AndAlso CInt(CType(objException, SmtpException).StatusCode) = 535 Then
                ' 535: the SMTP server refused the authentication.
                m_enumErrorCode = UploaderErrorsCodes.InvalidCredential
                Exit Sub
            End If
            ' Reaching Nothing ends the loop and leaves the general code set on entry.
            objException = objException.InnerException
        End While
    End Sub

End Class
