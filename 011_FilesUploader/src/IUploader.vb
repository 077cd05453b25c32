' Declares the members every uploader exposes: server, port and credential settings, lists of file
' paths and mail addresses, message text, a whole UploadDefinitionSet, three UploadFile overloads
' and SendMail. ErrorCode and ErrorDescription are read-only and let callers see why a call
' failed.
Imports System
Imports System.Collections.Generic
Public Interface IUploader

    ReadOnly Property ErrorCode() As UploaderErrorsCodes
    Property Domain() As String
    Property DomainPortNumber() As String
    Property CredentialUserName() As String
    Property CredentialPassword() As String
    Property UploadedFilePath() As List(Of String)
    Property MailTargetAddress() As List(Of String)
    Property MailSubject() As String
    Property MailSenderName() As String
    Property MailBody() As String
    Property UploadDefinitionSet() As UploadDefinitionSet
    Function UploadFile() As Boolean
    Function UploadFile(UploadDefinitionSet As UploadDefinitionSet) As Boolean
    ''' <summary>
    ''' Takes one file path and one address instead of lists, and the optional sender, subject and
    ''' body default to empty strings.
    ''' </summary>
    Function UploadFile(Domain As String, DomainPortNumber As String, TargetDomainDirectory As String, FarmName As String, CredentialUserName As String, CredentialPassword As String, UploadedFilePath As String, TargetMailAddress As String, Optional MailSenderName As String = "", Optional MailSubject As String = "", Optional MailBody As String = "") As Boolean
    Function SendMail(FarmName As String, AttachmentFilesPath As List(Of String), TargetMailAddresses As List(Of String), MailSenderName As String, MailSubject As String, MailBody As String) As Boolean
    ReadOnly Property ErrorDescription() As String
End Interface
