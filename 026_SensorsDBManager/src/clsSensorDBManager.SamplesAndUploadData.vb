' Sends controller sensor tables to a remote service and keeps the client's service link and
' configuration current. UploadData is the entry point. It checks the shared account-connected
' flag, copies the caller's units into the inherited unit state, and then routes each table by
' name to the alarm, main-screen or history handler. ConvertSensorValue and its helpers turn
' numeric readings into the selected units, and LoadSamplesReadsToServer pushes the buffered
' transfer table through SetTags and then empties that buffer. RegisterForServices sets the
' connection flags that every upload and download path checks, and a timer then refreshes the
' configuration through DownloadSettingFromServer.
Imports DalnoMex.Utilities
Imports SolnoLio.cTagsProperty
Imports SolnoLio.TableClass


Imports DalnoMex.clsVelvonoTrendsClasses
Imports DalnoMex.clsVelvonoAlrmsClasses

Imports DalnoMex.LogClass
Imports DalnoMex
Imports System.Windows.Forms



Imports System.Resources


Imports System.Timers
Imports DalnoMex.clsReadingsCompressor
Imports System.Xml
Imports System.Globalization
Imports System.Threading
Imports clsDeadBandManager

Partial Public Class clsSensorDBManager
    Inherits cUnits




    ''' <summary>
    ''' Returns True when an upload must be refused, and logs why. The HouseNumber is narrowed to
    ''' Byte for the log call, so a house number above 255 raises an OverflowException here instead
    ''' of being logged.
    ''' </summary>
    Private Function UploadCanNotStart(ByVal HouseNumber As Integer) As Boolean
        If Not m_boolAccountConnected Then
            WriteErrorToFile("DataUploader", "UploadData", CType(HouseNumber, Byte), 0, "Account Not Connected", 0, False, "DataUploader", True)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Same gate as the single-argument overload. Only the shared connection flag decides the
    ''' result; AccountID plays no part in the check.
    ''' </summary>
    Private Function UploadCanNotStart(ByVal AccountID As Integer, ByVal HouseNumber As Integer) As Boolean
        If Not m_boolAccountConnected Then
            WriteErrorToFile("DataUploader", "UploadData", CType(HouseNumber, Byte), 0, "Account Not Connected", 0, False, "DataUploader", True)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Copies the caller's units into the inherited unit state that the conversion helpers read.
    ''' This state is shared across calls, so it must be set before each table is converted, or
    ''' readings would use the units of the previous caller.
    ''' </summary>
    Private Sub SetWorkingUnits(ByVal ControllerType As Integer, CurrentLengthUnit As LengthUnits, currentWeightUnit As WeightUnits, CurrentTempUnit As TempUnits, currentPressureUnit As PressureUnits, currentCapacityUnit As CapcityUnits, currentWindSpeedUnit As SpeedUnits)
        LengthUnit = CurrentLengthUnit
        WeightUnit = currentWeightUnit
        temp_unit = CurrentTempUnit
        PressureUnit = currentPressureUnit
        CapacityUnit = currentCapacityUnit
        SpeedUnit = currentWindSpeedUnit
        If (ControllerType > 1100) Then
            ControllerType = 23
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the overload above for the AccountID-based UploadData path. The units are stored in
    ''' the same shared state whatever AccountID is passed.
    ''' </summary>
    Private Sub SetWorkingUnits(ByVal AccountID As Integer, ByVal ControllerType As Integer, CurrentLengthUnit As LengthUnits, currentWeightUnit As WeightUnits, CurrentTempUnit As TempUnits, currentPressureUnit As PressureUnits, currentCapacityUnit As CapcityUnits, currentWindSpeedUnit As SpeedUnits)
        LengthUnit = CurrentLengthUnit
        WeightUnit = currentWeightUnit
        temp_unit = CurrentTempUnit
        PressureUnit = currentPressureUnit
        CapacityUnit = currentCapacityUnit
        SpeedUnit = currentWindSpeedUnit
        If (ControllerType > 1100) Then
            ControllerType = 23
        End If
    End Sub


    ''' <summary>
    ''' Sends everything buffered in m_dtSensorsDataForTransfer in one SetTags call. Both buffers
    ''' are emptied afterwards whether the call succeeded, failed or threw, so rows are never kept
    ''' for a retry.
    ''' </summary>
    Private Sub LoadSamplesReadsToServer()
        Dim objRoResponseTable As DataTable = Nothing

        Try

            If (Not m_boolAccountConnected) Then Return
            If (m_dtSensorsDataForTransfer.Rows.Count = 0) Then Return
            ' The dataset is emptied first so that it holds exactly one fresh copy of the transfer
            ' table. After this clear, the Count = 0 test below is always true.
            m_odjDSSensorDataForServer.Tables.Clear()

            If (m_dtSensorsDataForTransfer.Rows.Count > 0) Then
                If (m_odjDSSensorDataForServer.Tables.Count = 0) Then m_odjDSSensorDataForServer.Tables.Add(m_dtSensorsDataForTransfer.Copy)

                ' While offline the service is not called. The offline dataset is written to
                ' SensorDBData.data only when saving offline data is enabled.
                If (m_boolOffline) Then
                    If (m_boolSaveOfflineData) Then m_DSOfflineData.WriteXml(m_strOfflineDataPath & "SensorDBData.data")
                Else

                    ' CheckWCFResponse below inspects only the first returned table. A Nothing
                    ' result or an empty dataset leaves objRoResponseTable as Nothing for that
                    ' check.
                    Dim objDS As DataSet = m_objWCF.SetTags(m_odjDSSensorDataForServer, 6)


                    If (objDS IsNot Nothing) AndAlso (objDS.Tables.Count > 0) Then
                        objRoResponseTable = objDS.Tables(0).Copy
                    End If

                    CheckWCFResponse(objRoResponseTable, "SetTags_Tags")

                    If (m_enumWCFResponse <> WCFResponseOption.WCFResponseOK) Then
                        WriteErrorToFile("SensorsDBManager", "LoadSamplesReadsToServer", 0, 0, "Failed to Upload Table With " & m_dtSensorsDataForTransfer.Rows.Count & " rows to server ", 0, False, "DataUploader", True)
                    Else
                        ' The success message counts rows through the table named "Tags" in the
                        ' outgoing dataset.
                        WriteLoggerFile("DataUploader", "LoadSamplesReadsToServer", m_objTableSensorsInProcessData.ControllerID, 0, "Upload " & m_odjDSSensorDataForServer.Tables("Tags").Rows.Count & " rows of table " & m_objTableSensorsInProcessData.TableSensorsToProcess.TableName & " DONE OK", 0, True, True, "DataUploader", True, False)
                    End If
                End If
                m_dtSensorsDataForTransfer.Clear()
                m_odjDSSensorDataForServer.Clear()

            End If
        Catch ex As Exception
            ' The buffers are also cleared on an exception, so a batch that threw is discarded in
            ' the same way as one that failed.
            m_dtSensorsDataForTransfer.Clear()
            m_odjDSSensorDataForServer.Clear()
            WriteErrorToFile("SensorsDBManager", "LoadSamplesReadsToServer", 0, 0, ex.ToString(), 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' The folder and file name are joined by plain concatenation, so m_strSensorsListFolder must
    ''' already end with a path separator.
    ''' </summary>
    Private Sub SaveLastReadTOFIle()
        m_objDTSensorsLastRead.WriteXml(m_strSensorsListFolder & SENSORS_LAST_READ_FILE)
    End Sub

    ''' <summary>
    ''' Fetches the server's date separator, date pattern and culture name once; they are requested
    ''' only while the stored pattern is still empty. The CultureInfo is rebuilt from the stored
    ''' culture name on every call.
    ''' </summary>
    Private Sub DownloadServerDatePattern()
        Dim objDTHolder As DataTable
        Try

            If (m_objServerCulruteInfo.m_strServerDatePattern = "") Then
                WriteLoggerFile("DataUploader", "", 0, 0, "Get Server Date Pattern", 0, True, False, "DataUploader", True, False)

                objDTHolder = m_objWCF.GetServerDateFormat
                CheckWCFResponse(objDTHolder, "GetClientSystemConfiguration")
                If (m_enumWCFResponse <> WCFResponseOption.WCFResponseOK) Then
                    ' A failed response is turned into an exception so that the Catch below logs
                    ' it and applies the fallback pattern.
                    Throw New Exception(m_strWCFErrorResponse)
                End If
                m_objServerCulruteInfo.m_strServerDateSeperator = CType(objDTHolder.Rows(0)("DateSeperator"), String)
                m_objServerCulruteInfo.m_strServerDatePattern = CType(objDTHolder.Rows(0)("DatePattern"), String)
                m_objServerCulruteInfo.m_strServerCultureName = CType(objDTHolder.Rows(0)("CultureName"), String)
            End If
            m_objServerCulture = New CultureInfo(m_objServerCulruteInfo.m_strServerCultureName)
            WriteLoggerFile("DataUploader", "", 0, 0, "Server Culture Name: """ & m_objServerCulruteInfo.m_strServerCultureName & """ Server Date Pattern is: """ & m_objServerCulruteInfo.m_strServerDatePattern & """ (date separator character is: '" & m_objServerCulruteInfo.m_strServerDateSeperator & "')", 0, True, False, "DataUploader", True, True)
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "DownloadServerDatePattern", 0, 0, "Failed to Download configuration - Set Active to FALSE." & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
            ' On any failure the pattern falls back to month/day/year. The culture object and
            ' separator are left as they were.
            m_objServerCulruteInfo.m_strServerDatePattern = "M/d/yyyy"
        End Try
    End Sub

    ''' <summary>
    ''' When the buffered row count reaches the configured upload threshold, a snapshot copy of the
    ''' buffer replaces whatever tables the outgoing dataset held. For example, with a threshold of
    ''' 500, the copy is taken at the 500th row and again on every later call until the buffer is
    ''' cleared.
    ''' </summary>
    Private Sub CheckRecordsTransmitionLimit()
        If (m_dtSensorsDataForTransfer.Rows.Count >= m_objStructConfig.NumberOfRecordsToUpload) Then
            m_odjDSSensorDataForServer.Tables.Clear()
            m_odjDSSensorDataForServer.Tables.Add(m_dtSensorsDataForTransfer.Copy)
        End If
    End Sub

    ''' <summary>
    ''' Writes the outgoing dataset and the samples document to fixed local files for inspection.
    ''' </summary>
    Private Sub SaveSensorsRead()
        m_odjDSSensorDataForServer.WriteXml("E:\Temp\SensorsReadDT.xml")
        m_objSensorsSamplesData.Save("E:\Temp\SensorsReadXML.xml")
    End Sub

    ''' <summary>
    ''' Looks up and consumes the stored time signature for one sensor. The matching row is removed,
    ''' so a second call returns "" until SaveLastSampleRead adds the sensor again. The usual
    ''' pairing is get-then-save, which keeps at most one row per sensor.
    ''' </summary>
    Private Function GetSensorLastReadTimeSignature(ByVal SensorID As String) As String
        Dim objSensorLastReadRows() As DataRow

        If (m_objDTSensorsLastRead.Rows.Count = 0) Then Return ""

        ' Single quotes are doubled so the DataTable filter stays valid; for example, T'1 becomes
        ' SensorID='T''1'.
        objSensorLastReadRows = m_objDTSensorsLastRead.Select("SensorID='" & Replace(SensorID, "'", "''") & "'")
        If (objSensorLastReadRows.Length = 0) Then Return ""
        GetSensorLastReadTimeSignature = CStr(objSensorLastReadRows(0)("SampleTimeSignature"))
        m_objDTSensorsLastRead.Rows.Remove(objSensorLastReadRows(0))
    End Function

    Private Sub SaveLastSampleRead(ByVal SensorID As String, ByVal TimeSignature As String)
        Dim objNewRow As DataRow = m_objDTSensorsLastRead.NewRow
        objNewRow("SensorID") = SensorID
        objNewRow("SampleTimeSignature") = TimeSignature
        m_objDTSensorsLastRead.Rows.Add(objNewRow)

    End Sub

    ''' <summary>
    ''' Parses with the current culture and formats hour and minute without zero padding, so a
    ''' reading at 09:05 yields "9:5". Text that cannot be parsed throws to the caller.
    ''' </summary>
    Private Function SetTimeFromSampleData(ByVal RDateTime As String) As String
        Dim dTime As DateTime = New DateTime
        Dim StrActiveSampleTime As String = ""

        dTime = Date.Parse(RDateTime)
        StrActiveSampleTime = String.Format("{0}:{1}", dTime.Hour, dTime.Minute)
        Return StrActiveSampleTime

    End Function

    ''' <summary>
    ''' Parse the signature
    ''' </summary>
    ''' <param name="Signature"></param>
    ''' <param name="SignatureDelimiter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ParseSignature(ByVal Signature As String, ByVal SignatureDelimiter As String) As List(Of String)
        ' Returns an empty list when the delimiter is absent, so a signature with no delimiter
        ' yields no parts at all, not one part holding the whole text.
        ParseSignature = New List(Of String)
        If (Signature.Contains(SignatureDelimiter)) Then ParseSignature.AddRange(Signature.Split(SignatureDelimiter))

    End Function
    ''' <summary>
    ''' Check if the sensor belongs to the main screen
    ''' </summary>
    ''' <param name="Signature"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function MainScreenSensor(ByVal Signature As String, ByVal SignatureDelimiter As String) As Boolean
        ' Because of the rule above, a signature that is exactly "Main Screen" with no delimiter
        ' is not counted as a main-screen sensor.
        Dim Delemiters As List(Of String) = ParseSignature(Signature, SignatureDelimiter)
        For Each Delemiter As String In Delemiters
            If (Delemiter = "Main Screen") Then Return True
        Next
        Return False

    End Function

    ''' <summary>
    ''' Reads the hour between the first space and the first colon, and the minute after the first
    ''' colon. With no space, IndexOf returns -1, so the hour is taken from the start: "14:05" has
    ''' the colon at index 2, giving a start of 0 and a length of 2, so the hour is "14" and the
    ''' minute is "05", which becomes 5.
    ''' </summary>
    Private Sub ParseTime(ByVal sDate As String, ByRef Hour As Short, ByRef Minute As Short)
        Try
            Hour = CShort(sDate.Substring(sDate.IndexOf(" ") + 1, (sDate.IndexOf(":") - sDate.IndexOf(" ")) - 1))
        Catch ex As Exception
            ' If the hour text cannot be converted, the current clock hour is used instead of
            ' failing.
            Hour = CShort(Now.Hour)
        End Try
        Try
            ' Everything after the first colon is taken as the minute, so "14:05:30" gives
            ' "05:30". That text fails to convert and falls back to the current clock minute.
            Minute = CShort(sDate.Substring(sDate.IndexOf(":") + 1))
        Catch ex As Exception
            Minute = CShort(Now.Minute)
        End Try
    End Sub

    ''' <summary>
    ''' Event that is responsible for downloading the setting every X minutes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_objTimer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles m_objTimer.Elapsed
        'stop the timer
        m_objTimer.Stop()

        ' When the account is disconnected the handler returns without restarting, so the timer
        ' stays stopped until something starts it again.
        If (Not m_boolAccountConnected) Then Return
        'download setting from server
        DownloadSettingFromServer()
        'change the interval
        m_objTimer.Interval = m_objStructConfig.DownloadSettingIntervalsInMinutes * 60000
        'start timer 
        m_objTimer.Start()
    End Sub

    ''' <summary>
    ''' Converts one reading into the units chosen for transmission, based on the unit type that
    ''' GetTagUnit reports for the table and sensor. Non-numeric values pass through unchanged.
    ''' Digital, Number, Percent, Text and Time readings are never converted.
    ''' </summary>
    Private Function ConvertSensorValue(ByVal TableName As String, ByVal SensorName As String, ByVal sensorValue As Object, ByVal ControllerType As Integer) As Object
        Dim SensorUnitType As SensorUnitType
        Dim ReturnValue As Object

        SensorUnitType = GetTagUnit(TableName, SensorName)

        ReturnValue = sensorValue

        If (Not IsNumeric(ReturnValue)) Then
            ' Spaces are removed before the comparison, so a placeholder such as "- - -" is
            ' normalised to "---" and returned without any unit conversion.
            If (ReturnValue.ToString.Replace(" ", "") = "---") Then
                ReturnValue = "---"
                Return ReturnValue
            End If
        End If

        Select Case SensorUnitType
            Case clsSensorDBManager.SensorUnitType.Capacity
                If (IsNumeric(sensorValue)) Then
                    ReturnValue = CapacityToTransmit(CSng(sensorValue))
                End If
            Case clsSensorDBManager.SensorUnitType.Digital
            Case clsSensorDBManager.SensorUnitType.Length
                If (IsNumeric(sensorValue)) Then
                    ReturnValue = LengthConvert(CSng(sensorValue), DalnoMex.DataDirection.SendToOperator, False)
                End If
            Case clsSensorDBManager.SensorUnitType.Number
            Case clsSensorDBManager.SensorUnitType.Percent
            Case clsSensorDBManager.SensorUnitType.Pressure

                ' How pressure is converted depends on the controller type. Type 23 and types 1100
                ' to 1114 use the shared pressure factor. Types 2, 3, 30 and 31 use the separate
                ' conversion, except for the "Main Screen" table. Every other controller type
                ' sends the value unchanged.
                Select Case ControllerType
                    Case 23, 1100 To 1114
                        If (IsNumeric(sensorValue)) Then
                            ReturnValue = PressureToTransmit(CSng(sensorValue))
                        End If
                    Case 2, 3, 30, 31 'Pressure displayed in 1/100 kpa (0.01 kpa units). 
                        'this is done since in the first screen the value is correct no need to convert 
                        'in the rest of the sensors it will convert from Pa to 1/100Pa and display 
                        If (TableName <> "Main Screen") Then
                            If (IsNumeric(sensorValue)) Then
                                ReturnValue = Pressure_Convert_Transmit_AC2000(CSng(sensorValue))
                            End If
                        End If
                    Case Else

                End Select

            Case clsSensorDBManager.SensorUnitType.Temperature
                If (IsNumeric(sensorValue)) Then
                    ReturnValue = TempToTransmit(CSng(sensorValue))
                End If

            Case clsSensorDBManager.SensorUnitType.Text
            Case clsSensorDBManager.SensorUnitType.Time
            Case clsSensorDBManager.SensorUnitType.Weight
                If (IsNumeric(sensorValue)) Then
                    ReturnValue = WeightToTransmit(CSng(sensorValue))
                End If
        End Select
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Divides by the factor for the current pressure unit, multiplies by 100, and formats the
    ''' result with display format entry 2. A reading equal to the factor therefore yields 100
    ''' before formatting.
    ''' </summary>
    Private Function PressureToTransmit(ByVal Pressure As Single) As Object

        Dim ReturnValue As Object
        ReturnValue = Pressure

        ReturnValue = (Pressure / m_arraySngPressureFactor(_PressureUnit) * 100)

        Return String.Format(m_arrayStrPressureDisplayFormat(2), ReturnValue)
    End Function

    ''' <summary>
    ''' Debug Only -used to the the table row data
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrintTable()
        Dim strTableString As String = ""
        Dim strRowValue As String = ""
        Dim objTable As DataTable = Nothing

        ' Each cell is left-aligned and padded to 20 characters with "|" between columns. Each
        ' header and row line is followed by a dash line of the same length.
        For i As Integer = 0 To objTable.Columns.Count - 1
            If (strTableString <> "") Then strTableString &= "|"
            strTableString &= String.Format("{0,-20}", objTable.Columns(i).ColumnName)
        Next
        strTableString &= vbNewLine & New String("-", strTableString.Length)
        For j As Integer = 0 To objTable.Rows.Count - 1
            strRowValue = ""
            For i As Integer = 0 To objTable.Columns.Count - 1
                If (strRowValue <> "") Then strRowValue &= "|"
                strRowValue &= String.Format("{0,-20}", objTable.Rows(j).Item(i))
            Next
            strRowValue &= vbNewLine & New String("-", strRowValue.Length)
            strTableString &= strRowValue
        Next
        WriteLoggerFile("DataUploader", "ParseServerSupportingVersion", 0, 0, " Versions On Server:  " & vbNewLine & strTableString, 0, True, True, "DataUploader", True, True)
    End Sub

    ''' <summary>
    ''' Routes one table by its name. "RealTimeAlarms" goes to the alarm handler, but only while no
    ''' tag upload is in progress; otherwise it is silently skipped. "Main Screen" takes the
    ''' real-time path, and every other table is logged and queued as history together with its
    ''' TableSignature.
    ''' </summary>
    Public Sub UploadData(ByVal SensorTableData As DataTable, ByVal HouseNumber As Integer,
                ByVal RoomNumber As Integer, ByVal ControllerType As Integer, ByVal Flock As Integer,
                CurrentLengthUnit As LengthUnits, currentWeightUnit As WeightUnits, CurrentTempUnit As TempUnits, currentPressureUnit As PressureUnits, currentCapacityUnit As CapcityUnits, currentWindSpeedUnit As SpeedUnits, Optional ByVal TableSignature As UInt32 = 0)

        Dim ControlerRoom As Integer = RoomNumber

        If (UploadCanNotStart(HouseNumber)) Then Return
        SetWorkingUnits(ControllerType, CurrentLengthUnit, currentWeightUnit, CurrentTempUnit, currentPressureUnit, currentCapacityUnit, currentWindSpeedUnit)
        ' The units must be set before routing, because the handlers convert readings through the
        ' shared unit state.
        If (SensorTableData.TableName = "RealTimeAlarms") Then
            If (Not IsUplaodTagsDataInProcess()) Then HandleRealTimeAlarmsUploadRequest(SensorTableData, HouseNumber, ControlerRoom, ControllerType, Flock)
        Else
            If (SensorTableData.TableName = "Main Screen") Then
                HandleMainScreenRealTimeUploadRequest(SensorTableData, HouseNumber, ControllerType, ControlerRoom)
            Else
                WriteLoggerFile("DataUploader", "UploadData", CType(HouseNumber, Byte), 0, "Add Table [" & SensorTableData.TableName & "] for upload", 0, True, False, "DataUploader", True, True)
                HandleHistoryDataUploadRequest(SensorTableData, HouseNumber, ControllerType, Flock, TableSignature)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Late-bound variant: SensorTableData is typed Object, so TableName is resolved at run time
    ''' and the object must expose that property. The TableName parameter is not used for routing.
    ''' </summary>
    Public Sub UploadData(ByVal AccountID As Integer, ByVal SensorTableData As Object, ByVal HouseNumber As Integer, ByVal RoomNumber As Integer, ByVal TableName As String, ByVal ControllerType As Integer, ByVal Flock As Integer, CurrentLengthUnit As LengthUnits, currentWeightUnit As WeightUnits, CurrentTempUnit As TempUnits, currentPressureUnit As PressureUnits, currentCapacityUnit As CapcityUnits, currentWindSpeedUnit As SpeedUnits, ByVal TableSignature As UInt32)
        Dim ControlerRoom As Integer = RoomNumber

        If (UploadCanNotStart(AccountID, HouseNumber)) Then Return
        SetWorkingUnits(AccountID, ControllerType, CurrentLengthUnit, currentWeightUnit, CurrentTempUnit, currentPressureUnit, currentCapacityUnit, currentWindSpeedUnit)
        If (SensorTableData.TableName = "RealTimeAlarms") Then
            If (Not IsUplaodTagsDataInProcess()) Then HandleRealTimeAlarmsUploadRequest(AccountID, SensorTableData, HouseNumber, ControlerRoom, ControllerType, Flock)
        Else
            If (SensorTableData.TableName = "Main Screen") Then
                HandleMainScreenRealTimeUploadRequest(AccountID, SensorTableData, HouseNumber, ControllerType, ControlerRoom)
            Else
                WriteLoggerFile("DataUploader", "UploadData B", CType(HouseNumber, Byte), 0, "Add Table [" & SensorTableData.TableName & "] for upload", 0, True, False, "DataUploader", True, True)
                HandleHistoryDataUploadRequest(AccountID, SensorTableData, HouseNumber, ControllerType, Flock, TableSignature)
            End If
        End If


    End Sub

    ''' <summary>
    ''' While this flag is set, DownloadSettingFromServer still runs once at least 15 minutes have
    ''' passed since the last successful download.
    ''' </summary>
    Public Sub StopDownloadSetting()
        m_boolStopDownloadSetting = True
    End Sub

    Public Sub ResumeDownloadSetting()
        m_boolStopDownloadSetting = False
    End Sub

    ''' <summary>
    ''' Fetches and applies the account configuration. It returns False without contacting the
    ''' service when the account is disconnected, when throttled by the stop flag, when a tag upload
    ''' is running, or when either upload state machine is not idle. Any failure marks the
    ''' configuration inactive.
    ''' </summary>
    Public Function DownloadSettingFromServer() As Boolean
        Dim objDTHolder As DataTable
        Try


            'check if there is an account id connected

            If (Not m_boolAccountConnected) Then Return False
            If m_boolStopDownloadSetting Then
                ' DateDiff counts minute boundaries between the last successful download and now.
                ' With the stop flag set, a download made 10 minutes ago blocks this call, while
                ' one made 20 minutes ago lets it proceed.
                If CInt(DateDiff(DateInterval.Minute, m_objLastTimeSettingWereDownloaded, Now)) < 15 Then Return False
            End If
            WriteLoggerFile("SensorsDBManager", "DownloadSettingFromServer", 0, 0, "Attempt To Download Config from server", 0, m_listLogOptions(0), False, "DataUploader", True, False)
            If (IsUplaodTagsDataInProcess()) Then Return False ' Upload Tags Data is In Process 
            If CInt(m_enumRealTimeUploadState) <> RealTimeUploadStates.IDLE Then Return False
            If CInt(m_enumUploadState) <> UploadStates.IDLE Then Return False
            ' Only the first table of the reply is checked. A reply without tables throws here,
            ' and the Catch handles it like any other failure.
            objDTHolder = m_objWCF.GetClientSystemConfiguration(m_objStructConfig.AccountID).Tables(0)
            CheckWCFResponse(objDTHolder, "GetClientSystemConfiguration")
            If (m_enumWCFResponse <> WCFResponseOption.WCFResponseOK) Then
                Throw New Exception(m_strWCFErrorResponse)
            End If
            m_objStructConfig.ParseWebDSConfig(objDTHolder)
            'set the date to now
            m_objLastTimeSettingWereDownloaded = Now()
            Return True
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "DownloadSettingFromServer", 0, 0, "Failed to Download configuration - Set Active to FALSE." & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
            ' Any failure, including a service error turned into an exception above, switches the
            ' configuration to inactive.
            m_objStructConfig.Active = False
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Connects to the service at ServerIP and logs in to the account. It returns True only when
    ''' the account ends up connected, in which case the server date pattern is also fetched. On
    ''' failure, ReturnErrorMsg receives the error-code name, or the exception message if one was
    ''' thrown.
    ''' </summary>
    Public Function RegisterForServices(ByVal ServerIP As String, ByVal AccountName As String, ByVal AccountPWD As String, Optional ByRef ReturnErrorMsg As String = "") As Boolean
        Try
            If ServerIP = "" Then Return False
            ' The response is reset before a new reference is created, so the checks below see
            ' only the outcome of this attempt.
            m_enumWCFResponse = WCFResponseOption.WCFResponseOK
            ' This test compares the whole address, the same as the test below, so a
            ' repeated call with the stored address reaches the connected branch.
            If (Not m_boolWCFConnected) Or ServerIP <> m_strServerIP Then
                m_strAccountName = AccountName
                m_strAcc1 = AccountPWD
                ' A different server invalidates the stored endpoint address and AccountID, which
                ' are then obtained again against the new server.
                If m_strServerIP <> ServerIP Then
                    m_strServerIP = ServerIP
                    m_strWCFEndPointAddress = String.Empty
                    m_objStructConfig.AccountID = 0
                End If


                WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Attempting to Create reference to WCF", 0, True, True, "DataUploader", True, False)
                CreateWCFObjectReference(False)
                ' An unknown endpoint or address marks the service link as down. Any other non-OK
                ' response is handled the same way in the Else branch below.
                If (m_enumWCFResponse = WCFResponseOption.WCFEndpointNotFound Or m_enumWCFResponse = WCFResponseOption.WCFIPAddressNotFound) Then
                    WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Service Registration FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                    m_boolWCFConnected = False
                    ReturnErrorMsg = m_enumErrorCode.ToString
                    Return False
                ElseIf (m_enumWCFResponse = WCFResponseOption.WCFResponseOK) Then
                    ConnectToAccout(AccountName, AccountPWD)
                    If (m_boolAccountConnected) Then
                        WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, " Service Registration succeeded ", 0, True, True, "DataUploader", True, False)
                        DownloadServerDatePattern()
                        Return True
                    Else
                        WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Service Registration FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                        ReturnErrorMsg = m_enumErrorCode.ToString
                        Return False
                    End If
                Else
                    m_boolWCFConnected = False
                    ReturnErrorMsg = m_enumErrorCode.ToString
                    Return False
                End If

            Else
                ' The service link is already up for this address, so only the account login is
                ' repeated.
                If (Not m_boolAccountConnected) Then

                    ConnectToAccout(AccountName, AccountPWD)
                    If (m_boolAccountConnected) Then
                        WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Succeeded Register Service To Account : " & AccountName, 0, True, True, "DataUploader", True, False)
                        DownloadServerDatePattern()
                        Return True
                    Else
                        WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Register Service To Account " & AccountName & " FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                        ReturnErrorMsg = m_enumErrorCode.ToString
                        Return False
                    End If
                Else
                    ' Changed credentials trigger a fresh login. The same login is also repeated
                    ' when the credentials are unchanged; only the log text differs between the
                    ' two branches.
                    If (AccountName <> m_strAccountName) Or (AccountPWD <> m_strAcc1) Then
                        ConnectToAccout(AccountName, AccountPWD)
                        If (m_boolAccountConnected) Then
                            WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Succeeded to Change Account from " & m_strAccountName & " To: " & AccountName, 0, True, True, "DataUploader", True, False)
                            DownloadServerDatePattern()
                            Return True
                        Else
                            WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, " Failed to change Account from " & m_strAccountName & " to " & AccountName & ". Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                            ReturnErrorMsg = m_enumErrorCode.ToString
                            Return False

                        End If
                    Else
                        ConnectToAccout(AccountName, AccountPWD)
                        If (m_boolAccountConnected) Then
                            WriteLoggerFile("DataUploader", "RegisterForServices", 0, 0, "Succeeded Register Service To Account : " & AccountName, 0, True, True, "DataUploader", True, False)
                            DownloadServerDatePattern()
                            Return True
                        Else
                            WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Register Service To Account " & AccountName & " FAILED! Reason: " & m_strWCFErrorResponse, 0, False, "DataUploader", True)
                            ReturnErrorMsg = m_enumErrorCode.ToString
                            Return False
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception drops both the service link and the AccountID, so the next call creates
            ' a new reference from scratch.
            WriteErrorToFile("SensorsDBManager", "RegisterForServices", 0, 0, "Service Registration FAILED, account id set to ZERO." & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
            ReturnErrorMsg = ex.Message
            m_boolWCFConnected = False
            m_objStructConfig.AccountID = 0

            Return False
        End Try
    End Function

End Class
