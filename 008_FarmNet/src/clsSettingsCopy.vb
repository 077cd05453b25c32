' Each copy_exist_set first resets its own structure with its initializer, then pulls fields from
' the loaded set in one pass. Booleans and plain numbers are taken as stored, so a stored False or
' zero overrides whatever the initializer set. A field passed through Utilities.has_valid_value is
' taken only when that call returns True; otherwise the initializer's value stays. Arrays are
' copied element by element into the arrays the initializer built, not swapped for the stored
' ones.
Imports DalnoMex

''' <summary>
''' Copying a loaded Config.xml into the settings: each set starts from its defaults, then takes
''' the stored values (Config.copy_exist_set calls these for the main screen, auto collect and
''' debug sets, as it does for the others).
''' </summary>
Partial Public Structure main_screen_settings
    Public Sub copy_exist_set(ByVal exist_set As main_screen_settings)
        Try
            Initialize()
            ' The third argument is the value Initialize has just put in the field, and a rejected
            ' stored value leaves exactly that value in place.
            If Utilities.has_valid_value(exist_set.CollectResolution, , CollectResolution) Then CollectResolution = exist_set.CollectResolution
            If Utilities.has_valid_value(exist_set.CollectDir, Nothing, modConsts.HistoryFolder) Then CollectDir = exist_set.CollectDir
            ' Taken without a check, so a stored False turns collecting off whatever the default
            ' is.
            DoCollect = exist_set.DoCollect
            CollectWithTitle = exist_set.CollectWithTitle
            ' The stored arrays fill the six entries by connection type; a shorter array leaves the rest as initialized.
            CopyArray(exist_set.cust_main_screen, cust_main_screen)
            CopyArray(exist_set.hidden_columns, hidden_columns)
            CopyArray(exist_set.FirstColor, FirstColor)
            CopyArray(exist_set.SecondColor, SecondColor)
            CopyArray(exist_set.ThirdColor, ThirdColor)
        Catch ex As Exception
            ' The Try covers the whole copy: if a step throws, the error is logged, fields copied
            ' before it keep their stored values and the rest stay as Initialize set them.
            WriteErrorToFile("clsXML", "main_screen_settings - copy_exit_set", 0, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Copies only the indices both arrays have: a source of 8 entries into a six-entry target
    ''' fills 0 to 5 and drops 6 and 7. A Nothing source leaves the target untouched. Target is
    ''' written in place, so the field keeps the array object and length Initialize gave it.
    ''' </summary>
    Private Shared Sub CopyArray(Of T)(ByVal Source() As T, ByVal Target() As T)
        If Source Is Nothing Then Exit Sub
        For i As Integer = 0 To Math.Min(Source.Length, Target.Length) - 1
            Target(i) = Source(i)
        Next
    End Sub
End Structure

Partial Public Structure AutoCollectSetting
    ''' <summary>
    ''' initialize() has to run first so that a field failing its check falls back to the
    ''' initialized value rather than to what the structure held before.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As AutoCollectSetting)
        initialize()
        If Utilities.has_valid_value(exist_set.CollectTime, Nothing, "00:00") Then CollectTime = exist_set.CollectTime
        If Utilities.has_valid_value(exist_set.TimeIntervals, , TimeIntervals) Then TimeIntervals = exist_set.TimeIntervals
        ' Taken without a check, so a stored False switches automatic collect off.
        AutoCollectActive = exist_set.AutoCollectActive
        ' The stored watchdog time is taken only when has_valid_value accepts it with the given
        ' arguments; otherwise the value from initialize() stays.
        If Utilities.has_valid_value(exist_set.CollectWatchdogTimeInMinutes, 0, 60) Then CollectWatchdogTimeInMinutes = exist_set.CollectWatchdogTimeInMinutes
    End Sub
End Structure

Partial Public Structure Debug_Setting
    ''' <summary>
    ''' Every debug switch is taken as stored; an empty version list keeps the default one.
    ''' </summary>
    Public Sub copy_exist_set(ByVal exist_set As Debug_Setting)
        Initialize()
        show_hex = exist_set.show_hex
        show_main_screen_data_transportion_in_logger = exist_set.show_main_screen_data_transportion_in_logger
        save_controller_buffer = exist_set.save_controller_buffer
        keep_saving_main_screen = exist_set.keep_saving_main_screen
        internet_debug_mode = exist_set.internet_debug_mode
        internet_debug_IP = exist_set.internet_debug_IP
        internet_debug_Port = exist_set.internet_debug_Port
        delete_logger_file_at_app_startup = exist_set.delete_logger_file_at_app_startup
        show_serial_comm_event_handler_in_logger = exist_set.show_serial_comm_event_handler_in_logger
        log_application_start_sequence = exist_set.log_application_start_sequence
        LogCommPortScan = exist_set.LogCommPortScan
        log_modem_test = exist_set.log_modem_test
        LogStandardTableRead = exist_set.LogStandardTableRead
        LogMainScreenThread = exist_set.LogMainScreenThread
        LogScanProcess = exist_set.LogScanProcess
        ShowProtocolErrors = exist_set.ShowProtocolErrors
        log_fast_history_loading_and_validating = exist_set.log_fast_history_loading_and_validating
        logHistoryReadProcess = exist_set.logHistoryReadProcess
        StartScanWithImage = exist_set.StartScanWithImage
        LogUploadProcess = exist_set.LogUploadProcess
        LogAlarmProcess = exist_set.LogAlarmProcess
        EneableSiloEvents = exist_set.EneableSiloEvents
        CollectSiloEvents = exist_set.CollectSiloEvents
        ' The only debug value checked before copying; a rejected resolution keeps the one
        ' Initialize set.
        If Utilities.has_valid_value(exist_set.SiloEventsCollectResolution, , SiloEventsCollectResolution) Then SiloEventsCollectResolution = exist_set.SiloEventsCollectResolution
        LeakDebug = exist_set.LeakDebug
        HideMessageForm = exist_set.HideMessageForm
        PreventScanningAtStartup = exist_set.PreventScanningAtStartup
        SlowMainScreenThread = exist_set.SlowMainScreenThread
        ' Copied with no range check, so any stored number, zero included, becomes the hold-out
        ' time.
        MainScreenHoldoutTimeInMiliSeconds = exist_set.MainScreenHoldoutTimeInMiliSeconds
        WriteOffLineMode = exist_set.WriteOffLineMode
        If exist_set.CollectSiloEventsSupportingControllersVersion IsNot Nothing AndAlso exist_set.CollectSiloEventsSupportingControllersVersion.Count > 0 Then
            ' The list is assigned by reference, so both sets then share one list object.
            CollectSiloEventsSupportingControllersVersion = exist_set.CollectSiloEventsSupportingControllersVersion
        End If
    End Sub
End Structure
