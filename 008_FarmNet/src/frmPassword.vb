''' <summary>
''' Asks for the technician password; the caller (mfrmMain.GetTechnicianPwd) checks what was
''' typed in strPassword, which stays empty when the user cancels.
''' </summary>
Public Class frmPassword

    Public strPassword As String = ""

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        strPassword = txtPassword.Text
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        strPassword = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
