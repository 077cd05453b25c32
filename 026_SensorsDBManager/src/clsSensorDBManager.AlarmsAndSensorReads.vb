' Converts controller readings and alarm tables into server-shaped tag tables and hands them to
' `m_objWCF`. It also decides whether a sensor read still needs uploading, and loads the sensor
' unit list and the server table templates. Main-screen data goes into a table that
' `AddMainScreenRealTimeDataToQueue` pushes onto `m_objRealTimeDataQueue`, and
' `UploadRealTimeDataDurringTableUpload` pops and sends one such table per call. Alarm tables are
' enqueued by `HandleRealTimeAlarmsUploadRequest`; `StartAlarmsUpload` then moves
' `m_enumRealTimeUploadState` to `UPDATE_REALTIME_ALARMS_IN_SERVER` when the queue is not empty,
' and `UpdateRealTimeAlarmsServerTable` sends one table and returns the state to `IDLE`.
' `LoadFlockSensorsFromDB` must run before `CompareSensorReadDBVersion`, because it fills
' `m_dtSensorsOnDB` and sets the error flag that the comparison reads.
Imports DalnoMex
Imports SolnoLio
Imports System.Collections.Concurrent
Imports System.IO

Partial Public Class clsSensorDBManager
    Inherits cUnits

    ''' <summary>
    ''' Builds one tag row for every cell of `HouseRealTimeData` (rows × columns), so 2 rows of 5
    ''' columns give up to 10 rows in a single table. Every column counts as a tag, including
    ''' `Growth_Day`, `Flock` and `ControllerDT`. `FarmID` comes from `m_objStructConfig.AccountID`,
    ''' not from the parameter.
    ''' </summary>
    Private Sub AddMainScreenRealTimeDataToQueue(ByVal AccountID As Integer, ByVal HouseRealTimeData As Object,
                                               ByVal HouseNumber As Integer, ByVal ControllerType As Integer, ByVal RoomNumber As Integer)

        Dim BlnFirstLoop As Boolean = False
        ' Only the date part of today is formatted with the server date pattern; the time is
        ' appended as unpadded hour:minute:second (for example "9:5:3") and is parsed back with
        ' `m_objServerCulture` for each row.
        Dim sampleTime As DateTime = New DateTime(Now.Year, Now.Month, Now.Day)

        Dim SampleDateStr As String = String.Format("{0:" & m_objServerCulruteInfo.m_strServerDatePattern & "} {1}:{2}:{3}", sampleTime, Now.Hour, Now.Minute, Now.Second)
        DisposeObject(sampleTime)

        Dim CurrentFlockRealTimeData As DataTable = GetTableTamplate(ServerTablesTamplates.RealTimeTags)
        ' `HouseRealTimeData` is typed `Object`, so `Rows`, `Columns` and the indexers are
        ' resolved late-bound at run time.
        For I As Object = 0 To HouseRealTimeData.Rows.Count - 1

            For colCount As Object = 0 To HouseRealTimeData.Columns.Count - 1
                ' The tag ID combines the controller type, the fixed table name "Main Screen" and
                ' the column name. It is written to the shared field `m_strSensorID`, which is
                ' overwritten for every cell.
                m_strSensorID = CreateSignature("#", ControllerType, "Main Screen", HouseRealTimeData.Columns(colCount).ColumnName)

                ' Set for any visited cell; together with the row count it decides whether the
                ' table is pushed.
                BlnFirstLoop = True

                ' A failure in one cell is logged and skips only that cell. The row is added last,
                ' so no partly filled row reaches the table.
                Try
                    m_objNewSensorDBRow = CurrentFlockRealTimeData.NewRow
                    m_objNewSensorDBRow.Item("TagID") = m_strSensorID
                    m_objNewSensorDBRow.Item("GrowthDay") = HouseRealTimeData(I)("Growth_Day")
                    m_objNewSensorDBRow.Item("RValue") = ConvertSensorValue("Main Screen", HouseRealTimeData.Columns(colCount).ColumnName, HouseRealTimeData(I)(colCount), ControllerType)

                    ' If the date string does not parse, `RDateTime` stays unset and the row is
                    ' still added.
                    Try
                        m_objNewSensorDBRow.Item("RDateTime") = Date.Parse(SampleDateStr, m_objServerCulture)
                    Catch ex As Exception

                    End Try

                    Try
                        ' The controller timestamp is copied only when the template has that
                        ' column. A source without a `ControllerDT` column throws here, and the
                        ' exception is swallowed.
                        If m_objNewSensorDBRow.Table.Columns.Contains("ControllerDT") Then
                            m_objNewSensorDBRow.Item("ControllerDT") = HouseRealTimeData(I)("ControllerDT")
                        End If
                    Catch ex As Exception

                    End Try
                    If m_objNewSensorDBRow.Table.Columns.Contains("RoomNumber") Then
                        m_objNewSensorDBRow.Item("RoomNumber") = RoomNumber
                    End If
                    m_objNewSensorDBRow.Item("HouseID") = HouseNumber
                    m_objNewSensorDBRow.Item("FarmID") = m_objStructConfig.AccountID
                    m_objNewSensorDBRow.Item("ControllerID") = ControllerType
                    ' The flock for every row is taken from the first source row.
                    m_objNewSensorDBRow.Item("FlockID") = HouseRealTimeData.Rows(0)("Flock")

                    CurrentFlockRealTimeData.Rows.Add(m_objNewSensorDBRow)
                Catch ex As Exception
                    WriteErrorToFile("DataUploader", "AddMainScreenRealTimeDataToQueue", HouseNumber, 0, ex.ToString, 0, False, "DataUploader", True)
                End Try
            Next colCount
        Next I
        ' Pushed once any column was visited and a row was added.
        If BlnFirstLoop AndAlso CurrentFlockRealTimeData.Rows.Count > 0 Then
            ' The whole table for this house is pushed as one item, which the upload routine later
            ' pops as one unit.
            m_objRealTimeDataQueue.Push(CurrentFlockRealTimeData)
        End If

        DisposeObject(CurrentFlockRealTimeData)
    End Sub

    ''' <summary>
    ''' Sends at most one pushed table per call. A popped table with no rows, or whose first
    ''' `HouseID` is not numeric, is dropped without being sent. The table is renamed "RealTimeTags"
    ''' and a copy is wrapped in a new `DataSet` for `InsertRealTimeData`.
    ''' </summary>
    Private Sub UploadRealTimeDataDurringTableUpload()
        WriteLoggerFile("DataUploader", "UploadRealTimeDataDurringTableUpload", 0, 0, "Check If Real Time Data Waiting to be uploaded", 0, True, True, "DataUploader", True, False)
        Dim RealTimeDataForWCF As New DataSet
        Dim HouseNumber As Integer
        Dim CurrentFlockRealTimeData As DataTable = Nothing

        Try
            ' `TryPop` returning `False` leaves the local as `Nothing`, so nothing is sent.
            If m_objRealTimeDataQueue.Count > 0 AndAlso m_objRealTimeDataQueue.TryPop(CurrentFlockRealTimeData) Then
                If CurrentFlockRealTimeData.Rows.Count > 0 Then
                    If IsNumeric(CurrentFlockRealTimeData.Rows(0).Item("HouseID")) Then
                        CurrentFlockRealTimeData.TableName = "RealTimeTags"
                        HouseNumber = CurrentFlockRealTimeData.Rows(0).Item("HouseID")
                        RealTimeDataForWCF.Tables.Add(CurrentFlockRealTimeData.Copy)
                        m_objWCF.InsertRealTimeData(RealTimeDataForWCF, m_objStructConfig.AccountID)
                    End If
                End If
            End If
        Catch ex As Exception
            ' `HouseNumber` is still 0 in this message if the failure happens before the house ID
            ' is read.
            WriteErrorToFile("DataUploader", "UploadRealTimeDataDurringTableUpload", 0, 0, "While In Process of UPLOAD REAL TIME DATA DURRING COLLECT FOR HOUSE: " & HouseNumber & ": " & vbNewLine & ex.ToString, 0, True, "DataUploader", True)
        End Try

        DisposeObject(CurrentFlockRealTimeData)
        DisposeObject(RealTimeDataForWCF)
    End Sub

#Region "Alarms"
    ''' <summary>
    ''' Typed overload. The ready flag is cleared first, so an empty table or a failing copy leaves
    ''' it `False` even if an earlier call had set it. Only tables with at least one row are
    ''' enqueued, which lets the upload step read `Rows(0)` of whatever it dequeues.
    ''' </summary>
    Private Sub HandleRealTimeAlarmsUploadRequest(ByVal SensorTableData As DataTable, ByVal HouseNumber As Integer, ByVal RoomNumber As Integer,
                                                  ByVal ControllerType As Integer, ByVal FlockNumber As Integer)
        Try
            m_boolAlarmsReadyForUpload = False
            If SensorTableData.Rows.Count > 0 Then
                ' A copy is queued, so later changes by the caller to its own table do not reach
                ' the queued data.
                m_objRealtimeAlarmsQueue.Enqueue(SensorTableData.Copy)
                WriteLoggerFile("DataUploader", "UploadData", HouseNumber, 0, " S T A R T    U P L O A D    A L A R M S    S E N S O R S ", 0, m_listLogOptions(2), True, "DataUploader", True, True)
                m_boolAlarmsReadyForUpload = True
            End If
        Catch ex As Exception
            WriteErrorToFile("DataUploader", "UploadData", HouseNumber, 0, "Loading Alarms Process: " & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' Late-bound overload with the same logic. `Rows` and `Copy` are resolved at run time, so an
    ''' argument without them fails and is logged here.
    ''' </summary>
    Private Sub HandleRealTimeAlarmsUploadRequest(ByVal AccountID As Integer, ByVal SensorTableData As Object,
                                                  ByVal HouseNumber As Integer, ByVal RoomNumber As Integer,
                                                  ByVal ControllerType As Integer, ByVal FlockNumber As Integer)
        Try
            m_boolAlarmsReadyForUpload = False
            If SensorTableData.Rows.Count > 0 Then
                m_objRealtimeAlarmsQueue.Enqueue(SensorTableData.Copy)
                WriteLoggerFile("DataUploader", "UploadData", HouseNumber, 0, " S T A R T    U P L O A D    A L A R M S    S E N S O R S ", 0, m_listLogOptions(2), True, "DataUploader", True, True)
                m_boolAlarmsReadyForUpload = True
            End If
        Catch ex As Exception
            WriteErrorToFile("DataUploader", "UploadData", HouseNumber, 0, "Loading Alarms Process: " & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' Only selects the next state: `UPDATE_REALTIME_ALARMS_IN_SERVER` if alarm tables are waiting,
    ''' otherwise `IDLE`.
    ''' </summary>
    Private Sub StartAlarmsUpload()
        m_enumRealTimeUploadState = RealTimeUploadStates.IN_PROCESS


        If m_objRealtimeAlarmsQueue.Count > 0 Then
            m_enumRealTimeUploadState = RealTimeUploadStates.UPDATE_REALTIME_ALARMS_IN_SERVER
        Else
            m_enumRealTimeUploadState = RealTimeUploadStates.IDLE
        End If
    End Sub

    ''' <summary>
    ''' Dequeues one alarm table and first calls `GetHouseRealTimeAlarms` for its house, which is
    ''' logged as deleting the existing alarms. It then sends the table with `SetTags`. The state
    ''' always ends as `IDLE`, and a table whose send failed is not put back in the queue.
    ''' </summary>
    Private Sub UpdateRealTimeAlarmsServerTable()

        m_enumRealTimeUploadState = RealTimeUploadStates.IN_PROCESS

        Dim RealTimeDataForWCF As New DataSet
        Dim CurrentFlockRealTimeData As DataTable = Nothing
        Dim RealTimeDataFromWCF As DataTable
        Dim RealTimeAlarmsServerTable As New DataTable
        Dim intHouseNumber As Integer = 0

        RealTimeAlarmsServerTable = GetTableTamplate(ServerTablesTamplates.RealTimeAlarms)
        RealTimeAlarmsServerTable.TableName = "RealTimeAlarms"

        If m_objRealtimeAlarmsQueue.TryDequeue(CurrentFlockRealTimeData) Then
            If IsNumeric(CurrentFlockRealTimeData.Rows(0).Item("HouseID")) Then
                intHouseNumber = CurrentFlockRealTimeData.Rows(0).Item("HouseID")

                Try
                    WriteLoggerFile("DataUploader", "UpdateRealTimeAlarmsServerTable", intHouseNumber, 0, "Delete exist alarms", 0, m_listLogOptions(1), True, "DataUploader", True, False)
                    ' A failure in this step is logged and the upload still continues with
                    ' `SetTags`.
                    m_objWCF.GetHouseRealTimeAlarms(m_objStructConfig.AccountID, CurrentFlockRealTimeData.Rows(0).Item("HouseID"))
                Catch ex As Exception
                    WriteErrorToFile("SensorsDBManager", "UpdateRealTimeAlarmsServerTable", intHouseNumber, 0, "Error while try to delete exist alarms" & vbNewLine &
                                     ex.ToString, 0, False, "DataUploader", True)
                End Try

                Try
                    RealTimeDataForWCF.Tables.Clear()
                    RealTimeDataForWCF.Tables.Add(CurrentFlockRealTimeData.Copy)
                    ' The first table of the reply goes through `CheckWCFResponse`, which sets
                    ' `m_enumWCFResponse` for the check below.
                    RealTimeDataFromWCF = m_objWCF.SetTags(RealTimeDataForWCF, 10).Tables(0)
                    CheckWCFResponse(RealTimeDataFromWCF, "SetTags_RealTimeAlarms")

                    If m_enumWCFResponse <> WCFResponseOption.WCFResponseOK Then
                        WriteErrorToFile("SensorsDBManager", "UpdateRealTimeAlarmsServerTable", intHouseNumber, 0, "Error while try to update alarms in the server", 0, False, "DataUploader", True)

                    End If
                Catch ex As Exception
                    WriteErrorToFile("SensorsDBManager", "DownloadRealTimeAlarmsFromServer", 0, 0, "Failed to update alarms in the server" & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
                End Try
            End If
        End If

        m_enumRealTimeUploadState = RealTimeUploadStates.IDLE
    End Sub
#End Region

    ''' <summary>
    ''' Restores the last-read table from the saved XML file, using its first table. Without the
    ''' file, an empty table with the expected columns is built instead. If reading fails, the error
    ''' is logged and `m_objDTSensorsLastRead` keeps its previous value.
    ''' </summary>
    Private Sub LoadLastSensorsReadSentToServer()
        Try
            If My.Computer.FileSystem.FileExists(m_strSensorsListFolder & SENSORS_LAST_READ_FILE) Then
                Dim objLastSensorsReadDS As DataSet = New DataSet
                objLastSensorsReadDS.ReadXml(m_strSensorsListFolder & SENSORS_LAST_READ_FILE)

                m_objDTSensorsLastRead = objLastSensorsReadDS.Tables(0)
            Else
                CreateSensorsLastReadDBScheme()
            End If
        Catch ex As Exception
            WriteErrorToFile("DataUploader", "LoadLastSensorsReadSentToServer", 0, 0, ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    Private Sub CreateSensorsLastReadDBScheme()
        ' The table name is the file constant with ".DB" removed; the replace is case-sensitive.
        m_objDTSensorsLastRead = New DataTable(SENSORS_LAST_READ_FILE.Replace(".DB", ""))

        For i As Integer = 0 To m_listStrSensorsLastReadDBTableColumnsNames.Count - 1

            ' Columns are added in list order with the default string type.
            m_objDTSensorsLastRead.Columns.Add(m_listStrSensorsLastReadDBTableColumnsNames(i))
        Next
    End Sub

    ''' <summary>
    ''' Reads the tab-separated layout file and skips its header line. Each line gives sensor name,
    ''' unit name and a `SensorUnitType` enum name in that order. The key is the signature of unit
    ''' name and sensor name.
    ''' </summary>
    Private Sub CreateSensorsList()
        Dim SensorIdData As String()
        Dim linesList As List(Of String)
        Dim strUnitName As String
        Dim strSensorName As String
        Dim eSensorUnit As SensorUnitType
        Dim strSensorSignature As String
        Try

            linesList = File.ReadAllLines(m_strSensorsListFolder & SENSORS_LAYOUT_FILE).ToList

            For Each strLine As String In linesList.Skip(1)
                SensorIdData = strLine.Split(vbTab)

                ' A line with fewer than three fields, or an enum name that `Enum.Parse` does not
                ' accept, throws to the outer handler, which ends loading of all remaining lines.
                strUnitName = Trim(SensorIdData(1))
                eSensorUnit = [Enum].Parse(eSensorUnit.GetType, Trim(SensorIdData(2)))

                strSensorName = Trim(SensorIdData(0))
                strSensorSignature = CreateSignature("#", strUnitName, strSensorName)


                Try
                    ' A failing `Add`, such as a repeated signature, is logged and the loop goes
                    ' on with the next line.
                    m_listSensorUnitType.Add(strSensorSignature, eSensorUnit)

                Catch ex As Exception
                    WriteErrorToFile("SensorsDB", "CreateSensorsList", 0, 0, "List already contains: '" & strSensorSignature & "'" & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
                End Try
            Next
        Catch ex As Exception
            WriteErrorToFile("SensorsDB", "CreateSensorsList", 0, 0, "General" & ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' The key is the table name with spaces removed plus "#" plus the sensor name, so ("Main
    ''' Screen", "Temp") looks up "MainScreen#Temp". Any failed lookup returns `Text`.
    ''' </summary>
    Private Function GetTagUnit(ByVal TableName As String, ByVal SensorName As String) As SensorUnitType
        Dim key As String = TableName.Replace(" ", "") & "#" & SensorName
        Dim eSensorUnit As SensorUnitType = SensorUnitType.Text
        Try
            eSensorUnit = m_listSensorUnitType.Item(key)
        Catch ex As Exception

        End Try

        Return eSensorUnit
    End Function

    ''' <summary>
    ''' Does nothing when the account is not connected, which leaves the previous table and error
    ''' flag in place. On a non-OK reply or an exception the error flag is set, and
    ''' `CompareSensorReadDBVersion` then treats every non-alarm read as not new.
    ''' </summary>
    Private Sub LoadFlockSensorsFromDB(ByVal AccountID As Integer, ByVal ControllerID As Integer, ByVal FlockID As Integer, ByVal HouseID As Integer)
        Dim FlockTagsData As DataTable

        If Not m_boolAccountConnected Then Return

        Try
            m_boolErrReadingLastRecordsFromServer = False
            m_dtSensorsOnDB?.Dispose()
            FlockTagsData = m_objWCF.GetHouseTagsData(AccountID, ControllerID, FlockID, HouseID)
            CheckWCFResponse(FlockTagsData, "GetHouseTagsData")

            If m_enumWCFResponse = WCFResponseOption.WCFResponseOK Then
                ' A copy of the reply is kept as the reference for all the growth-day checks
                ' below.
                m_dtSensorsOnDB = FlockTagsData.Copy
            Else
                m_boolErrReadingLastRecordsFromServer = True
            End If
        Catch ex As Exception
            m_boolErrReadingLastRecordsFromServer = True
            WriteErrorToFile("SensorsDBManager", "LoadFlockSensorsFromDB", 0, 0, ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    Private Function IsSensorReadGrowthDayExist(ByVal GrowthDay As Integer, ByVal SensorId As String) As Boolean
        ' `Field(Of Integer)` throws on a `DBNull` `GrowthDay`, and every query here expects
        ' `m_dtSensorsOnDB` to be set.
        Dim query = From row In m_dtSensorsOnDB
                    Where row.Field(Of Integer)("GrowthDay") = GrowthDay AndAlso
                            row.Field(Of String)("TagID") = SensorId

        Return query.Any()
    End Function

    Private Function IsSensorIdExists(ByVal SensorId As String) As Boolean
        Dim query = From row In m_dtSensorsOnDB
                    Where row.Field(Of String)("TagID") = SensorId

        Return query.Any()
    End Function

    Private Function IsFlockAllreadyExist(ByVal FlockId As Integer, ByVal SensorId As String) As Boolean
        Dim query = From row In m_dtSensorsOnDB
                    Where row.Field(Of Integer)("FlockID") = FlockId AndAlso row.Field(Of String)("TagID") = SensorId

        Return query.Any()
    End Function

    ''' <summary>
    ''' Compares the read with the highest stored growth day for the tag. With stored days 12 and
    ''' 15, day 15 or later counts as latest and day 14 does not. `Max` throws on an empty set, so
    ''' callers first check that the tag exists.
    ''' </summary>
    Private Function IsSampleGrowthDayIsLaytest(ByVal GrowthDay As Integer, ByVal SensorId As String) As Boolean
        Dim SensorReadsForcurrentId = From row In m_dtSensorsOnDB
                                      Where row.Field(Of String)("TagID") = SensorId

        ' Get The Laytest Growth Day
        Dim LatestGrowthDay = (From tg In SensorReadsForcurrentId
                               Select tg.Field(Of Integer)("GrowthDay")).Max()

        Return GrowthDay >= LatestGrowthDay
    End Function
    ''' <summary>
    ''' The `GrowthDay` column itself is never treated as a new read. Every other name goes to the
    ''' server-history comparison.
    ''' </summary>
    Private Function IsSensorNew(ByVal SensorName As String, ByVal SensorTableName As String,
                                     ByVal FlockNumber As Integer, ByVal ControllerType As String,
                                     ByVal HouseNumber As Integer, ByVal GrowthDay As Integer,
                                     ByVal CurrentSampleReadSampleTime As String, ByVal TimeCheckIntrvals As DateInterval) As Boolean
        Dim isNew As Boolean = True
        If SensorName = "GrowthDay" Then Return False

        isNew = CompareSensorReadDBVersion(GrowthDay, FlockNumber, SensorName, SensorTableName, ControllerType, HouseNumber)

        Return isNew
    End Function
    ''' <summary>
    ''' Decides newness against a locally saved signature of flock, growth day and time. Order: no
    ''' saved signature → new; identical → not new; different flock → new; lower day → not new;
    ''' higher day → new; same day → compare times.
    ''' </summary>
    Private Function CompareSensorReadLoacl(ByVal SensorName As String, ByVal SensorTableName As String,
                                     ByVal CurrentSampleReadFlock As Integer, ByVal ControllerType As String,
                                     ByVal HouseNumber As Integer, ByVal CurrentSampleReadGrowthDay As Integer,
                                     ByVal CurrentSampleReadSampleTime As String, ByVal TimeCheckIntrvals As DateInterval) As Boolean

        If SensorTableName = "Alarms" Then Return True
        Dim LastSampleReadSignature As String
        Dim CurrentSampleReadSignature As String
        Dim LastSampleReadParamsList As List(Of String)
        Dim SensorID As String
        Dim SensorIsNew As Boolean = False

        ' This ID includes the house number, unlike the ID in the server-history comparison.
        SensorID = CreateSignature("#", ControllerType, SensorTableName, SensorName, HouseNumber)
        CurrentSampleReadSignature = CreateSignature("#", CurrentSampleReadFlock, CurrentSampleReadGrowthDay, CurrentSampleReadSampleTime)

        LastSampleReadSignature = GetSensorLastReadTimeSignature(SensorID)

        If LastSampleReadSignature = "" Then
            SensorIsNew = True
        Else
            ' The stored parts are read by index as flock, day and time. A non-numeric stored
            ' flock or day makes `CInt` throw out of this function, since those checks are outside
            ' the `Try`.
            LastSampleReadParamsList = ParseSignature(LastSampleReadSignature, "#")
            If CurrentSampleReadSignature = LastSampleReadSignature Then
                SensorIsNew = False
            ElseIf CurrentSampleReadFlock <> CInt(LastSampleReadParamsList(0)) Then
                SensorIsNew = True
            ElseIf CurrentSampleReadGrowthDay < CInt(LastSampleReadParamsList(1)) Then
                SensorIsNew = False
            ElseIf CurrentSampleReadGrowthDay > CInt(LastSampleReadParamsList(1)) Then
                SensorIsNew = True
            ElseIf Not SensorIsNew Then
                Dim dtCurrentSampleTime As Date
                Dim dtLastSampleTime As Date
                Dim lngTimeDiff As Long

                Try
                    ' Both times are parsed as time-of-day spans and placed on the same base date,
                    ' so only clock time is compared.
                    dtCurrentSampleTime = New Date(TimeSpan.Parse(CurrentSampleReadSampleTime).Ticks)
                    dtLastSampleTime = New Date(TimeSpan.Parse(LastSampleReadParamsList(2)).Ticks)
                    ' DateDiff returns dtLastSampleTime minus dtCurrentSampleTime in TimeCheckIntrvals units. With minutes,
                    ' current 14:05 and last 14:00 gives -5, so the read is newer and new.
                    lngTimeDiff = DateDiff(TimeCheckIntrvals, dtCurrentSampleTime, dtLastSampleTime, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                    If lngTimeDiff < 0 Then
                        SensorIsNew = True
                    End If
                Catch ex As Exception
                    WriteErrorToFile("DataUploader", "SensorSampleReadIsNew", m_objTableSensorsInProcessData.ControllerID, 0,
                                     ex.ToString, 0, False, "DataUploader", True)
                    'If a problem has occurred with the read time it is better to return true, 
                    '(a sensor that was already uploaded will be validated again later, 
                    '     but a sensor that is not in the db is not good)
                    SensorIsNew = True
                End Try

            End If
        End If
        ' The saved signature is replaced only for a new read. A stale read rewrites the old
        ' signature unchanged.
        If SensorIsNew Then
            LastSampleReadSignature = CurrentSampleReadSignature
        End If

        If Not SensorIsNew Then
            ' Stale reads are recorded through the error log, not the logger.
            WriteErrorToFile("DataUploader", "SensorSampleReadIsNew", m_objTableSensorsInProcessData.ControllerID, 0, "Sensor [" & SensorName & "] [ID:" & SensorID & "] read is not new", 0, False, "DataUploader", True)
        End If

        SaveLastSampleRead(SensorID, LastSampleReadSignature)

        Return SensorIsNew
    End Function

    ''' <summary>
    ''' Compares a read with the tag history fetched by `LoadFlockSensorsFromDB`. Alarms are always
    ''' new, and a failed fetch makes every other read not new. An empty history or an unknown tag
    ''' means new. Otherwise the read must be on or after the latest stored growth day: with stored
    ''' days 10 and 11, day 11 is new and day 9 is not.
    ''' </summary>
    Private Function CompareSensorReadDBVersion(ByVal GrowthDay As Integer, ByVal FlockNumber As Integer, ByVal SensorName As String, ByVal SensorTableName As String, ByVal ControllerType As String, ByVal HouseNumber As Integer) As Boolean
        If SensorTableName = "Alarms" Then Return True

        Dim surveyKey As String = String.Empty
        Dim SensorID As String
        Dim SensorIsNew As Boolean = False

        SensorID = CreateSignature("#", ControllerType, SensorTableName, SensorName)

        If m_boolErrReadingLastRecordsFromServer Then Return False

        If m_dtSensorsOnDB Is Nothing OrElse m_dtSensorsOnDB.Rows.Count = 0 Then
            Return True
        End If

        If Not IsSensorIdExists(SensorID) Then
            Return True
        End If

        SensorIsNew = IsSampleGrowthDayIsLaytest(GrowthDay, SensorID)

        Return SensorIsNew
    End Function

    ''' <summary>
    ''' The first table of the reply is checked as the response table, and a bad response is thrown
    ''' into the handler. That handler logs it and sets `Active` to `False`.
    ''' </summary>
    Private Sub DownloadTablesTemplatesFromServer()
        Dim dtErrorTable As DataTable

        Try

            m_dsServerTablesTemplates = m_objWCF.GetTablesTemplates

            dtErrorTable = m_dsServerTablesTemplates.Tables(0)
            CheckWCFResponse(dtErrorTable, "DownloadTablesTemplatesFromServer")

            If m_enumWCFResponse <> WCFResponseOption.WCFResponseOK Then
                Throw New Exception(m_strWCFErrorResponse)
            End If

            ' Every table, the first included, is emptied, renamed after its last column, and that
            ' column is removed. Columns `TagID`, `RValue`, `RealTimeTags` become a table named
            ' "RealTimeTags" with columns `TagID` and `RValue`.
            For tableIndex As Int16 = 0 To m_dsServerTablesTemplates.Tables.Count - 1
                m_dsServerTablesTemplates.Tables(tableIndex).Clear()
                m_dsServerTablesTemplates.Tables(tableIndex).TableName = m_dsServerTablesTemplates.Tables(tableIndex).Columns(m_dsServerTablesTemplates.Tables(tableIndex).Columns.Count - 1).ColumnName
                m_dsServerTablesTemplates.Tables(tableIndex).Columns.Remove(m_dsServerTablesTemplates.Tables(tableIndex).TableName)
            Next
            ' The metadata template is read only after the renaming, so it is looked up through
            ' the reshaped templates.
            m_dtMainScreenMetaData = GetTableTamplate(ServerTablesTamplates.TagsMetaData)
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "DownloadTablesTemplatesFromServer", 0, 0, "Failed to Download configuration - Set Active to FALSE." & vbNewLine &
                             ex.ToString, 0, False, "DataUploader", True)
            m_objStructConfig.Active = False
        End Try
    End Sub
End Class
