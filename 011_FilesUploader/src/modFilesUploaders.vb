''' <summary>
''' Defines the error codes an uploader reports and the UploadDefinitionSet structure, which carries
''' the server, credentials, farm, file paths, addresses and message text for one upload.
''' </summary>
Public Enum UploaderErrorsCodes
    InvalidCredential
    UploadedFileNotFound
    GeneralMailFailore
    GeneralFTPFailore
    TimeOut
End Enum
Public Structure UploadDefinitionSet
    Public Domain As String
    Public DomainPortNumber As String
    Public TargetDomainDirectory As String
    Public FarmName As String
    Public CredentialUserName As String
    Public CredentialPassword As String
    Public UploadedFilePath As List(Of String)
    Public MailTargetAddress As List(Of String)
    Public MailSubject As String
    Public MailSenderName As String
    Public MailBody As String
End Structure
