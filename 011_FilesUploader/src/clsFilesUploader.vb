Imports System.Collections.Generic
''' <summary>
''' Sends the collected files by the upload method the farm selected: a method naming "FTP"
''' uploads to the FTP server, one naming "Email" mails them; a method may name both.
''' </summary>
Public Class clsFilesUploader

    Private m_listUploaders As New List(Of IUploader)
    Private m_objFailedUploader As IUploader

    Sub New(UploadMethod As String)
        If UploadMethod.Contains("FTP") Then m_listUploaders.Add(New clsFTP())
        If UploadMethod.Contains("Email") Then m_listUploaders.Add(New clsMail())
    End Sub

    ''' <summary>
    ''' Error code of the last upload that failed.
    ''' </summary>
    Public ReadOnly Property ErrorCode() As UploaderErrorsCodes
        Get
            If m_objFailedUploader Is Nothing Then Return Nothing
            Return m_objFailedUploader.ErrorCode
        End Get
    End Property

    Public ReadOnly Property ErrorDescription() As String
        Get
            If m_objFailedUploader Is Nothing Then Return String.Empty
            Return m_objFailedUploader.ErrorDescription
        End Get
    End Property

    ''' <summary>
    ''' The same settings go to every uploader: the server, port and credential are the upload
    ''' server's (FTP or SMTP), the folder is used by FTP and the addresses by mail.
    ''' </summary>
    Public Function UploadFile(Domain As String, DomainPortNumber As String, TargetDomainDirectory As String, FarmName As String, CredentialUserName As String, CredentialPassword As String, UploadedFilePath As List(Of String), MailTargetAddress As List(Of String), MailSubject As String, MailSenderName As String) As Boolean
        Dim objSet As New UploadDefinitionSet
        Dim boolUploaded As Boolean = True
        objSet.Domain = Domain
        objSet.DomainPortNumber = DomainPortNumber
        objSet.TargetDomainDirectory = TargetDomainDirectory
        objSet.FarmName = FarmName
        objSet.CredentialUserName = CredentialUserName
        objSet.CredentialPassword = CredentialPassword
        objSet.UploadedFilePath = UploadedFilePath
        objSet.MailTargetAddress = MailTargetAddress
        objSet.MailSubject = MailSubject
        objSet.MailSenderName = MailSenderName
        objSet.MailBody = ""

        For Each objUploader As IUploader In m_listUploaders
            If Not objUploader.UploadFile(objSet) Then
                m_objFailedUploader = objUploader
                boolUploaded = False
            End If
        Next
        Return boolUploaded
    End Function

End Class
