''' <summary>
''' The "please wait" message the main window shows while it talks to a house
''' (mfrmMain.UserMessage): a text, optionally an icon, a running progress bar and blinking; it
''' closes itself after MessageDisplayTime seconds.
''' </summary>
Public Class frmUserMessages

    Private m_intMessageDisplayTime As Integer = 30
    Private m_intSecondsShown As Integer = 0

    ''' <summary>
    ''' Seconds until the message closes itself.
    ''' </summary>
    Public Property MessageDisplayTime As Integer
        Get
            Return m_intMessageDisplayTime
        End Get
        Set(value As Integer)
            m_intMessageDisplayTime = value
            m_intSecondsShown = 0
        End Set
    End Property

    Public Sub Message(ByVal MessageText As String, ByVal ShowIcon As Boolean, ByVal ShowProgressBar As Boolean, ByVal BlinkMessage As Boolean)
        lblMessage.Text = MessageText
        lblMessage.Visible = True
        picIcon.Visible = ShowIcon
        If ShowIcon Then picIcon.Image = SystemIcons.Information.ToBitmap
        prgWait.Visible = ShowProgressBar
        tmrBlink.Enabled = BlinkMessage
        m_intSecondsShown = 0
        tmrDisplayTime.Enabled = True
    End Sub

    Private Sub tmrBlink_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBlink.Tick
        lblMessage.Visible = Not lblMessage.Visible
    End Sub

    Private Sub tmrDisplayTime_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrDisplayTime.Tick
        m_intSecondsShown += 1
        If m_intSecondsShown >= m_intMessageDisplayTime Then
            tmrDisplayTime.Enabled = False
            tmrBlink.Enabled = False
            Me.Close()
            ' Mono keeps a form that an open modal box (the collect's end message) has disabled.
            If Not IsDisposed Then Me.Dispose()
        End If
    End Sub

End Class
