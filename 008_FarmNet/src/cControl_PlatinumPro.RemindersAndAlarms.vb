' Links a Platinum controller to the application for passwords, temperature reminders, active
' alarms and table-signature checks, plus two helpers that overwrite the controller clock and
' mortality for a test. Each device exchange follows one pattern: build a table object, initialize
' it from m_objTablesConfigurator, ReadData, CopyData FromDevice, then change fields and CopyData
' ToDevice before TransmitData. Reminder values are converted between controller units and display
' units by a pair of inverse functions, and the reminder path splits at memory version 15. Alarm
' codes become text through GetAlaramMessage into m_listAlarmsNew, and the status ends up on the
' main screen. A nested class carries the preference fields passed to table initialization.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports DalnoMex.cSystemeDate
Imports Rotem.Common
Imports SolnoLio
Imports ControllerConfiguration
Imports PlatinumPro
Imports PlatinumPigs
Imports DevicesGroupsManager
Imports SolnoLio.clsTableCollection

Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController


#Region "--------------------------- Properties ---------------------------"

#End Region


#Region "Public Var"

    Public password As PlatinumPro.Password
    Public activeAlarms As PlatinumPro.ActiveAlarm
    Public m_boolUpdateTempReminder As Boolean
    ''' <summary>
    ''' Last alarm state found by CheckActiveAlarm; it keeps its value between calls and is appended
    ''' to the "COMMON_Alarm_Status" language key on every call.
    ''' </summary>
    Private MainScreenAlarmStatus As Byte
    ''' <summary>
    ''' Baseline table signatures, indexed by table number; filled by ReadCachTable(True) and
    ''' refreshed by CompareCacheSignatures after a mismatch.
    ''' </summary>
    Private m_listByteCach As List(Of Int16)


