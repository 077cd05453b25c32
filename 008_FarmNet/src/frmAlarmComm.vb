''' <summary>
''' The alarms window: one row for each alarm the houses of the site last reported (house, alarm
''' time, message). The site shows it (ShowAlarms) when an alarm comes in and refills it each time.
''' </summary>
Public Class frmAlarmComm

    ''' <summary>
    ''' True while the window is on screen.
    ''' </summary>
    Public is_open As Boolean = False

    Private Sub frmAlarmComm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        is_open = True
        Init_Form()
    End Sub

    Private Sub frmAlarmComm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        is_open = False
    End Sub

    ''' <summary>
    ''' Fills the grid from the alarms each house of the site last reported.
    ''' </summary>
    Public Sub Init_Form()
        Me.Text = Language("COMMON_Alarms")
        btnClose.Text = Language("COMMON_Close")
        colHouse.HeaderText = Language("COMMON_House")
        colTime.HeaderText = Language("COMMON_Time")
        colAlarm.HeaderText = Language("COMMON_Alarm")
        dgvAlarms.Rows.Clear()
        If mySite Is Nothing Then Exit Sub
        For Each control As cController In mySite.controllers_list
            If control.m_lstLastSentAlarms Is Nothing Then Continue For
            For Each alarm As cController.AlarmData In control.m_lstLastSentAlarms
                With alarm.m_objAlarmDT
                    dgvAlarms.Rows.Add(control.NameItem, String.Format("{0:00}/{1:00}/{2} {3:00}:{4:00}", .Day, .Month, .Year, .Hour, .Minute), alarm.m_strAlarmMsg)
                End With
            Next
        Next
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
