' Sends mail with files attached through an SMTP server, as the mail implementation of the
' uploader base. The UploadFile overloads that take arguments fill the stored upload definition
' and then call the parameterless UploadFile. That method builds the SMTP client from the
' definition, fills one reused MailMessage and sends it. SendMail does the same with attachments,
' addresses, subject and body passed in per call. Failures inside a send are caught, recorded as
' an error code and description, and returned as False.
Imports System.Net
Imports System.Net.Mail
Imports System.Collections.Generic
Imports System.Linq
Public Class clsMail
    Inherits clsBaseUploader
#Region "Mail Class Brocker "
    ''' <summary>
    ''' One MailMessage serves every send, so each send clears its To list and empties its
    ''' Attachments afterwards instead of building a new message.
    ''' </summary>
    Private m_objMailMessage As MailMessage
    Private m_objSMTPClient As SmtpClient
    Private m_objAttachment As Attachment
#End Region

    ''' <summary>
    ''' The server, port and credentials come with the upload definition (the program's
    ''' settings); SetSMTPClient builds the SMTP client from them before each send.
    ''' </summary>
    Sub New()

        m_objUploadDefinitionSet = New UploadDefinitionSet()
        m_objMailMessage = New MailMessage()
        m_objUploadDefinitionSet.MailTargetAddress = New List(Of String)
        m_objUploadDefinitionSet.UploadedFilePath = New List(Of String)
        m_strErrorDescription = String.Empty
    End Sub

    ''' <summary>
    ''' Builds a new credential and client from the stored definition on every call, so values set
    ''' by the UploadFile overloads take effect at the next send. Both send methods call it before
    ''' anything else.
    ''' </summary>
    Private Sub SetSMTPClient()
        m_objCredential = New NetworkCredential(m_objUploadDefinitionSet.CredentialUserName, m_objUploadDefinitionSet.CredentialPassword)
        ' The port is kept as a string and converted to Integer here, so a non-numeric value
        ' throws and the send returns False.
        m_objSMTPClient = New SmtpClient(m_objUploadDefinitionSet.Domain, m_objUploadDefinitionSet.DomainPortNumber)
        m_objSMTPClient.UseDefaultCredentials = False
        m_objSMTPClient.Credentials = m_objCredential
        ' With SSL enabled, SmtpClient upgrades the connection with STARTTLS
        ' before it authenticates.
        m_objSMTPClient.EnableSsl = True
    End Sub

    ''' <summary>
    ''' Attaches every uploaded file to the stored definition's message and sends it. Returns True
    ''' on success, or False with the error code and description set when any step throws.
    ''' </summary>
    Public Overrides Function UploadFile() As Boolean
        Try
            SetSMTPClient()

            m_objMailMessage.Body = MailBody
            ' The farm name is appended, e.g. subject Daily report and farm North give Daily
            ' report - Farm: North.
            m_objMailMessage.Subject = (MailSubject + " - Farm: " + m_objUploadDefinitionSet.FarmName)

            ' The message is kept from the last send: only this mail's addresses stay on it.
            m_objMailMessage.To.Clear()
            ' A malformed address makes the MailAddress constructor throw, which lands in the
            ' catch and fails the whole send.
            For i As Integer = 0 To MailTargetAddress.Count - 1
                m_objMailMessage.To.Add(New MailAddress(MailTargetAddress(i)))
            Next
            For i As Integer = 0 To UploadedFilePath.Count - 1
                ' A missing file is retried under its .xlsx name, written back into the list, e.g.
                ' report.xls becomes report.xlsx. The new path is not checked, so if it is also
                ' missing the Attachment constructor throws and the send returns False.
                If Not System.IO.File.Exists(UploadedFilePath(i)) Then
                    UploadedFilePath(i) = UploadedFilePath(i).Replace(".xls", ".xlsx")
                End If
                m_objAttachment = New System.Net.Mail.Attachment(UploadedFilePath(i))
                m_objMailMessage.Attachments.Add(m_objAttachment)
            Next
            ' The stored sender name is overwritten with this fixed address before use, so the
            ' From address never depends on the definition.
            MailSenderName = "noreply@mailer.example"
            m_objMailMessage.From = New System.Net.Mail.MailAddress(MailSenderName)
            m_objSMTPClient.Send(m_objMailMessage)
            ' Each attachment holds its file open until it is disposed (a collect's next save of it failed).
            m_objMailMessage.Attachments.Dispose()
            m_objMailMessage.Attachments.Clear()
            m_objAttachment = Nothing
            Return True
        Catch ex As Exception
            SetErrorCode(ex, UploaderErrorsCodes.GeneralMailFailore)
            ' Domain and port are joined with no separator, so domain smtp.host and port 587 show
            ' as [Mail Server: smtp.host587], and the exception text follows a line break.
            m_strErrorDescription = String.Format("[Mail Server: {0}{4}],[Target Add: {1}],[Error: {2}{3}]", m_objUploadDefinitionSet.Domain, String.Join(",", MailTargetAddress), vbCrLf,
                                                  ex.ToString(), m_objUploadDefinitionSet.DomainPortNumber)
            ' The message is disposed and replaced only when it carries attachments.
            If m_objMailMessage.Attachments.Count > 0 Then
                m_objMailMessage.Attachments.Dispose()
                m_objMailMessage.Dispose()
                m_objMailMessage = New MailMessage()
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies the server, file, farm and message fields.
    ''' </summary>
    Public Overrides Function UploadFile(UploadDefinitionSet As UploadDefinitionSet) As Boolean
        ' The lists are assigned by reference, not copied, so the stored definition shares them
        ' with the caller. TargetDomainDirectory is not copied.
        Try

            m_objUploadDefinitionSet.Domain = UploadDefinitionSet.Domain
            m_objUploadDefinitionSet.DomainPortNumber = UploadDefinitionSet.DomainPortNumber
            m_objUploadDefinitionSet.CredentialUserName = UploadDefinitionSet.CredentialUserName
            m_objUploadDefinitionSet.CredentialPassword = UploadDefinitionSet.CredentialPassword
            m_objUploadDefinitionSet.UploadedFilePath = UploadDefinitionSet.UploadedFilePath
            m_objUploadDefinitionSet.FarmName = UploadDefinitionSet.FarmName
            m_objUploadDefinitionSet.MailTargetAddress = UploadDefinitionSet.MailTargetAddress
            m_objUploadDefinitionSet.MailSenderName = UploadDefinitionSet.MailSenderName
            m_objUploadDefinitionSet.MailBody = UploadDefinitionSet.MailBody
            m_objUploadDefinitionSet.MailSubject = UploadDefinitionSet.MailSubject
            Return UploadFile()

        Catch ex As Exception
            ' The description is written only while still empty, and nothing here clears it after
            ' the constructor, so text from an earlier failure is kept.
            If (m_strErrorDescription = String.Empty) Then
                m_strErrorDescription = String.Format("[Mail Server: {0}{4}],[Target Add: {1}],[Error: {2}{3}]",
                                                 m_objUploadDefinitionSet.Domain,
                                                 MailTargetAddress.[Aggregate](Function(x, y) x + "," + y),
                                                 vbCrLf, ex.ToString(), m_objUploadDefinitionSet.DomainPortNumber)
            End If
            Return False

        End Try
    End Function

    Public Overrides Function UploadFile(Domain As String, DomainPortNumber As String, TargetDomainDirectory As String, FarmName As String, CredentialUserName As String, CredentialPassword As String, FileFilePath As String, TargetMailAddress As String, Optional MailSenderName As String = "", Optional MailSubject As String = "", Optional MailBody As String = "") As Boolean
        Try

            ' A fresh definition replaces the stored one, so nothing from an earlier call carries
            ' over. The single path and address become one-element lists, and
            ' TargetDomainDirectory is not stored.
            m_objUploadDefinitionSet = New UploadDefinitionSet()
            m_objUploadDefinitionSet.Domain = Domain
            m_objUploadDefinitionSet.DomainPortNumber = DomainPortNumber
            m_objUploadDefinitionSet.CredentialUserName = CredentialUserName
            m_objUploadDefinitionSet.CredentialPassword = CredentialPassword
            m_objUploadDefinitionSet.UploadedFilePath = New List(Of String) From {FileFilePath}
            m_objUploadDefinitionSet.FarmName = FarmName
            m_objUploadDefinitionSet.MailTargetAddress = New List(Of String) From {TargetMailAddress}
            m_objUploadDefinitionSet.MailSenderName = MailSenderName
            m_objUploadDefinitionSet.MailBody = MailBody
            m_objUploadDefinitionSet.MailSubject = MailSubject
            Return UploadFile()

        Catch ex As Exception
            If (m_strErrorDescription = String.Empty) Then
                m_strErrorDescription = ex.ToString
            End If
            Return False

        End Try
    End Function
    ''' <summary>
    ''' A non-empty body or subject replaces the stored one, and a non-Nothing address list replaces
    ''' MailTargetAddress. The given files are attached without UploadFile's existence check or
    ''' .xlsx retry.
    ''' </summary>
    Public Overrides Function SendMail(FarmName As String, _AttachmentFilesPath As List(Of String), _TargetMailAddresses As List(Of String), _MailSenderName As String, _MailSubject As String, _MailBody As String) As Boolean
        Dim lstAttachements As New List(Of Attachment)

        Try
            SetSMTPClient()


            m_objMailMessage.Body = MailBody
            ' VB compares Nothing as equal to an empty string, so a Nothing body keeps the stored
            ' one.
            If _MailBody <> "" Then
                m_objMailMessage.Body = _MailBody
            End If
            m_objMailMessage.Subject = MailSubject
            ' Only a given subject gets the farm suffix: stored subject Weekly is sent as Weekly,
            ' while given subject Alert with farm North becomes Alert - Farm: North.
            If _MailSubject <> "" Then
                m_objMailMessage.Subject = (_MailSubject + " - Farm: " + m_objUploadDefinitionSet.FarmName)
            End If

            ' A given list is assigned to MailTargetAddress before the To list is rebuilt from it.
            If _TargetMailAddresses IsNot Nothing Then
                MailTargetAddress = _TargetMailAddresses
            End If

            m_objMailMessage.To.Clear()
            For i As Integer = 0 To MailTargetAddress.Count - 1
                m_objMailMessage.To.Add(New MailAddress(MailTargetAddress(i)))
            Next
            If _AttachmentFilesPath IsNot Nothing Then
                For i As Integer = 0 To _AttachmentFilesPath.Count - 1
                    m_objAttachment = New System.Net.Mail.Attachment(_AttachmentFilesPath(i))
                    lstAttachements.Add(m_objAttachment)
                    m_objMailMessage.Attachments.Add(m_objAttachment)
                Next
            End If
            ' As in UploadFile, the sender is always the fixed address assigned next, whatever
            ' sender name was given or stored.
            MailSenderName = "noreply@mailer.example"
            m_objMailMessage.From = New System.Net.Mail.MailAddress(MailSenderName)
            m_objSMTPClient.Send(m_objMailMessage)
            ' The other paths here leave the message with no attachments, so removing index 0 once
            ' per added attachment takes off exactly this call's attachments. Each one is then
            ' disposed to release its file.
            For i As Integer = 0 To lstAttachements.Count - 1
                m_objMailMessage.Attachments.RemoveAt(0)
                lstAttachements(i).Dispose()
                lstAttachements(i) = Nothing
            Next
            Return True
        Catch ex As Exception
            SetErrorCode(ex, UploaderErrorsCodes.GeneralMailFailore)
            m_strErrorDescription = String.Format("[Mail Server: {0}{4}],[Target Add: {1}],[Error: {2}{3}]", m_objUploadDefinitionSet.Domain, String.Join(",", MailTargetAddress), vbCrLf,
                                                  ex.ToString(), m_objUploadDefinitionSet.DomainPortNumber)
            ' Disposes and clears the attachments, so their files are let go and a later send
            ' on the same message does not include them.
            If (m_objMailMessage.Attachments.Count > 0) Then
                m_objMailMessage.Attachments.Dispose()
                m_objMailMessage.Attachments.Clear()
            End If

            Return False
        End Try
    End Function

End Class