#End Region

    Public Overrides Sub CheckPassword()
        ' Both flags start False, so a failed read or an exception leaves no password prompt
        ' requested.
        PasswordRequired = False
        AskUserForPWD = False

        Try

            password = New PlatinumPro.Password
            password.InitializeTable(m_objTablesConfigurator, Nothing)

            Dim ok As Boolean

            ok = password.ReadData(m_intControllerNumber, 0)

            If Not ok Then
                WriteLoggerFile("Controller Pro", "CheckPassword", 0, 0, " FAILED to read PWD Data -> return status SEARCH_BARN_DONE_FAILED", 0, True, False, "", False, False)
                Exit Sub
            End If

            password.CopyData(DataDirection.FromDevice)

            ' control_pass holds master at index 0, user passwords 1 to 5 at indexes 1 to 5, and
            ' the visitor password at 6.
            control_pass(0) = password.MasterPassword

            For i As Int32 = 1 To 5
                control_pass(i) = password.UserPassword(i)
            Next

            control_pass(6) = password.VisitorPassword


            ' Only a nonzero master password asks the user for a password; PasswordRequired is not
            ' set to True anywhere here.
            If password.MasterPassword <> 0 Then
                WriteLoggerFile("Controller Pro", "CheckPassword", 0, 0, " password.MasterPassword <> 0 -> return status CHECK_PASSWORD", 0, True, False, "", False, False)
                AskUserForPWD = True
            Else
                WriteLoggerFile("Controller Pro", "CheckPassword", 0, 0, " password.MasterPassword = 0 -> return status SEARCH_BARN_DONE_OK", 0, True, False, "", False, False)
            End If


        Catch ex As Exception
            WriteLoggerFile("Controller Pro", "CheckPassword", 0, 0, " FAILED to read PWD Data -> return status SEARCH_BARN_DONE_FAILED", 0, True, False, "", False, False)

        End Try

    End Sub

    Protected Overrides Sub UpdateControllerTimeToMidnightForBITest()
        Dim m_objTempTimeTable As New PlatinumPro.Time
        ' Set before initialization so the table is built for a time-only update.
        m_objTempTimeTable.UpdateTimeOnly = True
        InitializeRequestedTableObject(m_objTempTimeTable, "Time")
        ' Read first so the other fields of the table keep the controller's values when it is
        ' written back with only SetTime changed.
        m_objTempTimeTable.ReadData(m_intControllerNumber, 0)
        m_objTempTimeTable.CopyData(DataDirection.FromDevice)
        m_objTempTimeTable.SetTime = "23:59"
        m_objTempTimeTable.CopyData(DataDirection.ToDevice)
        m_objTempTimeTable.TransmitData(m_intControllerNumber, 0)
        DisposeObject(m_objTempTimeTable)
    End Sub

    Protected Overrides Sub UpdateMortalityForBITest()
        Dim r As New Random
        Dim m_objTempMortalityTable As cTable
        m_objTempMortalityTable = New PlatinumPro.BirdInventory
        ' The related-object list is rebuilt to hold a single cEmptyTable with command &H75,
        ' dropping whatever it held before, and this is done before the mortality table is
        ' initialized.
        If _TableRelatedObjectList Is Nothing Then _TableRelatedObjectList = New List(Of Object)
        _TableRelatedObjectList.Clear()
        _TableRelatedObjectList.Add(New cEmptyTable)
        _TableRelatedObjectList(0).TableCmd = &H75
        InitializeRequestedTableObject(m_objTempMortalityTable, "Mortality")
        m_objTempMortalityTable.ReadData(m_intControllerNumber, 0)
        m_objTempMortalityTable.CopyData(DataDirection.FromDevice)
        ' Random.Next excludes its upper bound, so each of the four mortality values is between 1
        ' and 198.
        DirectCast(m_objTempMortalityTable, PlatinumPro.BirdInventory).UpdateMortality(r.Next(1, 199), r.Next(1, 199), r.Next(1, 199), r.Next(1, 199))
        m_objTempMortalityTable.CopyData(DataDirection.ToDevice)
        m_objTempMortalityTable.TransmitData(m_intControllerNumber, 0)
        DisposeObject(m_objTempMortalityTable)
        DisposeObject(r)

    End Sub

    Private Sub CheckReminderNew()
        Dim msgcmd As New SolnoLio.TempReminderNew()
        ' The flag is copied into the configuration and saved on every call, even when the method
        ' then leaves because the first load session has not finished.
        config_set.global_set.TempReminderFlag(m_intControllerNumber) = CType(m_objMain_Screen.TempReminderFlag, Integer)

        config_set.Save()
        If DoneFirstLoadSession = False Then Exit Sub ' Exit if we not finished load session (first transmitting success/failed)

        WriteLoggerFile("cController_PlatinumPro", "CheckReminderNew", m_intControllerNumber, 0, "TempReminderFlag Is Change!", 0, True, True, "", False, True)
        Try


            '' set filed space   
            msgcmd.InitializeTable(m_objTablesConfigurator, Nothing)
            GetCommandSize(msgcmd)

            ' if we success to read from current data to the scrren ..and set it in the screen
            If msgcmd.ReadData(m_intControllerNumber, 0) Then

                ' Fields are copied only after a successful read; on failure the day and
                ' temperatures keep their previous values, and ShowReminder still runs with them.
                msgcmd.CopyData(DataDirection.FromDevice)
                'Insert the data to the screen  
                m_intLastReminderDay = msgcmd.Day
                ' Controller temperatures are converted to display units as formatted text, then
                ' turned back into Single.
                m_intControllerCurrentTemperature = CSng(TempToViewLocalReminder(msgcmd.CurrentTarget))
                m_intControllerPreviusTemperature = CSng(TempToViewLocalReminder(msgcmd.PrevTarget))
            End If

            ShowReminder()
            m_boolUpdateTempReminder = True
        Catch ex As Exception
            WriteErrorToFile("cController_PlatinumPro", "CheckReminderNew", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    Private Function TempToViewLocalReminder(ByVal temp As Single) As String

        ' With unit u taken as an integer, the result is (1 + 0.8u)·temp + 32u to one decimal: u =
        ' 0 leaves 25 as "25.0", u = 1 turns 25 into 1.8·25 + 32 = "77.0".
        Return String.Format("{0:0.0}", ((1 + 0.8 * CInt(m_objProgramConfigData.TemperatureUnit)) * temp) + (32 * CInt(m_objProgramConfigData.TemperatureUnit)))

    End Function

    Public Function TempToTransmitLocalReminder(ByVal temp As Single) As Single
        ' Inverse of TempToViewLocalReminder: (temp − 32u) / (1 + 0.8u), so with u = 1, 77 gives
        ' 45 / 1.8 = 25, and with u = 0 the value passes through unchanged.
        Return CSng(((temp - (32 * CInt(m_objProgramConfigData.TemperatureUnit))) / (1 + (0.8 * CInt(m_objProgramConfigData.TemperatureUnit)))))
    End Function

    Public Overrides Function CheckReminder() As Boolean
        Try

            ' An open reminder window blocks a new check, so the caller sees False until it is
            ' closed.
            If ReminderWindowIsActive() = True Then Return False

            '-1 Check that we know the temperature at controller 
            '-2 Update reminder data (if we are waiting for the controller)
            '-3 Check that controller temp and reminder data are actual

            If ConfirmReminder() = True Then ' check that we know the temp We already reading this data from the controller
                ' ConfirmReminder is checked again after this update because it must hold for the
                ' refreshed day and reference temperature as well, not only the earlier ones.
                GetUpdateReminderData(m_intLastReminderDay, m_intControllerReferenceSetTemperature)
                If ConfirmReminder() = True Then ' Check that both data are updated
                    Return True

                End If

            End If

            Return False

        Catch ex As Exception
            ' Any exception counts as "no reminder".
            WriteErrorToFile("cController", "CheckReminder", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' The reminder of memory version 15 and up: CheckReminderNew has read the reminder's day and
    ''' current target (TempReminderNew), and the window shows them as ShowReminder does.
    ''' </summary>
    Private Sub ShowReminderNew()
        Try
            ' An existing reminder window is reused; a new form is created only when none is
            ' active.
            If ReminderWindowIsActive() = False Then
                m_frmTeperatureReminder = New frmTempReminder()
            End If
            If m_frmTeperatureReminder.Visible = True Then Exit Sub
            m_frmTeperatureReminder.last_day = m_intLastReminderDay
            ' The window takes the temperature in hundredths as an integer, e.g. 77.0 becomes
            ' 7700; unlike ShowReminder this path sets no position or TopMost.
            m_frmTeperatureReminder.CurrentTemperature = CInt(m_intControllerCurrentTemperature * 100)
            m_frmTeperatureReminder.barn = m_intControllerNumber
            m_frmTeperatureReminder.Show()
        Catch ex As Exception
            WriteErrorToFile("cController", "ShowReminderNew", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    Public Overrides Sub ShowReminder()

        ' Controllers with memory version 15 and up use the reminder table read by
        ' CheckReminderNew and skip the older confirm-and-update path below.
        If m_objProgramConfigData.MemoryVersion >= 15 Then
            ShowReminderNew()
            Exit Sub
        End If
        Try
            If ConfirmReminder() = True Then ' check that both data are updated
                Dim minReminderDay As Int16
                GetUpdateReminderData(minReminderDay, m_intControllerReferenceSetTemperature)
                If ConfirmReminder() = True Then ' check that both data are updated
                    m_intControllerReferenceSetTemperature = m_intControllerCurrentSetTemperature


                    If ReminderWindowIsActive() = False Then
                        m_frmTeperatureReminder = New frmTempReminder()
                    End If


                    If m_frmTeperatureReminder.Visible = True Then Exit Sub


                    ' Static locals are computed once, from the sizes at the first call, and keep
                    ' their values across calls.
                    Static n As Integer = CInt((g_frmMainForm.Width / 2) - (m_frmTeperatureReminder.Width / 2))
                    Static y As Integer = CInt((g_frmMainForm.Height / 2) - (m_frmTeperatureReminder.Height / 2))

                    m_frmTeperatureReminder.TopMost = True
                    m_frmTeperatureReminder.Location = New Point(n, y)
                    ' Each shown window is moved 10 pixels down and right of the last one; e.g. a
                    ' 1000-pixel-wide main form and a 400-pixel window start at x = 300, and once
                    ' x reaches 600 both coordinates go back to the centre.
                    n = n + 10
                    y = y + 10

                    If n >= (g_frmMainForm.Width - m_frmTeperatureReminder.Width) Or y >= (g_frmMainForm.Height - m_frmTeperatureReminder.Height) Then
                        n = CInt((g_frmMainForm.Width / 2) - (m_frmTeperatureReminder.Width / 2))
                        y = CInt((g_frmMainForm.Height / 2) - (m_frmTeperatureReminder.Height / 2))
                    End If
                    m_frmTeperatureReminder.last_day = m_intLastReminderDay
                    ' The reference temperature was just taken from the current set temperature,
                    ' so the window shows that value.
                    m_frmTeperatureReminder.CurrentTemperature = m_intControllerReferenceSetTemperature
                    m_frmTeperatureReminder.barn = m_intControllerNumber
                    m_frmTeperatureReminder.Show()
                End If
            End If


        Catch ex As Exception
            WriteErrorToFile("cController", "CheckReminder", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' The parameters share names with the class fields, so the fields are not changed; the values
    ''' are written only to the controller.
    ''' </summary>
    Public Function UpdateControllerReminderDataNew(ByVal m_intLastReminderDay As Int16, ByVal m_intControllerCurrentTemperature As Single, ByVal m_intControllerPreviusTemperature As Single) As Boolean

        Dim msgcmd As New SolnoLio.TempReminderNew()
        msgcmd.InitializeTable(m_objTablesConfigurator, Nothing)
        ' Command &H109 is set after initialization, replacing whatever command InitializeTable
        ' gave the table.
        msgcmd.TableCmd = &H109
        msgcmd.Day = m_intLastReminderDay
        ' Display-unit values are converted back to controller units before sending, e.g. 77.0 °F
        ' becomes 25 when the unit is 1.
        msgcmd.CurrentTarget = TempToTransmitLocalReminder(m_intControllerCurrentTemperature)
        msgcmd.PrevTarget = TempToTransmitLocalReminder(m_intControllerPreviusTemperature)
        msgcmd.CopyData(DataDirection.ToDevice)

        Return msgcmd.TransmitData(m_intControllerNumber, 0)

    End Function

    ''' <summary>
    ''' Returns Nothing unless the main screen reports an alarm-flag change, so callers can tell "no
    ''' change" apart from "read".
    ''' </summary>
    Public Overrides Function ReadActiveAlarms(ByRef activeAlarms As PlatinumPro.ActiveAlarm) As Object

        'if is the first time if Alarmflag active will be also for firsttime. then we need to force the read
        If m_objMain_Screen.AlarmFlagHasChange = True Then

            activeAlarms.InitializeTable(m_objTablesConfigurator, Nothing)
            GetCommandSizeAlarm(activeAlarms)

            ' The table is read only when GetCommandSizeAlarm leaves room for at least one alarm;
            ' the object is returned either way, unread when the maximum is zero.
            If activeAlarms.MaxActiveAlarms > 0 Then
                activeAlarms.ReadData(m_intControllerNumber, 0)
                activeAlarms.CopyData(DataDirection.FromDevice)
            End If

            Return DirectCast(activeAlarms, Object)
        End If

        Return Nothing
    End Function

    Public Sub CheckActiveAlarm(ByVal ReceivedAlarms As PlatinumPro.ActiveAlarm)

        m_activeAlarm = New PlatinumPro.ActiveAlarm
        ' A fresh ActiveAlarm is read every call; when ReadActiveAlarms returns Nothing the stored
        ' alarms and list stay as they were.
        m_activeAlarm = CType(ReadActiveAlarms(m_activeAlarm), PlatinumPro.ActiveAlarm)
        If m_activeAlarm IsNot Nothing Then

            m_objControllerActiveAlarms = m_activeAlarm
            ' The text list is cleared here so it holds only the alarms of this read.
            m_listAlarmsNew.Clear()

            Select Case m_activeAlarm.CheckActiveAlarm
                Case MainScreenAlarm.ALARM_ON

                    MainScreenAlarmStatus = MainScreenAlarm.ALARM_ON
                    PrepareAlarmsForUpload(m_objControllerActiveAlarms)
                    SetAlarmShow()

                    DisplayAlarm(m_activeAlarm)
                    ' Alarm-on starts the site countdown for DoProtectedFunction, while the normal
                    ' state below starts DoFunctionFinished instead; a reset starts neither.
                    ApplicationTimersClassObj.StartCoundown("Site", DalnoMex.CountdownEventsID.DoProtectedFunction, 1, Nothing)

                Case Else
                    If m_activeAlarm.CheckResetAlarm() = MainScreenAlarm.ALARM_RESET Then
                        MainScreenAlarmStatus = MainScreenAlarm.ALARM_RESET
                        AlarmResetLoad(m_objControllerActiveAlarms)
                    Else
                        MainScreenAlarmStatus = MainScreenAlarm.ALARM_NORMAL
                        ApplicationTimersClassObj.StartCoundown("Site", DalnoMex.CountdownEventsID.DoFunctionFinished, 1, Nothing)
                    End If

            End Select
        End If

        ' Runs even when nothing was read, so the main screen shows the status saved by the last
        ' call, or the default 0 before any status was set.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.AlarmStatus, Language("COMMON_Alarm_Status" & MainScreenAlarmStatus), m_intControllerNumber)
    End Sub

    Private Sub PrepareAlarmsForUpload(ControllerActiveAlarms As PlatinumPro.ActiveAlarm)
        ControllerActiveAlarms.LangCollection = Language_Alarm
        If m_objControllerDate.IsEmpty() = True Then m_objControllerDate.Init()
        Try
            ' The loop reads m_activeAlarm rather than the parameter; in CheckActiveAlarm both
            ' refer to the same object, so the texts keep the controller's alarm order.
            If m_activeAlarm.ListStructActiveAlarm.Count > 0 Then
                For i = 0 To m_activeAlarm.ListStructActiveAlarm.Count - 1

                    m_listAlarmsNew.Add(GetAlaramMessage(m_activeAlarm.ListStructActiveAlarm(i).Code, config_set.global_set.languageIndex))
                Next
            End If
        Catch ex As Exception
            ' A failure part-way leaves m_listAlarmsNew with the texts added before it.
            WriteErrorToFile("Ccontrol_PaltinumPro", "PrepareAlarmsForUpload", m_intControllerNumber, 0, "While parsing received alarms data:" & vbCrLf & ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    Private Sub AlarmResetLoad(ControllerActiveAlarms As PlatinumPro.ActiveAlarm)
        ControllerActiveAlarms.LangCollection = Language_Alarm
        If m_objControllerDate.IsEmpty() = True Then m_objControllerDate.Init()
        Try
            ' Same mapping as PrepareAlarmsForUpload, used when the controller reports an alarm
            ' reset.
            If m_activeAlarm.ListStructActiveAlarm.Count > 0 Then
                For i = 0 To m_activeAlarm.ListStructActiveAlarm.Count - 1

                    m_listAlarmsNew.Add(GetAlaramMessage(m_activeAlarm.ListStructActiveAlarm(i).Code, config_set.global_set.languageIndex))

                Next
            End If
        Catch ex As Exception
            WriteErrorToFile("Ccontrol_PaltinumPro", "AlarmResetLoad", m_intControllerNumber, 0, " data:" & vbCrLf & ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    Public Function GetAlaramMessage(AlarmCode As Integer, SelectedLanguage As Lang) As String

        Dim Alarm_msg As MyCol
        ' The language file is loaded again on every call, that is once per alarm code.
        Alarm_msg = Load_International_Msg(SelectedLanguage, LanguageFolder & "Alarm.csv")
        'End.Scale.Blockage - 8f06
        'End.Scale.ReadError -8f05
        'End.Scale.WiringError - 8f04
        'End.Moisture sens ReadError - 8f0b
        'End.Moisture sens ReadError - 8f0c
        Dim tempStr As String
        Dim alarmText As String

        If AlarmCode = 0 Then ' for alarm reset
            alarmText = "....."
        Else

            ' The low byte picks the text: code 773 (&H305) gives 773 And 255 = 5, and Trim
            ' removes the leading space Str adds, giving key "Alarm_List_5".
            alarmText = CStr(Alarm_msg.item("Alarm_List_" & Trim(Str(AlarmCode And 255))))
        End If

        Dim i As Int32 = 0

        ' The text up to the first '#' is joined with the high part of the code and the rest; e.g.
        ' "Fan # failure" with code 773 has 773/256 truncated to 3 and becomes "Fan 3 failure".
        i = InStr(alarmText, "#")

        If i > 0 Then
            tempStr = Left(alarmText, i - 1)
            ' A zero high part drops the '#' without putting a number in its place.
            If Fix(AlarmCode / 256) <> 0 Then
                tempStr = tempStr & Fix(AlarmCode / 256)
            End If
            tempStr = tempStr & Right(alarmText, Len(alarmText) - i)
            alarmText = tempStr
        End If

        Return alarmText

    End Function

    Protected Overridable Sub ReadCachTable(ByVal CachToRead As Boolean)

        Dim _objCommandCach As New PlatinumPro.PlatinumTablesSignatures
        _objCommandCach.InitializeTable(m_objTablesConfigurator, Nothing)
        Dim ok As Boolean = True

        Dim CommandSizefloat As Boolean = GetCommandSize(_objCommandCach)

        ' Nothing is read when GetCommandSize returns False, leaving both the baseline and the
        ' change flag untouched.
        If CommandSizefloat Then


            ok = _objCommandCach.ReadData(m_intControllerNumber, 0)
            _objCommandCach.CopyData(DataDirection.FromDevice)

            If ok = True Then
                ' A call with True must come first: the comparison indexes m_listByteCach by table
                ' number, up to 289, so the baseline needs at least 290 entries.
                If (CachToRead = True) Then
                    _objCommandCach.GetCurrentSigntures(m_listByteCach)
                Else
                    CompareCacheSignatures(_objCommandCach)
                End If
            End If

        End If
    End Sub

    Public Sub CompareCacheSignatures(CachTable As PlatinumPro.PlatinumTablesSignatures)


        Dim TablesNumbers As List(Of Short)
        Dim TableNumber As Short
        ' Cleared on each call, so the flag reports only changes found by this comparison.
        m_byteCheckCachChange = False
        TablesNumbers = New List(Of Short)(New Short() {12, 43, 103, 109, 155, 199, 289})
        For Each TableNumber In TablesNumbers
            ' The first mismatching table sets the flag and replaces the whole baseline with the
            ' current signatures; the tables after it are not checked.
            If CachTable.CompareSignature(TableNumber, m_listByteCach(TableNumber)) = False Then
                m_byteCheckCachChange = True
                CachTable.GetCurrentSigntures(m_listByteCach)
                Return
            End If

        Next

    End Sub


    ''' <summary>
    ''' Holds controller settings as public fields for table initialization; only the two relay-card
    ''' lists are copied on assignment, and Dispose clears them.
    ''' </summary>
    Public Class PP_ProTablesPreferencesInitiatorObj : Inherits TablesPreferencesInitiator


#Region "Class Parameters"

#Region "Sypplay unit system counter"

        Public ZoneInletOpMode As ZoneInletOperationMode
        Public DevicesGroupsManager As cDevicesGroupsManager
        Public Configurator As clsControllerConfiguratorManager
        Public FeedInventory As List(Of Single) = New List(Of Single)
#End Region


#End Region

#Region "Constractor"

        Public Sub New(_objCommincationMessageAssembly As Object)
            ' The message-assembly object is only passed on to the base initiator.
            MyBase.New(_objCommincationMessageAssembly)

        End Sub

#End Region

#Region "Properties"
        Public NofAnalogInputCards As Object
        Public PlatinumVersion301AndUp As Object
        Public ByWeightCurvePoint As CurvePoint
        Public PressureCardFailed As YES_NO


        Private m_objRelaysCardInfo As List(Of Object)

        Public ArmControllerType As Boolean
        Public FeedCycleInCycle As Boolean
        Public CurveSelector As Integer
        Public MinimumVentilation As YES_NO
        Public NaturalVentilation As YES_NO
        Public TunnelVentilation As YES_NO
        Public LevelControl As LevelControl
        Public GrowingZone As Byte
        Public NumberOfSilos As Byte
        Public SiloSelected As Boolean
        Public FeedScaleFlag As Boolean
        Public FeedArea As Boolean
        Public EnableChill As Boolean
        Public AdvanceFeed As Boolean


        Public PlatinumType As ControllerType
        Public MemoryVersion As Int16
        Public HistoryViewItems As List(Of String)

        Public HeatMode As VarHeatMode
        Public WodReduce As Single

        Public FirstTunnelLevel As Byte
        Public Property RelaysCardInfo As List(Of Object)
            Get
                If (m_objRelaysCardInfo IsNot Nothing) Then
                    Return m_objRelaysCardInfo
                Else
                    Return Nothing
                End If
            End Get
            Set(value As List(Of Object))
                ' Assigning Nothing is ignored and keeps the previous list; any other list is
                ' copied into a new one that shares the same element references.
                If Not IsNothing(value) Then
                    m_objRelaysCardInfo = New List(Of Object)
                    m_objRelaysCardInfo.AddRange(value.ToArray())
                End If


            End Set
        End Property

        Private m_intListRelaySwitchCardType As List(Of SWITCHED_CARD_TYPE)

        Public Property ListRelaySwitchCardType() As List(Of SWITCHED_CARD_TYPE)

            Get
                If (m_intListRelaySwitchCardType IsNot Nothing) Then
                    Return m_intListRelaySwitchCardType
                Else
                    Return Nothing
                End If

            End Get

            Set(value As List(Of SWITCHED_CARD_TYPE))
                ' Same copy-on-set rule as RelaysCardInfo: the caller's list can change later
                ' without affecting this one.
                If Not IsNothing(value) Then
                    m_intListRelaySwitchCardType = New List(Of SWITCHED_CARD_TYPE)
                    For i = 0 To value.Count - 1
                        m_intListRelaySwitchCardType.Add(value(i))

                    Next

                End If

            End Set

        End Property

#End Region

#Region "Hidden Functions"


        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The base class is disposed first, then the feed inventory, then the relay-card
            ' entries are set to Nothing one by one before the list itself is released.
            MyBase.Dispose(disposing)
            DisposeObject(FeedInventory)
            If m_objRelaysCardInfo IsNot Nothing Then
                For i As Int16 = 0 To m_objRelaysCardInfo.Count - 1
                    m_objRelaysCardInfo(i) = Nothing
                Next
            End If
            m_objRelaysCardInfo = Nothing
            ListRelaySwitchCardType = Nothing
        End Sub

#End Region

    End Class

End Class
