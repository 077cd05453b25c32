''' <summary>
''' Turns vision on or off: ticking or clearing the check box at once sets
''' config_set.global_set.IsVisionEnable and shows or hides the main form's vision button. The box
''' starts unchecked on load, and OK closes and disposes the form.
''' </summary>
Public Class frmVisionSetup
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Close()
        MyBase.Dispose()
    End Sub

    Private Sub frmVisionSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Vision Setup"
        CheckBox1.Checked = False
    End Sub


    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            config_set.global_set.IsVisionEnable = True
            g_frmMainForm.btnVision.Visible = True
        Else
            config_set.global_set.IsVisionEnable = False
            g_frmMainForm.btnVision.Visible = False
        End If
    End Sub
End Class
