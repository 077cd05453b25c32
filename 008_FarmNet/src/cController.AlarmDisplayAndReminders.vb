' Reads controller data and maintains the popup windows that go with it: test tables, alarm lists,
' the set-temperature reminder and the relay test form. Alarms reach m_lstLastSentAlarms only
' after SetAlarmShow has set m_boolShowAlarm. ShowReminder depends on ConfirmReminder, which
' rescales and compares the reference and current set temperatures held in fields. Several Read…
' members are empty overridables, so Check… helpers such as CheckScaleMode, CheckFlockNumber and
' CheckLevelControl only take effect once a derived controller overrides them. Every error in
' RefreshTestTables, ShowSetForm and ShowReminder is written to the error file and never passed to
' the caller.
Option Explicit On

Imports System.Windows.Forms
Imports System.Timers
Imports Microsoft.VisualBasic
Imports System.Net.WebRequestMethods
Imports DalnoMex
Imports Communication
Imports ZalviNo.Controls.ChartsIntervalList
Imports System.Xml.Serialization
Imports PlatinumPro.Chart
Imports ControllerConfiguration
Imports ZalviNo.General
Imports ZalviNo
Imports System.Drawing
Imports ZalviNo.Controls
Imports ZalviNo.Configurations
Imports System.Drawing.Imaging

Imports RSW2_Tables
Imports PlatinumPro
Imports PlatinumPigs
Imports Belrirel

Imports AC2000_Broiler
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports FilterControllerConfiguration
Partial Public MustInherit Class cController

#Region "Members"


