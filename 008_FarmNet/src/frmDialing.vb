''' <summary>
''' The dialing screen: the site fills its labels (ShowDialingScreen) while the modem dials the
''' farm, and hides it when the connect completes. Cancel hangs up.
''' </summary>
Public Class frmDialing

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
        mySite.DisconnectConnection()
    End Sub

    ''' <summary>
    ''' Closing the window only hides it: the site keeps one dialing screen a transport.
    ''' </summary>
    Private Sub frmDialing_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            btnCancel.PerformClick()
        End If
    End Sub

End Class
