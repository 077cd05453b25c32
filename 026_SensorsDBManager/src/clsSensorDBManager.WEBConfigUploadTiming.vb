' Reads a one-row web configuration table into the upload settings of the nested WEBConfig class
' and works out when the next scheduled upload may start. ParseWebDSConfig runs under m_objSync,
' copies each column into fields, and falls back to defaults for a missing upload time or retry
' count. It also records whether the time, tables, houses or timings changed, which forces its log
' line. TimeToCollect is the polling entry: it derives the interval unit, rebuilds
' m_objNextTimeToUpload through one of three schedulers whenever m_boolNextTimeUploadIsSet is
' False, then lets IsUploadCanStart decide; a m_objTimeToCollect of 1 Jan 2010 00:00 marks that a
' minute-level countdown must restart.
Imports System.Data.SqlClient
Imports DalnoMex
Imports SolnoLio
Imports System.ServiceModel
Imports System.Xml.Serialization

Partial Public Class clsSensorDBManager
    Inherits cUnits

    ''' <summary>
    ''' Holds one main screen parameter key with the device group name and the two enum values
    ''' passed alongside it.
    ''' </summary>
    Public Structure MainScreenKeyMetaData
        Public MainScreenSensorKeyName As MainScreenParametersKeys
        Public MainScreenSensorDeviceGroupName As String
        Public MainScreenSensorDeviceType As MDT_UnitTypes
        Public MainScreenSensorDeviceUnitType As MDT_DeviceType
        Public Sub New(MainScreenSensorKeyName As MainScreenParametersKeys, _
                       MainScreenSensorDeviceGroupName As String, MainScreenSensorDeviceType As MDT_UnitTypes, _
                       MainScreenSensorDeviceUnitType As MDT_DeviceType)
            Me.MainScreenSensorKeyName = MainScreenSensorKeyName
            Me.MainScreenSensorDeviceGroupName = MainScreenSensorDeviceGroupName
            Me.MainScreenSensorDeviceType = MainScreenSensorDeviceType
            Me.MainScreenSensorDeviceUnitType = MainScreenSensorDeviceUnitType
        End Sub
    End Structure

    ''' <summary>
    ''' Collects MainScreenKeyMetaData entries in the order Add is called; List does not check for
    ''' duplicates, so the same key can be added twice.
    ''' </summary>
    Public Class ControllerMainScreenKeyMetaData
        Private m_listObjMainScreenKeyMetaData As List(Of MainScreenKeyMetaData)
        Private m_temp As MainScreenKeyMetaData
        Public Sub New()
            m_listObjMainScreenKeyMetaData = New List(Of MainScreenKeyMetaData)
        End Sub

        Public Sub Add(MainScreenSensorKeyName As MainScreenParametersKeys, _
                       MainScreenSensorDeviceGroupName As String, MainScreenSensorDeviceType As MDT_UnitTypes, _
                       MainScreenSensorDeviceUnitType As MDT_DeviceType)
            ' MainScreenKeyMetaData is a structure, so adding m_temp to the list stores a copy,
            ' and replacing m_temp on the next call does not change entries already stored.
            Utilities.DisposeObject(m_temp)
            m_temp = New MainScreenKeyMetaData(MainScreenSensorKeyName, MainScreenSensorDeviceGroupName, _
                                               MainScreenSensorDeviceType, MainScreenSensorDeviceUnitType)
            m_listObjMainScreenKeyMetaData.Add(m_temp)
        End Sub


    End Class

    Partial Private Class WEBConfig

        ''' <summary>
        ''' Reads only Rows(0), so an empty table throws here; every column except SaveLocalyToEXCEL
        ''' and NumberOfRetrys is read without a Columns.Contains check and must exist.
        ''' </summary>
        Public Sub ParseWebDSConfig(dtWEBConfig As System.Data.DataTable)

            ' Holds m_objSync for the whole parse, so other code locking the same object never
            ' sees a half-applied configuration.
            SyncLock m_objSync
                Dim DebugStr As String
                Dim ConfigurationIsChange As Boolean = False
                ' Set by any change in upload time, tables, houses, interval, main screen wait or
                ' download interval; at the end it forces the config log line to be written.
                Dim r_boolCheckAgainstDB As Boolean = False
                Dim objTempList As List(Of String)
                Dim objTempIntList As List(Of Integer)

                Active = False
                DebugStr = vbNewLine + vbTab + "[Active turn from " + Active.ToString + " to "
                Active = CType(dtWEBConfig.Rows(0).Item("ActiveCollectUpload"), Boolean)
                DebugStr = DebugStr + Active.ToString

                ' A new upload time clears m_boolNextTimeUploadIsSet, so the next TimeToCollect
                ' call rebuilds the schedule instead of keeping the old target.
                If UploadTime <> Trim(dtWEBConfig.Rows(0).Item("AutoCollectTime")) Then r_boolCheckAgainstDB = True : m_boolNextTimeUploadIsSet = False
                UploadTime = Trim(dtWEBConfig.Rows(0).Item("AutoCollectTime"))
                If UploadTime = "" Then ConfigurationIsChange = True
                ' Val reads only leading digits and returns 0 for text, so "7:30" gives hour 7 and
                ' minute 30, while "x:y" gives 00:00 rather than the 23:00 default.
                If UploadTime.Contains(":") Then
                    Try
                        m_intUploadHourTime = Val(UploadTime.Split(CType(":", Char))(0))
                        m_intUploadMinuteTime = Val(UploadTime.Split(CType(":", Char))(1))
                    Catch ex As Exception
                        Utilities.WriteErrorToFile("DataUploader", "ParseWebDSConfig", ERRORLEVELS.FATALERROR, , "Parsing Upload Time" + vbNewLine + ex.ToString, , , "DataUploader", )
                        ConfigurationIsChange = True
                    End Try
                End If
                ' Reached only for an empty time or a parse exception; a non-empty time without a
                ' colon, such as "2300", is stored as text but leaves the previous hour and minute
                ' values in place.
                If ConfigurationIsChange Then
                    UploadTime = "23:00"
                    m_intUploadHourTime = 23
                    m_intUploadMinuteTime = 0
                End If
                DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[UploadTime set to " + UploadTime + " "

                If dtWEBConfig.Columns.Contains("SaveLocalyToEXCEL") Then
                    SaveLocalyToExcel = CType(dtWEBConfig.Rows(0).Item("SaveLocalyToEXCEL"), Boolean)
                    DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[SaveLocalyToEXCEL set to " + SaveLocalyToExcel.ToString + " "
                End If

                ' Entries are split on commas without trimming, so "a, b" yields " b", and the
                ' comparisons below are exact string matches.
                objTempList = New List(Of String)(dtWEBConfig.Rows(0).Item("CollectTablesList").ToString.Split(CType(",", Char())))
                ' Tables added to or missing from the current list cause a reload. A change
                ' found earlier in this parse also forces it.
                If UploadTables.Count > 0 Then
                    ' Except works in both directions as a set difference, so reordering or
                    ' repeating a table name alone does not count as a change.
                    If UploadTables.Except(objTempList).ToList.Count > 0 OrElse objTempList.Except(UploadTables).ToList.Count > 0 Then r_boolCheckAgainstDB = True
                Else
                    r_boolCheckAgainstDB = True
                End If

                ' The table list is rebuilt only when a change was found, and the time check above
                ' can also trigger a rebuild even if the tables are the same.
                If r_boolCheckAgainstDB Then
                    UploadTables.Clear()
                    UploadTables.AddRange(dtWEBConfig.Rows(0).Item("CollectTablesList").ToString.Split(CType(",", Char())))
                End If
                DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[UploadTables set to " + dtWEBConfig.Rows(0).Item("CollectTablesList").ToString + " "
                ' A list that ValidateList rejects leaves Active False for this configuration,
                ' whatever ActiveCollectUpload said.
                If Not ValidateList(UploadTables) Then Active = False

                ' An empty CollectHouses value leaves UploadHouses as it was and skips the houses
                ' line in the log.
                If Trim(dtWEBConfig.Rows(0).Item("CollectHouses")) = "" Then
                    'UploadHouses Did not set in DB
                Else
                    ' Only numeric entries take part in the comparison, so "1,2,x" and the
                    ' existing houses 1 and 2 count as equal.
                    If UploadHouses.Count > 0 Then
                        objTempIntList = New List(Of Integer)
                        objTempList.Clear()
                        objTempList.AddRange(dtWEBConfig.Rows(0).Item("CollectHouses").ToString.Split(CType(",", Char())))
                        For Each strValue As String In objTempList
                            If IsNumeric(strValue) Then objTempIntList.Add(CType(strValue, Integer))
                        Next
                        If UploadHouses.Except(objTempIntList).ToList.Count > 0 OrElse objTempIntList.Except(UploadHouses).ToList.Count > 0 Then r_boolCheckAgainstDB = True
                        Utilities.DisposeObject(objTempIntList)

                    Else
                        r_boolCheckAgainstDB = True
                    End If
                    Utilities.DisposeObject(objTempList)

                    ' r_boolCheckAgainstDB may already be True from the time or table checks, in
                    ' which case the houses are cleared and reloaded even when they did not
                    ' change.
                    If r_boolCheckAgainstDB Then
                        Dim objHousesList As List(Of String)
                        objHousesList = New List(Of String)(dtWEBConfig.Rows(0).Item("CollectHouses").ToString.Split(CType(",", Char())))
                        UploadHouses.Clear()
                        ' If validation fails, UploadHouses stays empty after the Clear and
                        ' uploading is turned off.
                        If ValidateList(objHousesList) Then
                            For Each strValue As String In objHousesList
                                UploadHouses.Add(strValue)
                            Next
                        Else
                            Active = False
                        End If
                    End If
                    DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[CollectHouses set to " + dtWEBConfig.Rows(0).Item("CollectHouses").ToString + " "
                End If
                ' A new interval also invalidates the computed next upload time, the same way a
                ' new upload time does.
                If UploadIntervals <> dtWEBConfig.Rows(0).Item("CollectUploadInterval") Then r_boolCheckAgainstDB = True : m_boolNextTimeUploadIsSet = False
                UploadIntervals = CType(dtWEBConfig.Rows(0).Item("CollectUploadInterval"), COLLECT_RESULOTION)
                DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[UploadIntervals set to " + UploadIntervals.ToString + " "

                ' Reused from the upload time check and reset here, so that only the retry setting
                ' decides the default below.
                ConfigurationIsChange = False
                If dtWEBConfig.Columns.Contains("NumberOfRetrys") Then
                    ' A missing NumberOfRetrys column or a value of 0 ends up as 3 retries.
                    If NumberOfTagsUploadRetrys <> dtWEBConfig.Rows(0).Item("NumberOfRetrys") Then NumberOfTagsUploadRetrys = CType(dtWEBConfig.Rows(0).Item("NumberOfRetrys"), Integer)
                    DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[NumberOfRetrys set to " + NumberOfTagsUploadRetrys.ToString + " "
                    If NumberOfTagsUploadRetrys = 0 Then
                        ConfigurationIsChange = True
                    End If
                Else
                    ConfigurationIsChange = True
                End If
                ' ConfigurationIsChange is cleared after the upload time check, so here it
                ' only reflects the retry setting.
                If ConfigurationIsChange Then NumberOfTagsUploadRetrys = 3
                NumberOfRecordsToUpload = CType(dtWEBConfig.Rows(0).Item("NumberOfRecordsToUpload"), Integer)
                DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[NumberOfRecordsToUpload set to " + dtWEBConfig.Rows(0).Item("NumberOfRecordsToUpload").ToString + " "

                ' A changed wait time only marks the configuration as changed; it does not clear
                ' m_boolNextTimeUploadIsSet, so the schedule is kept.
                If WaitTimeBetweenMainScreenUpload <> dtWEBConfig.Rows(0).Item("WaitTimeBetweenMainScreenUpload") Then r_boolCheckAgainstDB = True
                WaitTimeBetweenMainScreenUpload = CType(dtWEBConfig.Rows(0).Item("WaitTimeBetweenMainScreenUpload"), Integer)
                DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[WaitTimeBetweenMainScreenUpload set to " + dtWEBConfig.Rows(0).Item("WaitTimeBetweenMainScreenUpload").ToString + " Seconds"

                RealTimeHousesToUpdate.AddRange(dtWEBConfig.Rows(0).Item("RealTimeHousesToUpdate").ToString.Split(CType(",", Char())))
                'WEB Config Table
                If DownloadSettingIntervalsInMinutes <> dtWEBConfig.Rows(0).Item("DownloadSettingIntervalInMinutes") Then DownloadSettingIntervalsInMinutes = CType(dtWEBConfig.Rows(0).Item("DownloadSettingIntervalInMinutes"), Integer) : r_boolCheckAgainstDB = True
                ' Logs the next upload time as it stands before any rebuild; a cleared flag is
                ' acted on only by the next TimeToCollect call.
                DebugStr = DebugStr + "]" + vbNewLine + vbTab + "[Next time to upload: " + m_objNextTimeToUpload.ToString
                ' The log is forced when any tracked setting changed or when m_listLogOptions(3)
                ' is set.
                Utilities.WriteLoggerFile("", "", ERRORLEVELS.OK, , "Config values for account " + Me.AccountID.ToString + ":" + DebugStr, , r_boolCheckAgainstDB OrElse m_listLogOptions(3), False, "DataUploader", )


            End SyncLock
        End Sub

        ''' <summary>
        ''' True only when both the house and the table are selected. Names are compared
        ''' case-insensitively, and "Scale History" is checked as "scale". For example, house 4
        ''' listed with tables "Scale,Feed" and the name "Scale History" returns True. Any exception
        ''' is logged and gives False.
        ''' </summary>
        Public Function IsTableSelectForUpload(HouseNumber As Integer, TableName As String) As Boolean
            Try
                If UploadHouses.Contains(HouseNumber) Then
                    If TableName.ToLower = "scale history" Then TableName = "scale"
                    If UploadTables.Select(Function(x) x.ToLower).Contains(TableName.ToLower) Then Return True
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("DataUploader", "IsTableSelectForUpload", ERRORLEVELS.FATALERROR, , "(Table Name: " + TableName + ")" + ex.ToString, , , "DataUploader", )
            End Try
            Return False
        End Function
        ''' <summary>
        ''' Returns whether an upload should start now; TimeToCollectInSeconds comes back as the
        ''' seconds left until m_objNextTimeToUpload. An empty UploadTime returns False and leaves
        ''' both the argument and the schedule untouched.
        ''' </summary>
        Public Function TimeToCollect(ByRef TimeToCollectInSeconds As Integer, CurrentUploadState As UploadStates, Optional LogProcess As Boolean = False) As Boolean
            Dim intTimeInterval As DateInterval = DateInterval.Hour
            Dim IntervalFormat As COLLECT_RESULOTION_TIME_FORMAT = COLLECT_RESULOTION_TIME_FORMAT.InSecoconds 'initialize
            Dim ContinueCollect As Boolean = False


            If UploadTime = "" Then
                Return False
            Else
                Utilities.WriteLoggerFile("DataUploader", "TimeToCollect", ERRORLEVELS.OK, , "TimeToCollectInSeconds = " + TimeToCollectInSeconds.ToString + " UploadTime=" + UploadTime, , LogProcess, , "DataUploader", )
                ' Must run first: it fixes the DateInterval unit and m_intTimeIntervalAsHour that
                ' the scheduler and IsUploadCanStart both use.
                SetNextUploadTimeParameters(intTimeInterval, IntervalFormat, False)
                If Not m_boolNextTimeUploadIsSet Then SetNextUploadTime(TimeToCollectInSeconds, intTimeInterval, IntervalFormat, CurrentUploadState, LogProcess)
                ContinueCollect = IsUploadCanStart(intTimeInterval, TimeToCollectInSeconds)
                Return ContinueCollect
            End If
        End Function
        ''' <summary>
        ''' Starts with m_intTimeIntervalAsHour as the interval in hours. For intervals up to EHours
        ''' it switches the unit to seconds and converts again with the caller's format (InSecoconds
        ''' from TimeToCollect), so the field then holds seconds despite its name. Longer intervals
        ''' keep the caller's Hour unit and set DATE_ONLY.
        ''' </summary>
        Private Sub SetNextUploadTimeParameters(ByRef Intervals As DateInterval, ByRef returnFormat As COLLECT_RESULOTION_TIME_FORMAT, Optional LogProcess As Boolean = False)
            Try
                m_intTimeIntervalAsHour = Utilities.ConvertCollectTimeResulotion(UploadIntervals, COLLECT_RESULOTION_TIME_FORMAT.HOURS, REFERENCE_TIME.DATABASE_MARKUP)
            Catch ex As Exception
                Utilities.WriteErrorToFile("DataUploader", "TimeToCollect", ERRORLEVELS.FATALERROR, , "in  Utilities.ConvertCollectTimeResulotion {A}" + ex.ToString, , , "DataUploader", )
            End Try

            ' Compares enum values by number, so every resolution at or below EHours takes the
            ' seconds-based path.
            Select Case UploadIntervals
                Case Is <= COLLECT_RESULOTION.EHours
                    Intervals = DateInterval.Second
                    Try
                        m_intTimeIntervalAsHour = Utilities.ConvertCollectTimeResulotion(UploadIntervals, returnFormat, REFERENCE_TIME.DATABASE_MARKUP)
                        Utilities.WriteLoggerFile("DataUploader", "TimeToCollect", ERRORLEVELS.OK, , "UploadIntervals = " + UploadIntervals.ToString + " returnFormat=" + returnFormat.ToString + " m_intTimeIntervalAsHour=" + m_intTimeIntervalAsHour.ToString, , LogProcess, , "DataUploader", )
                    Catch ex As Exception
                        Utilities.WriteErrorToFile("DataUploader", "TimeToCollect", ERRORLEVELS.FATALERROR, , "in  Utilities.ConvertCollectTimeResulotion {B}" + ex.ToString, , , "DataUploader", )
                    End Try
                Case Else
                    returnFormat = COLLECT_RESULOTION_TIME_FORMAT.DATE_ONLY
            End Select
        End Sub
        ''' <summary>
        ''' E1Day is tested first, so a daily interval never takes the hours path; every other value
        ''' above EHours is hour-based, and everything else is minute-level.
        ''' </summary>
        Private Sub SetNextUploadTime(ByRef TimeToCollectInSeconds As Integer, Intervals As DateInterval, returnFormat As COLLECT_RESULOTION_TIME_FORMAT, CurrentUploadState As UploadStates, Optional LogProcess As Boolean = False)
            If UploadIntervals = COLLECT_RESULOTION.E1Day Then
                SetNextUploadTimeForOnceADayInterval(CurrentUploadState)
            Else
                If UploadIntervals > COLLECT_RESULOTION.EHours Then
                    SetNextUploadTimeForHoursIntervals(Intervals, returnFormat, LogProcess)
                Else
                    SetNextUploadTimeForMinutesIntervals(Intervals, LogProcess)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Targets today at the configured hour and minute. For a target of 23:00, when idle at
        ''' 23:05, DeltaSec is -300, so the target moves to tomorrow. At 23:00:30 it is -30 and
        ''' stays today, and any non-IDLE state also keeps today's time.
        ''' </summary>
        Private Sub SetNextUploadTimeForOnceADayInterval(CurrentUploadState As UploadStates)
            m_objNextTimeToUpload = New Date(Now.Year, Now.Month, Now.Day, m_intUploadHourTime, m_intUploadMinuteTime, 0)
            Dim DeltaSec As Integer = DateDiff(DateInterval.Second, Now, m_objNextTimeToUpload)
            If DeltaSec < 0 Then ' Time already elapsed need to move to same time but next day
                If CurrentUploadState = UploadStates.IDLE And Math.Abs(DeltaSec) > 60 Then
                    m_objNextTimeToUpload = DateAdd(DateInterval.Day, 1, m_objNextTimeToUpload)
                End If
            End If
            m_boolNextTimeUploadIsSet = True
            Utilities.WriteLoggerFile("DataUploader", "TimeToCollect", ERRORLEVELS.OK, , "Collecting Once A Day At: " + m_objNextTimeToUpload.ToString, , True, False, "DataUploader", True, True)
        End Sub

        ''' <summary>
        ''' Gets a base time from Midnight and steps forward one interval at a time. For a 4 hour
        ''' interval, a midnight base and a time of 09:30, the steps go 00:00 (9 hours behind),
        ''' 04:00 (5 behind) and 08:00 (1 behind). The loop then stops, and one more step gives
        ''' 12:00.
        ''' </summary>
        Private Sub SetNextUploadTimeForHoursIntervals(Intervals As DateInterval, returnFormat As COLLECT_RESULOTION_TIME_FORMAT, Optional LogProcess As Boolean = False)
            Try
                Try
                    m_objTempTime = Utilities.ConvertCollectTimeResulotion(UploadIntervals, returnFormat, REFERENCE_TIME.Midnight, , True)
                Catch ex As Exception
                    Utilities.WriteErrorToFile("DataUploader", "TimeToCollect", ERRORLEVELS.FATALERROR, , "in  Utilities.ConvertCollectTimeResulotion {C}" + ex.ToString, , , "DataUploader", )
                End Try
                ' DateDiff with the Hour unit counts hour boundaries crossed, not elapsed time, so
                ' 08:59 to 09:01 counts as 1.
                If DateDiff(Intervals, m_objTempTime, Now) >= Utilities.ConvertCollectTimeResulotion(UploadIntervals, COLLECT_RESULOTION_TIME_FORMAT.HOURS, REFERENCE_TIME.DATABASE_MARKUP) Then
                    'must adjust to today 
                    Do While DateDiff(Intervals, m_objTempTime, Now) >= Utilities.ConvertCollectTimeResulotion(UploadIntervals, COLLECT_RESULOTION_TIME_FORMAT.HOURS, REFERENCE_TIME.DATABASE_MARKUP)
                        m_objTempTime = DateAdd(Intervals, m_intTimeIntervalAsHour, m_objTempTime)
                    Loop
                    m_objNextTimeToUpload = DateAdd(Intervals, m_intTimeIntervalAsHour, m_objTempTime)

                ElseIf DateDiff(Intervals, m_objTempTime, Now) < Utilities.ConvertCollectTimeResulotion(UploadIntervals, COLLECT_RESULOTION_TIME_FORMAT.HOURS, REFERENCE_TIME.DATABASE_MARKUP) And (DateDiff(Intervals, m_objTempTime, Now) > 0) Then
                    m_objNextTimeToUpload = DateAdd(Intervals, m_intTimeIntervalAsHour, m_objTempTime)
                ElseIf DateDiff(Intervals, m_objTempTime, Now) <= 0 Then 'Bigger or the same
                    'LEAVE AS IS - IT IS OK
                    m_objNextTimeToUpload = m_objTempTime
                Else
                    m_objNextTimeToUpload = DateAdd(Intervals, m_intTimeIntervalAsHour, m_objTempTime)
                End If
                Utilities.WriteLoggerFile("DataUploader", "TimeToCollect", ERRORLEVELS.OK, , "Collect Time is initialize to " + m_objNextTimeToUpload.ToString, , True, False, "DataUploader", True, True)
                ' Set only when no exception escaped, so a failed calculation is tried again on
                ' the next call.
                m_boolNextTimeUploadIsSet = True

            Catch ex As Exception
                Utilities.WriteErrorToFile("DataUploader", "TimeToCollect", ERRORLEVELS.FATALERROR, , "in  Utilities.ConvertCollectTimeResulotion {D}" + ex.ToString, , , "DataUploader", )
            End Try
        End Sub

        ''' <summary>
        ''' Starts a countdown only when m_objTimeToCollect holds the 2010 marker, targeting now
        ''' plus m_intTimeIntervalAsHour seconds. Otherwise the running countdown in
        ''' m_objNextTimeToUpload is left alone, even though the flag was cleared.
        ''' </summary>
        Private Sub SetNextUploadTimeForMinutesIntervals(Intervals As DateInterval, Optional LogProcess As Boolean = False)
            Try
                Utilities.WriteLoggerFile("DataUploader", "TimeToCollect", ERRORLEVELS.OK, , "DateAdd m_objTimeToCollect = " + m_objTimeToCollect.ToString, , LogProcess, , "DataUploader", )
                If StartNewCountdown() Then
                    m_objNextTimeToUpload = DateAdd(Intervals, m_intTimeIntervalAsHour, Now)
                    ' Keeps a copy of the target so that StartNewCountdown returns False until
                    ' IsUploadCanStart writes the marker back.
                    m_objTimeToCollect = New Date(m_objNextTimeToUpload.Ticks)
                    Utilities.WriteLoggerFile("DataUploader", "TimeToCollect", ERRORLEVELS.OK, , "Collect Time is initialize to " + m_objNextTimeToUpload.ToString, , True, False, "DataUploader", True, True)
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("DataUploader", "TimeToCollect", ERRORLEVELS.FATALERROR, , "{BB}" + vbNewLine + ex.ToString, , , "DataUploader", )
            End Try
        End Sub
        Private Function IsUploadCanStart(Intervals As DateInterval, ByRef TimeToCollectInSeconds As Integer) As Boolean
            Dim ContinueCollect As Boolean = False
            TimeToCollectInSeconds = DateDiff(DateInterval.Second, Now, m_objNextTimeToUpload)
            ' An upload starts only when the scheduled time is between 1 and 59 seconds ahead.
            ' With a next time of 12:00:00, checking at 11:59:15 gives 45 and starts. A time
            ' already reached or passed gives 0 or less and does not start; the schedule is
            ' then worked out again on the next call.
            If TimeToCollectInSeconds < 60 And TimeToCollectInSeconds > 0 Then m_boolNextTimeUploadIsSet = False : ContinueCollect = True
            ' The flag is cleared so the next call reschedules. For minute-level intervals, the
            ' marker is also written so that a new countdown starts from the current time.
            If TimeToCollectInSeconds <= 0 Then
                m_boolNextTimeUploadIsSet = False
                If UploadIntervals >= COLLECT_RESULOTION.E5Minutes And UploadIntervals <= COLLECT_RESULOTION.EHours Then m_objTimeToCollect = New Date(2010, 1, 1, 0, 0, 0)
            End If
            ' After a start, minute-level intervals reset the countdown marker. Hour-level
            ' intervals move the target forward one interval, for example from 12:00 to 16:00 for
            ' 4 hours, though the cleared flag recalculates it on the next call anyway.
            If ContinueCollect Then
                Select Case UploadIntervals
                    Case COLLECT_RESULOTION.E5Minutes To COLLECT_RESULOTION.EHours
                        m_objTimeToCollect = New Date(2010, 1, 1, 0, 0, 0)
                    Case COLLECT_RESULOTION.EHours + 1 To COLLECT_RESULOTION.E1Day - 1
                        m_objNextTimeToUpload = DateAdd(Intervals, m_intTimeIntervalAsHour, m_objNextTimeToUpload)
                End Select
            End If
            Return ContinueCollect
        End Function
        ''' <summary>
        ''' Compares only the year, month, day, hour and minute with 1 Jan 2010 00:00, so the
        ''' seconds of the marker are ignored.
        ''' </summary>
        Private Function StartNewCountdown() As Boolean
            If m_objTimeToCollect.Year = 2010 And m_objTimeToCollect.Month = 1 And m_objTimeToCollect.Day = 1 And m_objTimeToCollect.Hour = 0 And m_objTimeToCollect.Minute = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

    ''' <summary>
    ''' Delegate for a handler that receives a Boolean WCF connect result.
    ''' </summary>
    Private Delegate Sub ConnectWCFToServerResultEventHandler(ByVal WCFConnectResult As Boolean)

End Class
