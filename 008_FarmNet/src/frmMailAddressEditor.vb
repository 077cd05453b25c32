''' <summary>
''' Edits one recipient address of frmMailAddress: MailAddress in, the edited MailAddress out.
''' OK returns DialogResult.OK, Cancel returns DialogResult.Cancel and leaves MailAddress as it was.
''' </summary>
Public Class frmMailAddressEditor

    Private m_strMailAddress As String = ""

    Public Property MailAddress As String
        Get
            Return m_strMailAddress
        End Get
        Set(value As String)
            m_strMailAddress = value
            txtMailAddress.Text = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        m_strMailAddress = txtMailAddress.Text.Trim
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
