''' <summary>
''' Asks for a controller's password (clsSite.LoadPassword). The typed number is checked against
''' the controller's passwords of each level (owner to visitor); the first that matches becomes
''' the controller's MainPassword and PasswordLevel and the dialog returns Yes. A wrong password is
''' refused and the dialog stays open. Closed without a right password it returns OK, which
''' LoadPassword takes as no password given (the house is not loaded; when DisplayTime seconds ran
''' out, TimerExpire set, it loads as still needing one).
''' </summary>
Public Class frmLoginNew

    Public ControllerObj As cController
    Public controller_to_load As Byte
    ''' <summary>
    ''' Seconds the dialog waits; 0 waits without limit.
    ''' </summary>
    Public DisplayTime As Integer = 0
    Public TimerExpire As Boolean = False

    Private m_intSecondsShown As Integer = 0

    Private Sub frmLoginNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Language("COMMON_House") & " " & controller_to_load
        lblHouse.Text = Language("COMMON_House") & " " & controller_to_load
        TimerExpire = False
        m_intSecondsShown = 0
        tmrDisplayTime.Enabled = DisplayTime > 0
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim shortPassword As Short
        If Not Short.TryParse(txtPassword.Text.Trim, shortPassword) Then shortPassword = -1
        For passLevel As DalnoMex.PasswordLevel = DalnoMex.PasswordLevel.OWNER To DalnoMex.PasswordLevel.VISITOR
            If shortPassword >= 0 AndAlso ControllerObj.ControlPassword(passLevel) = shortPassword Then
                ControllerObj.MainPassword = shortPassword
                ControllerObj.PasswordLevel = passLevel
                tmrDisplayTime.Enabled = False
                Me.DialogResult = Windows.Forms.DialogResult.Yes
                Me.Close()
                Exit Sub
            End If
        Next
        MessageBox.Show("Incorrect Password!", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        txtPassword.SelectAll()
        txtPassword.Focus()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmLoginNew_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        tmrDisplayTime.Enabled = False
        If Me.DialogResult <> Windows.Forms.DialogResult.Yes Then Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub tmrDisplayTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDisplayTime.Tick
        m_intSecondsShown += 1
        If m_intSecondsShown >= DisplayTime Then
            tmrDisplayTime.Enabled = False
            TimerExpire = True
            Me.Close()
        End If
    End Sub

End Class
