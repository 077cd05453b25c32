' Turns controller sensor readings into rows for the server's tag tables and runs a background
' state machine that uploads queued real-time main-screen data. AddSensorSampleValue appends one
' row to m_dtSensorsDataForTransfer and, when offline, also to m_DSOfflineData.
' HandleMainScreenRealTimeUploadRequest has the AddMainScreenRealTimeDataToQueue overloads turn a
' house table into a RealTimeTags table and push it onto m_objRealTimeDataQueue. If neither the
' real-time nor the tables upload is running, it then starts a thread on
' UploadRealTimeDataToServerThread. That loop follows m_enumRealTimeUploadState from starting, to
' inserting one queued table through m_objWCF, to the alarm steps, and stops on IDLE; a pending
' collect request ends it early and hands over to StartHistoryUpload.
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Collections.Concurrent
Imports System.Globalization
Imports System.Math
Imports DalnoMex
Imports WCFServiceAdapter
Imports SolnoLio

Partial Public Class clsSensorDBManager
    Inherits SolnoLio.cUnits

#Region "Declarations"



#End Region

#Region "Offline functions"


    ''' <summary>
    ''' Builds one "Tags" row for a sample unless IsSensorNew reports it as not new. If IsSensorNew
    ''' throws, the error is logged and the sample is still added. Any other failure is logged and
    ''' rethrown as a new Exception whose message is the original exception's full text.
    ''' </summary>
    Private Sub AddSensorSampleValue(ControllerType As String,
                                    SensorTableName As String,
                                    HouseNumber As Integer,
                                    Flock As Integer,
                                    GrowthDay As Integer,
                                    SensorName As String,
                                    SensorValue As Object,
                                    SampleTime As String,
                                    SampleDate As String,
                                    Unit As Integer,
                                    TimeCheckIntrvals As DateInterval,
                                    SampleRecordID As ULong)
        ' TagID is built by CreateSignature from the controller type, table name and sensor name,
        ' with "#" as the separator.
        Dim strSensorID As String = CreateSignature("#", ControllerType, SensorTableName, SensorName)
        Dim BitShft As Long = 32
        ' TagKey packs the record id into the upper 32 bits and the table signature into the lower
        ' bits. For example, SampleRecordID 5 shifts to 21474836480, and OR-ing a signature of 7
        ' gives 21474836487. Record id bits above bit 31 are shifted out of the 64-bit value.
        Dim ullSensorID = SampleRecordID << BitShft

        ' The date and time are joined with a space so they can be parsed together with the server
        ' culture when RDateTime is filled.
        SampleDate = String.Format("{0} {1}", SampleDate, SampleTime)
        ullSensorID = ullSensorID Or m_objTableSensorsInProcessData.TableSignature

        Try
            Try
                If Not IsSensorNew(SensorName,
                                   SensorTableName,
                                   Flock,
                                   ControllerType,
                                   HouseNumber,
                                   GrowthDay,
                                   SampleTime,
                                   TimeCheckIntrvals) Then
                    Return
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("DataUploader", "AddSensorSampleValue", m_objTableSensorsInProcessData.ControllerID, 0, ex.ToString, 0, False, "DataUploader", True)
            End Try

            ' The transfer table is loaded from the Tags template the first time it is used, which
            ' is when it has no columns yet.
            If m_dtSensorsDataForTransfer.Columns.Count = 0 Then
                m_dtSensorsDataForTransfer = GetTableTamplate(ServerTablesTamplates.Tags)
            End If
            If m_dtSensorsDataForTransfer.TableName = "" Then
                m_dtSensorsDataForTransfer.TableName = "Tags"
            End If
            Dim drNewRow As DataRow = m_dtSensorsDataForTransfer.NewRow

            drNewRow("TagID") = strSensorID
            drNewRow("GrowthDay") = GrowthDay
            drNewRow("RValue") = ConvertSensorValue(SensorTableName, SensorName, SensorValue, ControllerType)
            Try
                ' An unparsable date is logged and the sample is not added.
                drNewRow("RDateTime") = DateTime.Parse(SampleDate, m_objServerCulture)
            Catch ex As Exception
                Utilities.WriteErrorToFile("DataUploader", "AddSensorSampleValue", m_objTableSensorsInProcessData.ControllerID, 0, ex.ToString, 0, False, "DataUploader", True)
                Return
            End Try
            drNewRow("FarmID") = m_objStructConfig.AccountID
            drNewRow("ControllerID") = ControllerType
            drNewRow("HouseID") = HouseNumber
            drNewRow("FlockID") = Flock
            ' TagKey is written only when the template provides that column.
            If m_dtSensorsDataForTransfer.Columns.Contains("TagKey") Then drNewRow("TagKey") = ullSensorID
            m_dtSensorsDataForTransfer.Rows.Add(drNewRow)
            ' In offline mode each row is also kept in m_DSOfflineData. While that table is empty
            ' it is replaced with a schema-only Clone of the transfer table, so ImportRow always
            ' gets matching columns.
            If m_boolOffline Then
                If m_DSOfflineData.Rows.Count = 0 Then
                    m_DSOfflineData = m_dtSensorsDataForTransfer.Clone
                End If
                m_DSOfflineData.ImportRow(drNewRow)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("DataUploader", "AddSensorSampleValue", m_objTableSensorsInProcessData.ControllerID, 0, ex.ToString, 0, False, "DataUploader", True)
            Throw New Exception(ex.ToString)

        End Try
    End Sub

#End Region

#Region "RealTime"

    ''' <summary>
    ''' Runs on its own thread. The loop checks for IDLE at the top, so the caller must set a
    ''' non-IDLE state before starting it. Each pass runs the step for the current state, and those
    ''' methods set the next state. IN_PROCESS and IDLE do nothing in the switch, and ABORT, a
    ''' collect request or any exception set IDLE, which ends the loop on the next check.
    ''' </summary>
    Private Sub UploadRealTimeDataToServerThread()
        Do Until m_enumRealTimeUploadState = RealTimeUploadStates.IDLE
            Try
                ' A collect request found before dispatch sets IDLE, so the switch does nothing
                ' and the loop exits.
                If m_boolRequestForUploadExist Then
                    m_enumRealTimeUploadState = RealTimeUploadStates.IDLE
                    Utilities.WriteLoggerFile("DataUploader", "UploadRealTimeDataToServerThread", 0, 0, "REQUEST FOR COLLECT WERE DETECTED - STOP REAL TIME UPLOAD:   " & m_enumRealTimeUploadState.ToString, 0, m_listLogOptions(1), True, "DataUploader", True, True)

                End If
                Utilities.WriteLoggerFile("DataUploader", "UploadRealTimeDataToServerThread", 0, 0, "U P L O A D    S T A T E:   " & m_enumRealTimeUploadState.ToString, 0, m_listLogOptions(1), True, "DataUploader", True, True)

                Select Case m_enumRealTimeUploadState

                    Case RealTimeUploadStates.IDLE

                    Case RealTimeUploadStates.START_REALTIME_TAGS_UPLAOD_PROCESS
                        StartUploadRealTimeDataToServer()

                    Case RealTimeUploadStates.INSERT_REALTIME_TAGS_TO_SERVER
                        InsertRealTimeMainScreenData()

                    Case RealTimeUploadStates.START_ALARMS_UPLOAD_PROCESS
                        StartAlarmsUpload()

                    Case RealTimeUploadStates.UPDATE_REALTIME_ALARMS_IN_SERVER
                        UpdateRealTimeAlarmsServerTable()

                    Case RealTimeUploadStates.IN_PROCESS

                    Case RealTimeUploadStates.ABORT
                        m_enumRealTimeUploadState = RealTimeUploadStates.IDLE

                End Select
                ' Checking again after the step means a request that arrives while a step runs
                ' stops the loop before the next step begins.
                If m_boolRequestForUploadExist Then
                    Utilities.WriteLoggerFile("DataUploader", "UploadRealTimeDataToServerThread", 0, 0, "REQUEST FOR COLLECT WERE DETECTED - STOP REAL TIME UPLOAD:   " & m_enumRealTimeUploadState.ToString, 0, m_listLogOptions(1), True, "DataUploader", True, True)
                    m_enumRealTimeUploadState = RealTimeUploadStates.IDLE
                End If

                ' The short sleep keeps the loop from spinning flat out between steps.
                Thread.Sleep(5)

            Catch ex As Exception
                Utilities.WriteErrorToFile("SensorsDBManager", "UploadSensorDataToServerThread", 0, 0, "Upload State:" & m_enumRealTimeUploadState.ToString & vbCrLf & ex.ToString, 0, False, "DataUploader", True)
                ' Any exception ends the upload run instead of retrying the same state.
                m_enumRealTimeUploadState = RealTimeUploadStates.IDLE

            End Try

        Loop
        ' Leaving the loop because of a collect request hands control to the history upload.
        ' Otherwise the run simply finished.
        If m_boolRequestForUploadExist Then
            Utilities.WriteLoggerFile("DataUploader", "UploadRealTimeDataToServerThread", 0, 0, "REQUEST FOR COLLECT WERE DETECTED - REAL TIME UPLOAD WERE ABORTED - UPLOAD HISTORY STARTED:   " & m_enumRealTimeUploadState.ToString, 0, True, True, "DataUploader", True, True)
            StartHistoryUpload()
        Else
            Utilities.WriteLoggerFile("DataUploader", "UploadRealTimeDataToServerThread", 0, 0, "D O N E    U P L O A D", 0, m_listLogOptions(1), True, "DataUploader", True, True)

        End If


    End Sub

    ''' <summary>
    ''' Handle Main Screen RealTime Upload Request
    ''' </summary>
    ''' <param name="SensorTableData"></param>
    ''' <param name="HouseNumber"></param>
    ''' <param name="ControllerType">Sets The Controllers Type</param>
    ''' <param name="SlaveControllerNumber"></param>
    ''' <remarks></remarks>
    Private Sub HandleMainScreenRealTimeUploadRequest(SensorTableData As DataTable, HouseNumber As Integer, ControllerType As Integer, SlaveControllerNumber As Integer)

        ' The data is always queued first, so a request made while an upload is running is not
        ' lost and stays on the queue. This overload starts a run even when nothing was queued,
        ' because StartUploadRealTimeDataToServer then moves straight to the alarm steps.
        Try

            AddMainScreenRealTimeDataToQueue(SensorTableData, HouseNumber, ControllerType, SlaveControllerNumber)
            If m_enumRealTimeUploadState = RealTimeUploadStates.IDLE AndAlso m_enumUploadState = UploadStates.IDLE Then
                Utilities.WriteLoggerFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", HouseNumber, 0, " S T A R T    U P L O A D    R E A L    T I M E    S E N S O R S ", 0, m_listLogOptions(1), True, "DataUploader", True, True)
                Utilities.WriteLoggerFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", HouseNumber, 0, "m_enumUploadState = " & m_enumUploadState.ToString, 0, m_listLogOptions(1), True, "DataUploader", True, False)
                ' The previous thread reference is released through Utilities.DisposeObject before
                ' a new thread replaces it.
                Utilities.DisposeObject(m_objRealTimeSensorsUploadThread)
                ' The state must be set before Start, or the thread's Do Until would see IDLE and
                ' exit at once.
                m_enumRealTimeUploadState = RealTimeUploadStates.START_REALTIME_TAGS_UPLAOD_PROCESS
                m_objRealTimeSensorsUploadThread = New Thread(AddressOf UploadRealTimeDataToServerThread)
                m_objRealTimeSensorsUploadThread.Start()

            ElseIf m_enumUploadState <> UploadStates.IDLE Then
                Utilities.WriteLoggerFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", m_objTableSensorsInProcessData.ControllerID, 0, "TABLES UPLOAD IN PROCESS -> UPLAOD not started!!!", 0, False, False, "DataUploader", True, False)

            End If


        Catch ex As Exception
            Utilities.WriteErrorToFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", HouseNumber, 0, "Loading Main Screen Process: " & vbCrLf & ex.ToString, 0, False, "DataUploader", True)

        End Try

    End Sub

    ''' <summary>
    ''' Handle Main Screen RealTime Upload Request
    ''' </summary>
    ''' <param name="AccountID"></param>
    ''' <param name="SensorTableData"></param>
    ''' <param name="HouseNumber"></param>
    ''' <param name="ControllerType">Sets The Controllers Type</param>
    ''' <param name="SlaveControllerNumber"></param>
    ''' <remarks></remarks>
    Private Sub HandleMainScreenRealTimeUploadRequest(AccountID As Integer, SensorTableData As Object, HouseNumber As Integer, ControllerType As Integer, SlaveControllerNumber As Integer)

        ' Same flow as the DataTable overload, but it starts a run only when the queue is
        ' non-empty. The busy case is written to the error file rather than the logger.
        Try

            AddMainScreenRealTimeDataToQueue(AccountID, SensorTableData, HouseNumber, ControllerType, SlaveControllerNumber)
            If m_enumRealTimeUploadState = RealTimeUploadStates.IDLE And m_objRealTimeDataQueue.Count > 0 And m_enumUploadState = UploadStates.IDLE Then
                Utilities.WriteLoggerFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", HouseNumber, 0, " S T A R T    U P L O A D    R E A L    T I M E    S E N S O R S ", 0, m_listLogOptions(1), True, "DataUploader", True, True)
                Utilities.WriteLoggerFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", HouseNumber, 0, "m_enumUploadState = " & m_enumUploadState.ToString, 0, m_listLogOptions(1), True, "DataUploader", True, False)
                m_objRealTimeSensorsUploadThread = Nothing
                m_enumRealTimeUploadState = RealTimeUploadStates.START_REALTIME_TAGS_UPLAOD_PROCESS
                m_objRealTimeSensorsUploadThread = New Thread(AddressOf UploadRealTimeDataToServerThread)
                m_objRealTimeSensorsUploadThread.Start()
            ElseIf m_enumUploadState <> UploadStates.IDLE Then
                Utilities.WriteErrorToFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", m_objTableSensorsInProcessData.ControllerID, 0, "TABLES UPLOAD IN PROCESS -> UPLAOD not started!!!", 0, False, "DataUploader", True)

            End If


        Catch ex As Exception
            Utilities.WriteErrorToFile("DataUploader", "HandleMainScreenRealTimeUploadRequest", HouseNumber, 0, "Loading Main Screen Process: " & vbCrLf & ex.ToString, 0, False, "DataUploader", True)

        End Try

    End Sub

    ''' <summary>
    ''' Picks the next step: insert a queued table if there is one, otherwise go straight to the
    ''' alarm upload.
    ''' </summary>
    Private Sub StartUploadRealTimeDataToServer()

        If m_objRealTimeDataQueue.Count > 0 Then
            m_enumRealTimeUploadState = RealTimeUploadStates.INSERT_REALTIME_TAGS_TO_SERVER
        Else
            m_enumRealTimeUploadState = RealTimeUploadStates.START_ALARMS_UPLOAD_PROCESS
        End If

    End Sub

    ''' <summary>
    ''' Insert Real Time Sensors Data To Server
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InsertRealTimeMainScreenData()
        Dim dsData As DataSet = Nothing
        Dim dtData As DataTable = Nothing
        Dim intHouseNumber As Integer
        Dim blnOverflowException As Boolean = False
        ' IN_PROCESS stays in effect while the insert runs. The method ends by setting either
        ' START_ALARMS_UPLOAD_PROCESS or, on a retry, INSERT_REALTIME_TAGS_TO_SERVER.
        m_enumRealTimeUploadState = RealTimeUploadStates.IN_PROCESS
        Try
            ' Only one table is taken per pass. An empty pop, an empty table or a non-numeric
            ' HouseID in the first row sends nothing and moves on to alarms.
            If m_objRealTimeDataQueue.TryPop(dtData) Then
                If dtData.Rows.Count > 0 Then
                    If IsNumeric(dtData.Rows(0).Item("HouseID")) Then
                        intHouseNumber = CInt(dtData.Rows(0).Item("HouseID"))
                        dsData = New DataSet
                        Utilities.WriteLoggerFile("DataUploader", "InsertRealTimeMainScreenData", intHouseNumber, 0, "Upload Real time data of house " & intHouseNumber, 0, m_listLogOptions(1), True, "DataUploader", True, False)
                        dtData.TableName = "RealTimeTags"

                        ' A copy is added because a DataTable can belong to only one DataSet,
                        ' which leaves dtData free to be fixed, re-pushed or disposed.
                        dsData.Tables.Add(dtData.Copy)
                        Try
                            ' A failed service call is only logged. The table is retried only in
                            ' the overflow case below, and otherwise it is dropped.
                            m_objWCF.InsertRealTimeData(dsData, m_objStructConfig.AccountID)
                        Catch ex As Exception
                            ' The overflow is recognised by matching text in the exception
                            ' message, so the retry depends on that wording.
                            If ex.Message.Contains("System.OverflowException: Failed to convert parameter value from a String to a Byte") Then
                                blnOverflowException = True

                            End If
                            Utilities.WriteErrorToFile("DataUploader", "InsertRealTimeMainScreenData", intHouseNumber, 0, "Service failed: " & vbCrLf & ex.ToString, 0, False, "DataUploader", True)
                        End Try


                        ' A retry happens only when the first row's ControllerID is above 255, the
                        ' largest byte value. For example, 300 fails, all rows are set to 23, and
                        ' the copy is pushed again with state INSERT, so the next pass resends it.
                        ' If that also overflows, 23 is not above 255, so there is no second
                        ' retry.
                        If blnOverflowException And CInt(dtData.Rows(0).Item("ControllerID")) > 255 Then
                            Utilities.WriteLoggerFile("DataUploader", "InsertRealTimeMainScreenData", intHouseNumber, 0, "Fix controller type to 23 instead of " & dtData.Rows(0).Item("ControllerID") & " and re-try insert data.", 0, True, False, "DataUploader", True, True)
                            FixOverflowException(dtData)
                            m_objRealTimeDataQueue.Push(dtData.Copy)
                            m_enumRealTimeUploadState = RealTimeUploadStates.INSERT_REALTIME_TAGS_TO_SERVER
                            Utilities.DisposeObject(dtData)
                            Utilities.DisposeObject(dsData)

                            Return
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("DataUploader", "InsertRealTimeMainScreenData", intHouseNumber, 0, ex.ToString, 0, False, "DataUploader", True)

        End Try

        ' Reached on every path except the retry, which disposes and returns early.
        Utilities.DisposeObject(dtData)
        Utilities.DisposeObject(dsData)

        m_enumRealTimeUploadState = RealTimeUploadStates.START_ALARMS_UPLOAD_PROCESS

    End Sub

    ''' <summary>
    ''' The untyped ByRef parameter is late-bound, so any object exposing Rows with a ControllerID
    ''' item works. Every row gets ControllerID 23.
    ''' </summary>
    Private Sub FixOverflowException(ByRef dtRealTimeData)
        For intRowIndex As Integer = 0 To dtRealTimeData.Rows.Count - 1
            dtRealTimeData.Rows(intRowIndex).Item("ControllerID") = 23
        Next
    End Sub

    ''' <summary>
    ''' Produces one RealTimeTags row for every cell of the source table, so 2 rows by 3 columns
    ''' give 6 rows. Each TagID comes from the column name under the "Main Screen" table, and every
    ''' column is included, Growth_Day and Flock among them.
    ''' </summary>
    Private Sub AddMainScreenRealTimeDataToQueue(HouseRealTimeData As DataTable, HouseNumber As Integer, ControllerType As Integer, RoomNumber As Integer)

        Dim boolQueueHaveNewData As Boolean = False
        Dim dtSampleDate As Date
        ' The timestamp is today's date in the server date pattern plus the current hour, minute
        ' and second without zero padding, and it is parsed back with the server culture below.
        dtSampleDate = New Date(Now.Year, Now.Month, Now.Day)
        Dim strSampleDate As String = String.Format("{0:" & m_objServerCulruteInfo.m_strServerDatePattern & "} {1}:{2}:{3}", dtSampleDate, Now.Hour, Now.Minute, Now.Second)

        Dim objDtMainScreenData As New DataTable
        Utilities.DisposeObject(dtSampleDate)
        ' The empty table created above is replaced by the RealTimeTags template, which fixes the
        ' columns each row gets.
        objDtMainScreenData = GetTableTamplate(ServerTablesTamplates.RealTimeTags)

        For intRows As Integer = 0 To HouseRealTimeData.Rows.Count - 1
            For intCols As Integer = 0 To HouseRealTimeData.Columns.Count - 1

                ' The signature and the row being built are held in class fields, not locals, so
                ' they are shared with other members of the class.
                m_strSensorID = CreateSignature("#", ControllerType, "Main Screen", HouseRealTimeData.Columns(intCols).ColumnName)
                boolQueueHaveNewData = True

                Try
                    m_objNewSensorDBRow = objDtMainScreenData.NewRow
                    m_objNewSensorDBRow("TagID") = m_strSensorID
                    ' Any failed assignment drops that row and is logged. An empty table is not
                    ' pushed.
                    m_objNewSensorDBRow("GrowthDay") = HouseRealTimeData(intRows)("Growth_Day")

                    m_objNewSensorDBRow("RValue") = ConvertSensorValue("Main Screen", HouseRealTimeData.Columns(intCols).ColumnName, HouseRealTimeData(intRows)(intCols), ControllerType)
                    Try
                        ' A parse failure here is ignored, and the row is added without RDateTime.
                        m_objNewSensorDBRow("RDateTime") = DateTime.Parse(strSampleDate, m_objServerCulture)
                    Catch ex As Exception
                    End Try
                    Try
                        ' ControllerDT is copied only when the template has that column, and any
                        ' failure to copy it is ignored.
                        If Not m_objNewSensorDBRow.Table.Columns.Contains("ControllerDT") Then
                        Else
                            m_objNewSensorDBRow("ControllerDT") = HouseRealTimeData(intRows)("ControllerDT")

                        End If
                    Catch ex As Exception
                        ' Not all the tables contains the ControllerDT column
                    End Try

                    m_objNewSensorDBRow("HouseID") = HouseNumber
                    m_objNewSensorDBRow("FarmID") = m_objStructConfig.AccountID
                    m_objNewSensorDBRow("ControllerID") = ControllerType
                    ' FlockID always comes from the first source row, whichever row is being
                    ' converted.
                    m_objNewSensorDBRow("FlockID") = HouseRealTimeData.Rows(0).Item("Flock")
                    ' RoomNumber comes from the source table when it has that column, otherwise 0.
                    If HouseRealTimeData.Columns.Contains("RoomNumber") Then
                        m_objNewSensorDBRow("RoomNumber") = HouseRealTimeData(intRows)("RoomNumber")
                    Else
                        m_objNewSensorDBRow("RoomNumber") = 0

                    End If

                    objDtMainScreenData.Rows.Add(m_objNewSensorDBRow)
                Catch ex As Exception
                    Utilities.WriteErrorToFile("DataUploader", "AddMainScreenRealTimeDataToQueue", HouseNumber, 0, ex.ToString, 0, False, "DataUploader", True)
                End Try

            Next

        Next

        ' A copy is pushed, so the local template table can be disposed right after.
        If boolQueueHaveNewData AndAlso objDtMainScreenData.Rows.Count > 0 Then
            m_objRealTimeDataQueue.Push(objDtMainScreenData.Copy)
        End If

        Utilities.DisposeObject(objDtMainScreenData)

    End Sub

#End Region

End Class