#End Region
    ''' <summary>
    ''' When the table object asks for its size from the controller, the command size is read first;
    ''' a failed read throws, so the refresh and the settings form redisplay are both skipped, and
    ''' the failure only goes to the error file.
    ''' </summary>
    Public Sub RefreshTestTables()
        Try
            If (TableObj.ReadTableSizeFromController) Then
                WriteLoggerFile("cController", "ReadDataFromController", _
                                0, 0, "Get Command size.", _
                                0, config_set.DebugSet.LogStandardTableRead, True)
                If Not GetCommandSize(TableObj) Then
                    Throw New Exception("Failed To Read Command Size.")
                End If
            End If
            ' After the refresh, an open settings form is brought back to the front so it reflects
            ' the new table data.
            Call TableObj.DoRefresh(m_dtObjTableData, g_frmMainForm)
            If Not set_form Is Nothing Then
                ShowSetForm()
            End If
        Catch ex As Exception
            Call WriteErrorToFile("cController", "RefreshTestTables", , , ex.ToString())
        End Try

    End Sub
    Private Sub ShowSetForm()
        ' The form is touched only on its own UI thread, so calls from other threads are passed
        ' through Invoke; a closed form, whose window is gone, is passed on to the check below.
        If set_form.InvokeRequired AndAlso set_form.IsHandleCreated Then
            ' The delegate re-enters this same method on the UI thread, where InvokeRequired is
            ' False, so the Else branch runs there.
            set_form.Invoke(New ShowSetFormDelegate(AddressOf ShowSetForm))
        Else
            Try
                ' Only a form that is still alive and already visible is shown again and selected,
                ' so a hidden settings form stays hidden.
                If Not set_form.IsDisposed And set_form.Visible Then
                    Call set_form.Show()
                    set_form.Select()
                End If
            Catch ex As Exception
                Call WriteErrorToFile("cController", "ShowSetForm", , , ex.ToString())
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns True only while a reminder form exists and has not been disposed; a disposed form is
    ''' handed to DisposeObject, which lets ShowReminder build a fresh one next time.
    ''' </summary>
    Public Function ReminderWindowIsActive() As Boolean
        If Me.m_frmTeperatureReminder Is Nothing Then 'If window was closed then dispose from Reminder window form
            Return False
        Else
            If Me.m_frmTeperatureReminder.IsDisposed() Then
                Call DisposeObject(Me.m_frmTeperatureReminder)
                Return False
            Else 'Reminder is active right now
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' The body is empty here, so this returns False and ReadActiveAlarms returns Nothing.
    ''' </summary>
    Public Overridable Function CheckReminder() As Boolean
    End Function

    Public Overridable Function ReadActiveAlarms(ByRef activeAlarm As ActiveAlarm)
    End Function

    ''' <summary>
    ''' allow alarms to be displayed in the app
    ''' </summary>
    Public Sub SetAlarmShow()
        ' Until this runs, both DisplayAlarm overloads leave m_lstLastSentAlarms untouched,
        ' because the Optional-argument overload checks the flag and the list-argument overload
        ' only runs when called.
        SyncLock Me
            m_boolShowAlarm = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Builds a new alarm list from the passed alarm object when it reports MaxActiveAlarms above
    ''' zero, otherwise from ControllerAlarms; if neither has alarms, an empty list is stored.
    ''' </summary>
    Public Sub DisplayAlarm(Optional activeAlarm As Object = Nothing)
        If m_boolShowAlarm Then
            Dim i As Integer

            Dim ActiveAlarms = New List(Of AlarmData)
            ' activeAlarm is typed Object, so MaxActiveAlarms, ListStructActiveAlarm and
            ' GetAlaramMessage are resolved at run time.
            If activeAlarm IsNot Nothing AndAlso activeAlarm.MaxActiveAlarms > 0 Then
                ' The controller timestamp mixes today's date from the PC clock with the hour and
                ' minute of ControllerTime.
                Dim structControllerTime As structDT = Nothing
                With structControllerTime
                    .Year = Now.Year
                    .Month = Now.Month
                    .Day = Now.Day
                    .Hour = ControllerTime.Hour
                    .Minute = ControllerTime.Minute
                End With

                For i = 0 To activeAlarm.ListStructActiveAlarm.Count - 1
                    Dim alarm = New AlarmData
                    Dim LastActiveAlarm = activeAlarm.ListStructActiveAlarm.Item(i)
                    Dim AlarmTime = FromDosTimeFormatToTime(LastActiveAlarm.Time)
                    Dim AlarmStructDT As structDT = Nothing
                    ' A returned time such as "14:05" gives Hour 14 and Minute 5; an empty result
                    ' leaves both at 0.
                    If Not String.IsNullOrEmpty(AlarmTime) Then
                        Dim alarmTimeSplited = AlarmTime.Split(":")
                        AlarmStructDT.Hour = CInt(alarmTimeSplited(0))
                        AlarmStructDT.Minute = CInt(alarmTimeSplited(1))
                    End If
                    ' The date part always comes from the current clock, not from the alarm
                    ' record, so every alarm is stamped with today's date.
                    AlarmTime = Now
                    AlarmStructDT.Year = AlarmTime.Year
                    AlarmStructDT.Month = AlarmTime.Month
                    AlarmStructDT.Day = AlarmTime.Day
                    alarm.m_objAlarmDT = AlarmStructDT
                    ' The message text is looked up from the alarm code in the configured
                    ' language.
                    alarm.m_strAlarmMsg = activeAlarm.GetAlaramMessage(LastActiveAlarm.Code, config_set.global_set.languageIndex)
                    alarm.m_objControllerDT = structControllerTime
                    ActiveAlarms.Add(alarm)
                Next
            Else
                ' Any ControllerAlarms that is not a cNetAlarm yields Nothing here, so no alarms
                ' are added.
                Dim alarms = TryCast(ControllerAlarms, SolnoLio.cNetAlarm)
                If alarms IsNot Nothing AndAlso alarms.AlarmsIDs.Count > 0 Then
                    Dim alarmTime = Now
                    Dim structControllerTime As structDT = Nothing
                    With structControllerTime
                        .Year = alarmTime.Year
                        .Month = alarmTime.Month
                        .Day = alarmTime.Day
                        .Hour = alarmTime.Hour
                        .Minute = alarmTime.Minute
                    End With

                    ' These alarms carry no time of their own; both timestamps are taken from the
                    ' PC clock at the moment of reading.
                    For i = 0 To alarms.AlarmsIDs.Count - 1
                        Dim alarm = New AlarmData

                        Dim AlarmStructDT As structDT = Nothing
                        With AlarmStructDT
                            .Year = Now.Year
                            .Month = Now.Month
                            .Day = Now.Day
                            .Hour = Now.Hour
                            .Minute = Now.Minute

                        End With
                        alarm.m_objAlarmDT = AlarmStructDT
                        ' AlarmString is indexed from 1, so the first ID at position 0 reads
                        ' AlarmString(1).
                        alarm.m_strAlarmMsg = alarms.AlarmString(i + 1)
                        alarm.m_objControllerDT = structControllerTime
                        ActiveAlarms.Add(alarm)
                    Next
                End If

            End If
            ' The new list replaces the stored one on every call, even when its content is
            ' unchanged.
            m_lstLastSentAlarms = ActiveAlarms

        End If

    End Sub
    ''' <summary>
    ''' Unlike the other overload, this ignores m_boolShowAlarm and stores the list only when it
    ''' differs, so an equal list keeps the earlier instance.
    ''' </summary>
    Friend Sub DisplayAlarm(ActiveAlarms As List(Of AlarmData))
        If AreAlarmsDifferentThanPrevious(ActiveAlarms) Then
            m_lstLastSentAlarms = ActiveAlarms
        End If
    End Sub

    ''' <summary>
    ''' Compares pairwise and in order: no previous list or a different count means changed; two
    ''' empty lists, or equal messages and alarm times at every position, fall through to False.
    ''' Previous [A at 10:00] against new [A at 10:00] gives False, against [A at 10:01] gives True,
    ''' and the same alarms in another order also give True.
    ''' </summary>
    Private Function AreAlarmsDifferentThanPrevious(newAlarms As List(Of AlarmData)) As Boolean
        If m_lstLastSentAlarms Is Nothing Then
            Return True
        End If
        If newAlarms.Count = m_lstLastSentAlarms.Count Then
            If newAlarms.Count = 0 Then
                Return False
            Else
                Dim i As Integer
                For i = 0 To newAlarms.Count - 1
                    If newAlarms(i).m_strAlarmMsg <> m_lstLastSentAlarms(i).m_strAlarmMsg _
                        OrElse Not newAlarms(i).m_objAlarmDT.Equals(m_lstLastSentAlarms(i).m_objAlarmDT) Then
                        Return True
                    End If
                Next
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' The threshold is checked, the reminder data refreshed through GetUpdateReminderData, and the
    ''' threshold checked again; only then is the reference taken over from the current set
    ''' temperature, so the same change does not raise another reminder.
    ''' </summary>
    Public Overridable Sub ShowReminder()
        Dim lastReminderDay As Short
        Try
            If ConfirmReminder() Then
                Call GetUpdateReminderData(lastReminderDay, m_intControllerReferenceSetTemperature)
                If Me.ConfirmReminder() Then
                    Me.m_intControllerReferenceSetTemperature = Me.m_intControllerCurrentSetTemperature
                    If Not Me.ReminderWindowIsActive Then 'Checking if older window reminder opened
                        Me.m_frmTeperatureReminder = New frmTempReminder
                    End If
                    ' A reminder already on screen is left as is.
                    If m_frmTeperatureReminder.Visible Then
                        Exit Sub
                    Else
                        ' These Static locals start at the centre of the main form on the first
                        ' call and keep their values between calls. Each reminder opens 10 pixels
                        ' further down and right, and the position wraps back to centre at the
                        ' edge. With a main form 1000 wide and a reminder 300 wide, x starts at
                        ' 350 and wraps after it reaches 700.
                        Static tmp_width As Integer = CInt(g_frmMainForm.Width / 2 - m_frmTeperatureReminder.Width / 2)
                        Static tmp_height As Integer = CInt(g_frmMainForm.Height / 2 - m_frmTeperatureReminder.Height / 2)
                        m_frmTeperatureReminder.TopMost = True
                        m_frmTeperatureReminder.Location = New Point(tmp_width, tmp_height)
                        tmp_width += 10
                        tmp_height += 10
                        If tmp_width >= g_frmMainForm.Width - m_frmTeperatureReminder.Width _
                        Or tmp_height >= g_frmMainForm.Height - m_frmTeperatureReminder.Height Then
                            tmp_width = CInt(g_frmMainForm.Width / 2 - m_frmTeperatureReminder.Width / 2)
                            tmp_height = CInt(g_frmMainForm.Height / 2 - m_frmTeperatureReminder.Height / 2)
                        End If
                        m_frmTeperatureReminder.last_day = m_intLastReminderDay
                        m_frmTeperatureReminder.CurrentTemperature = m_intControllerReferenceSetTemperature
                        m_frmTeperatureReminder.barn = m_intControllerNumber
                        m_frmTeperatureReminder.Show()
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors are logged under the name CheckReminder.
            WriteErrorToFile("cController", "CheckReminder", m_intControllerNumber, , ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' Temperatures are kept in hundredths of a degree. A reference below 100, including 0 and
    ''' negatives, is taken to be in whole degrees and multiplied by 100 in place, so 25 becomes
    ''' 2500. This changes the field itself, not only the comparison.
    ''' </summary>
    Public Overridable Function ConfirmReminder() As Boolean
        If Me.m_intControllerReferenceSetTemperature / 100 < 1 Then
            Me.m_intControllerReferenceSetTemperature *= 100
        End If
        Dim diff_temp As Short = Me.m_intControllerReferenceSetTemperature - Me.m_intControllerCurrentSetTemperature
        Dim FloatDiffTempertatureForReminder As Single
        Try
            FloatDiffTempertatureForReminder = Math.Abs(diff_temp) / 100
        Catch ex As Exception
            WriteErrorToFile("cController", "ConfirmReminder", Me.m_intControllerNumber, , "Me.curr_set_temp_reminder=" & CStr(Me.m_intControllerReferenceSetTemperature) & Chr(9) &
                            "Me.curr_set_temp_reminder=" & CStr(Me.m_intControllerReferenceSetTemperature) & Chr(9) &
                          "cause the follow exception: " & ex.ToString())
            FloatDiffTempertatureForReminder = 0
        End Try


        ' The difference must exceed the threshold by at least 0.01: reference 2500 and current
        ' 2350 give 1.5, which passes a 1.0 threshold, while a difference of exactly 1.0 does not.
        ' A zero threshold or a zero current set temperature never triggers.
        If FloatDiffTempertatureForReminder >= (Me.m_floatTemperatueReminderChange + 0.01) And Me.m_floatTemperatueReminderChange <> 0 And Me.m_intControllerCurrentSetTemperature <> 0 Then
            WriteLoggerFile("cController", "ConfirmReminder", Me.ControlNumber, , "_ControllerReferenceSetTemperature=" & _
                                                 CStr(Me.m_intControllerReferenceSetTemperature) & ",_ControllerCurrentSetTemperature=" & _
                                                 CStr(Me.m_intControllerCurrentSetTemperature) & ", diff_temp=" & FloatDiffTempertatureForReminder & ",_TemperatueReminderChange=" & CStr(Me.m_floatTemperatueReminderChange), 0, True)
            Return True
        Else : Return False
        End If
    End Function
    Protected Sub CheckLevelControl()
        ReadLevelControl()
    End Sub

    Public Overridable Sub ReadLevelControl()
    End Sub
    Public Overridable Sub ReadScaleLayout()

    End Sub
    ''' <summary>
    ''' The base reader returns the stored number, so the field changes only when an override
    ''' reports a different flock.
    ''' </summary>
    Protected Sub CheckFlockNumber()
        'RFR599
        Dim flockNumer As Integer
        flockNumer = ReadFlocknumberFromController()
        If Not (m_intFlockNumber = flockNumer) Then
            m_intFlockNumber = flockNumer
        End If
    End Sub

    Public Overridable Function ReadFlocknumberFromController() As Integer
        'RFR599
        Return m_intFlockNumber
    End Function
    Protected Sub CheckScaleMode()
        Dim _ScaleMode As ScaleMode
        ' The mode is read only while it is still None; once it has another value it is kept and
        ' not read again.
        If m_objTablesConfigurator.ScaleMode = ScaleMode.None Then
            _ScaleMode = ReadScaleModeFromController()
            m_objTablesConfigurator.ScaleMode = _ScaleMode
        End If
    End Sub

    Public Overridable Function ReadScaleModeFromController() As ScaleMode
        Return ScaleMode.None
    End Function

    Public Sub ClearMainScreenReadErrorFromStatusBar(LastReadStatus As MainScreenTableReadProcessStates)
        ' The status bar is cleared only when an earlier read error was flagged and the latest
        ' read finished with every table read.
        If (Me.ErrorReadingMainScreen = True And LastReadStatus = MainScreenTableReadProcessStates.AllTablesRead) Then
            mySite.UpdateStatusBar("", Color.Green, 1)
            Me.ErrorReadingMainScreen = False
        End If
    End Sub

    Public Overridable Sub DefaultMainScreen(ByVal objMainScreenParametersManager As clsMainScreenParametersManager)
        Me.m_objMainScreenParametersManager = objMainScreenParametersManager
        ' The grid position of the average temperature is cached when the manager is assigned.
        Me.m_intAverageTemperatureGridIndex = Me.m_objMainScreenParametersManager.GetItemIndexInGrid(MainScreenParametersKeys.m_intAverageTemperature)
        If (config_set.main_screen_set.cust_main_screen(config_set.comm_set.conn_type) = True) Then   'This code is needed for customizing the parameters in User mode
            Call Me.m_objMainScreenParametersManager.SetAllParametersDisplayStatusToDisplay()
            ' The flag is cleared after use, so all parameters are reset to displayed only once
            ' per time it is set.
            config_set.main_screen_set.cust_main_screen(config_set.comm_set.conn_type) = False
        End If
        Call SetControllerMainScreenUniqParametersNames()
    End Sub

    Public Overridable Sub CheckPassword()
    End Sub

    Public Sub SetTablePermmision()
        ' Only the User level makes tables read-only; any other level leaves the flag as it was.
        If Me.PasswordLevel <> PasswordLevel.Velvono Then
            If Me.PasswordLevel = PasswordLevel.User Then
                Me.m_boolTablesAreReadOnly = True
            End If
        End If
    End Sub

    Public Overridable Sub SaveRelayTestFormLayout(ByVal RelayTestLayoutConfig As RelayTestFormLayout)
    End Sub
    ''' <summary>
    ''' The base property always reads Nothing and ignores assignments.
    ''' </summary>
    Public Overridable Property RelayTestFormLayout As RelayTestFormLayout
        Get
            Return Nothing
        End Get
        Set(ByVal value As RelayTestFormLayout)
        End Set
    End Property
    Public Sub CloseRelayTestForm()

        If Not Me.m_frmRelaysTestLayout Is Nothing Then
            If Me.m_frmRelaysTestLayout.IsDisposed = False Then
                Me.m_frmRelaysTestLayout.Close()
            End If
        End If
        ' DisposeObject is called in every case, whether the form was closed here, was already
        ' disposed, or is Nothing.
        Call DisposeObject(Me.m_frmRelaysTestLayout)
    End Sub
    Public Sub DisplayRelayTestForm()
        If Not Me.m_frmRelaysTestLayout Is Nothing Then
            If Me.m_frmRelaysTestLayout.IsDisposed = False Then
                Me.m_frmRelaysTestLayout.Show()
                Me.m_frmRelaysTestLayout.Activate()
            Else
                ' A disposed form is not shown; the relay test status is set to Off instead. A
                ' form that is Nothing changes nothing.
                Me._RelayTestStatus = DalnoMex.RelayTestStaus.Off
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same as DisplayRelayTestForm plus BringToFront, except that a disposed form leaves the relay
    ''' test status unchanged.
    ''' </summary>
    Sub BringRelayTestFormToFront()
        If Not Me.m_frmRelaysTestLayout Is Nothing Then
            If Me.m_frmRelaysTestLayout.IsDisposed = False Then
                Me.m_frmRelaysTestLayout.Show()
                Me.m_frmRelaysTestLayout.Activate()
                Me.m_frmRelaysTestLayout.BringToFront()
            End If
        End If
    End Sub

End Class
