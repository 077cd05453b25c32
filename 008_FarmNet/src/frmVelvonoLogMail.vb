Public Class frmVelvonoLogMail
    Public AttachFileSelector As New OpenFileDialog
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        ' The form is only hidden, not closed, so the subject, message and attachment fields stay
        ' readable.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Send is enabled only while the subject is not empty.
    ''' </summary>
    Private Sub txtSubject_TextChanged(sender As Object, e As EventArgs) Handles txtSubject.TextChanged
        If txtSubject.Text <> "" Then
            btnSend.Enabled = True
        Else
            btnSend.Enabled = False
        End If
    End Sub

    Private Sub btnAddAttach_Click(sender As Object, e As EventArgs) Handles btnAddAttach.Click
        AttachFileSelector.Multiselect = True
        AttachFileSelector.ShowDialog()
        If AttachFileSelector.FileNames.Length > 0 Then
            For Each FilePath As String In AttachFileSelector.FileNames
                ' Paths are separated by ";". Each pick adds to the text already there, so
                ' repeated picks accumulate.
                If txtAttach.Text <> "" Then txtAttach.Text &= ";"
                txtAttach.Text &= FilePath
            Next
        End If
    End Sub

    Private Sub frmVelvonoLogMail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Array.Clear(AttachFileSelector.FileNames, 0, AttachFileSelector.FileNames.Length)
    End Sub

End Class
