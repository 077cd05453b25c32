''' <summary>
''' Tells the user that the set temperature of a house moved away from the temperature reminder's
''' reference (cController.ShowReminder): the house (barn), the reminder's last day and the
''' set temperature in hundredths of a degree (CurrentTemperature).
''' </summary>
Public Class frmTempReminder

    Public last_day As Integer
    Public CurrentTemperature As Integer
    Public barn As Integer

    Private Sub frmTempReminder_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        lblMessage.Text = "House " & barn & ": the set temperature was changed to " & (CurrentTemperature / 100).ToString("0.0") & "." & vbCrLf & "Last reminder day: " & last_day
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
