' Finds a compatible WCF data service on the server, connects to an account through it, and
' uploads queued history tables of sensor readings on a background thread. FindWCFLocationAtServer
' asks the server for its service version, then probes versioned folders from that version
' downward, using CheckWCFEndPoint and CheckWCFResponse to judge each endpoint; m_objWCF,
' m_boolWCFConnected and m_enumWCFResponse carry the result to the other methods. Upload requests
' copy a table into m_objListSensorsData and start UploadSensorDataToServerThread, which takes one
' table at a time, runs ParseDataForUpload on it and moves through START, IN_PROCESS and DONE
' until the queue is empty. The handlers and the worker change m_enumUploadState while holding the
' lock on m_objListSensorsData, and the IN_PROCESS and DONE steps leave an ABORT from
' HandleApplicationEndRequest in place.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Threading
Imports DalnoMex.Utilities
Imports System.Math
Imports System.ServiceModel
Imports System.Collections.Concurrent
Imports WCFServiceAdapter.ServerDALClient

Partial Public Class clsSensorDBManager
    Inherits SolnoLio.cUnits

#Region "WCF Interface Constant"
#End Region

#Region "Remote Service Class"
#End Region

#Region "Private structure & Enum"
#End Region
#Region "WCF Properties"
    'end to host WCF root folder name i.e. /WCFService where the new folder i.e. _V10000 for WCF version 1.00.00 will apear 
#End Region


#Region "Private methods"

    ''' <summary>
    ''' Sets m_objWCF, m_strWCFEndPointAddress, m_boolWCFConnected, m_intWCFServerVersion and
    ''' m_strCurrentWCFServerFolder. The first client, built on the given address, is used only to
    ''' read the server's version and is then disposed with that address. A new client is then built
    ''' for each candidate folder. If no versioned folder answers, a fixed default path is tried,
    ''' and m_boolWCFConnected is False only when that also fails.
    ''' </summary>
    Private Sub FindWCFLocationAtServer(ByRef binding As ServiceModel.BasicHttpBinding,
                                        address As EndpointAddress)
        Dim intWCFVersion As Integer
        Dim strParam As String
        Dim vWCFVersion As WCFServiceAdapter.ServerDALClient.WCFVersion
        Dim shtMajor, shtMin, shtBuild As Int16
        Dim strRootFolder As String

        m_objWCF = New WCFServiceAdapter.ServerDALClient(binding, address)

        vWCFVersion = m_objWCF.GetWCFVersion
        intWCFVersion = vWCFVersion.intVersion
        strRootFolder = WCF_ROOT_FOLDER
        ' Servers that report a version below 10201 keep their service folders under the old root
        ' folder.
        If vWCFVersion.intVersion < 10201 Then strRootFolder = OLD_WCF_ROOT_FOLDER
        shtMajor = CShort(vWCFVersion.Major)
        shtMin = CShort(vWCFVersion.Minor)
        shtBuild = CShort(vWCFVersion.Revision)
        DisposeObject(m_objWCF)
        DisposeObject(address)

        Try
            ' Counts down from the reported version. Each inner loop restarts at the reported
            ' minor or build, so builds above the reported build are never tried. For a reported
            ' 1.03.02 the tries are _V10302, _V10301, _V10202, _V10201, then _V10102.
            For Major As Int16 = shtMajor To 1 Step -1
                For Minor As Int16 = shtMin To 1 Step -1
                    For Build As Int16 = shtBuild To 1 Step -1
                        ' Builds folder names such as "_V10203" for 1, 2, 3: one digit for the
                        ' major number and two digits each for the minor and build numbers.
                        strParam = String.Format("_V{0:0}{1:00}{2:00}", Major, Minor, Build)

                        intWCFVersion = Val(strParam.Replace("_V", ""))
                        ' The first candidate below 10201 moves the search to the old root folder
                        ' and restarts it at _V10105. In the example above, _V10102 causes the
                        ' switch, and the tries then run from _V10105 down to _V10101. The check
                        ' on strRootFolder makes this switch happen at most once.
                        If intWCFVersion < 10201 And strRootFolder = WCF_ROOT_FOLDER Then
                            strRootFolder = OLD_WCF_ROOT_FOLDER
                            shtMajor = 1
                            shtMin = 1
                            shtBuild = 5
                            Major = 1
                            Minor = 1
                            Build = 5
                            strParam = String.Format("_V{0:0}{1:00}{2:00}", Major, Minor, Build)
                        End If

                        m_strWCFEndPointAddress = "http://" + ServerIP + strRootFolder + strParam + "/WCFIISHost.svc"
                        WriteLoggerFile("DataUploader", "FindWCFLocationAtServer", 0, 0, "Search for WCF located at: " + m_strWCFEndPointAddress, 0, m_listLogOptions(0), True, "DataUploader", True, True)
                        address = New EndpointAddress(m_strWCFEndPointAddress)

                        m_objWCF = New WCFServiceAdapter.ServerDALClient(binding, address)
                        ' CheckWCFEndPoint leaves m_objWCF as Nothing when the endpoint is not
                        ' found, so the test below separates a working folder from a missing one.
                        CheckWCFEndPoint()
                        If m_objWCF IsNot Nothing Then
                            WriteLoggerFile("DataUploader", "FindWCFLocationAtServer", 0, 0, "WCF Found at: " + m_strWCFEndPointAddress, 0, True, True, "DataUploader", True, True)

                            ' Setting the counters to 0 makes each Next step them below 1, so all
                            ' three loops end after the first endpoint that works.
                            Major = 0
                            Minor = 0
                            Build = 0
                            m_boolWCFConnected = True
                            m_intWCFServerVersion = CInt(strParam.Replace("_V", ""))
                            m_strCurrentWCFServerFolder = strRootFolder + strParam + "/"
                            DisposeObject(address)
                        Else
                            WriteLoggerFile("DataUploader", "FindWCFLocationAtServer", 0, 0, "NO WCF Found at: " + m_strWCFEndPointAddress, 0, m_listLogOptions(0), True, "DataUploader", True, True)
                            DisposeObject(m_objWCF)
                            DisposeObject(address)
                        End If
                    Next
                Next
            Next
            ' A Nothing client here means that no versioned folder answered, so the unversioned
            ' default path is tried. On success the version is recorded as WCF_BASE_VERSION
            ' because the folder name carries no version.
            If m_objWCF Is Nothing Then  'If NO other WCF under WCF folder found 
                m_strWCFEndPointAddress = "http://" + ServerIP + OLD_DEFAULT_WCF_PATH
                WriteLoggerFile("DataUploader", "FindWCFLocationAtServer", 0, 0, "Search for WCF located at: " + m_strWCFEndPointAddress, 0, True, True, "DataUploader", True, True)
                m_strCurrentWCFServerFolder = "/WCFService/"
                If ServerIP.Contains("192.168.1.87") Then
                    m_strWCFEndPointAddress = m_strWCFEndPointAddress.Replace("WCFService", "VelvonoProxy")
                    m_strCurrentWCFServerFolder = "/VelvonoProxy/"
                End If
                address = New EndpointAddress(m_strWCFEndPointAddress)

                m_objWCF = New WCFServiceAdapter.ServerDALClient(binding, address)
                CheckWCFEndPoint()
                If m_objWCF IsNot Nothing Then
                    m_boolWCFConnected = True
                    m_intWCFServerVersion = WCF_BASE_VERSION
                Else
                    m_boolWCFConnected = False
                    WriteErrorToFile("DataUploader", "FindWCFLocationAtServer", 0, 0, "Failed To Create Reference to WCF AT: " + m_strWCFEndPointAddress, 0, False, "DataUploader", True)
                End If
            End If
        Catch ex As Exception
            WriteErrorToFile("DataUploader", "FindWCFLocationAtServer", 0, 0, "Failed To Create Reference to WCF AT: " + m_strWCFEndPointAddress + " Reason: " + ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks that an endpoint works by making a real call: the client system configuration when an
    ''' account ID is already known, otherwise an account lookup by name. Either result is judged
    ''' under the "GetAccountID" label. Only endpoint-not-found and wrong-address responses drop the
    ''' client; other error responses keep it.
    ''' </summary>
    Private Sub CheckWCFEndPoint()
        Dim dtData As DataTable

        WriteLoggerFile("DataUploader", "CheckWCFEndPoint", 0, 0, "Check If the WCF Endpoint AT: " + m_strWCFEndPointAddress + " Is Valid", 0, True, True, "DataUploader", True, True)
        If m_objStructConfig.AccountID > 0 Then
            dtData = m_objWCF.GetClientSystemConfiguration(m_objStructConfig.AccountID).Tables(0)
        Else
            dtData = m_objWCF.GetAccountID(m_strAccountName, m_strAcc1).Tables(0)
        End If
        CheckWCFResponse(dtData, "GetAccountID")
        If m_enumWCFResponse = WCFResponseOption.WCFEndpointNotFound Or m_enumWCFResponse = WCFResponseOption.WCFIPAddressNotFound Then
            WriteErrorToFile("DataUploader", "CheckWCFEndPoint", 0, 0, "WCF AT: " + m_strWCFEndPointAddress + " Not Found", 0, False, "DataUploader", True)
            DisposeObject(m_objWCF)
        End If
    End Sub

    ''' <summary>
    ''' Probes whether the server can return last-read records by calling GetHouseTagsData with
    ''' fixed arguments and looking only at how the call is answered. Any answer other than
    ''' not-supported, endpoint-not-found or interface-call error counts as support, including a
    ''' data error, and it resets m_enumWCFResponse to OK. Without support, the last reads sent to
    ''' the server are loaded through LoadLastSensorsReadSentToServer instead.
    ''' </summary>
    Private Sub CheckIfRemoteServiceSupportSensorsLastRead()
        Dim dtTagsData As DataTable

        WriteLoggerFile("DataUploader", "CheckIfRemoteServiceSupportVersionsTable", 0, 0, "Check if WCF Version is 1.01.02 (Support to 'GetLastRecords') AT: " + m_strWCFEndPointAddress + " Support WCF version 1.01.02 and UP", 0, m_listLogOptions(0), True, "DataUploader", True, True)
        dtTagsData = m_objWCF.GetHouseTagsData(m_objStructConfig.AccountID, 999, 999, 999)
        CheckWCFResponse(dtTagsData, "GetHouseTagsData")
        If m_enumWCFResponse <> WCFResponseOption.WCFInterfaceFunctionNotSupportedAtRemoteError And
            m_enumWCFResponse <> WCFResponseOption.WCFEndpointNotFound And
            m_enumWCFResponse <> WCFResponseOption.WCFInterfaceCallError Then
            m_enumWCFResponse = WCFResponseOption.WCFResponseOK
            m_boolWCFSupportDownloadLastReadFromDB = True
        Else
            m_boolWCFSupportDownloadLastReadFromDB = False
            LoadLastSensorsReadSentToServer()
        End If
    End Sub

    ''' <summary>
    ''' Turns a service reply into m_enumWCFResponse, m_enumErrorCode and m_strWCFErrorResponse. All
    ''' three are reset first, so they always describe the latest call only. A reply of Nothing, or
    ''' an "ErrorData" table with no rows, counts as a data error. Any other table counts as OK
    ''' unless the call name contains "SetTags_".
    ''' </summary>
    Private Sub CheckWCFResponse(m_dtWCFResponse As DataTable, InterfaceCall As String)
        m_strWCFErrorResponse = ""
        m_enumWCFResponse = WCFResponseOption.WCFResponseOK
        m_enumErrorCode = WCFAndDBErrorCodes.Err_None

        If m_dtWCFResponse Is Nothing Then
            m_enumWCFResponse = WCFResponseOption.WCFErrorData
            m_strWCFErrorResponse = "No Data Returned - Empty object return from DB"
        ElseIf m_dtWCFResponse.TableName = "ErrorData" Then
            If m_dtWCFResponse.Rows.Count = 0 Then
                m_enumWCFResponse = WCFResponseOption.WCFErrorData
                m_strWCFErrorResponse = "No Data Returned - table rows count is 0"
                m_enumWCFResponse = WCFResponseOption.WCFErrorData
            Else
                ' The error code can arrive as a number or as an enum member name. A name that is
                ' not a member of WCFAndDBErrorCodes makes Enum.Parse throw, and the caller's
                ' handler catches it.
                If IsNumeric(m_dtWCFResponse.Rows(0).Item("ErrorCode")) Then
                    m_enumErrorCode = m_dtWCFResponse.Rows(0).Item("ErrorCode")
                Else
                    m_enumErrorCode = CInt(Val([Enum].Parse(m_enumErrorCode.GetType, m_dtWCFResponse.Rows(0).Item("ErrorCode"))))

                End If
                m_strWCFErrorResponse = m_dtWCFResponse.Rows(0).Item("ErrorMessage")

                ' Error codes with no specific mapping become WCFAtServerReturnError, and every
                ' mapped error is also logged with the call name.
                Select Case m_enumErrorCode
                    Case WCFAndDBErrorCodes.Err_ActionNotSupported
                        m_enumWCFResponse = WCFResponseOption.WCFInterfaceFunctionNotSupportedAtRemoteError
                    Case WCFAndDBErrorCodes.Err_Data
                        m_enumWCFResponse = WCFResponseOption.WCFErrorData
                    Case WCFAndDBErrorCodes.Err_EndPointNotFound
                        m_enumWCFResponse = WCFResponseOption.WCFEndpointNotFound
                    Case WCFAndDBErrorCodes.Err_InterfaceCall
                        m_enumWCFResponse = WCFResponseOption.WCFInterfaceCallError
                    Case WCFAndDBErrorCodes.Err_WrongAddress
                        m_enumWCFResponse = WCFResponseOption.WCFIPAddressNotFound
                    Case Else
                        m_enumWCFResponse = WCFResponseOption.WCFAtServerReturnError
                End Select
                WriteErrorToFile("DataUploader", "CheckWCFResponse", 0, 0, "While calling: " + InterfaceCall + " Received: " + m_dtWCFResponse.TableName + " Reason: " + m_strWCFErrorResponse, 0, False, "DataUploader", True)
            End If
        ElseIf InterfaceCall.Contains("SetTags_") Then
            ' Tag-setting calls must return a table named exactly "SetTagsOK". Any other table
            ' name, error or not, is treated as a data error.
            If m_dtWCFResponse.TableName <> "SetTagsOK" Then
                m_enumWCFResponse = WCFResponseOption.WCFErrorData
            End If
        End If
    End Sub

    ''' <summary>
    ''' Logs in by name and password. The account ID is taken from the first cell of the first row
    ''' of the reply. An empty name or password leaves the account disconnected without calling the
    ''' service.
    ''' </summary>
    Private Sub ConnectToAccout(AccountName As String, AccountPwd As String)
        Dim dtData As DataTable

        m_boolAccountConnected = False
        If AccountName <> "" And AccountPwd <> "" Then
            dtData = m_objWCF.GetAccountID(AccountName, AccountPwd).Tables(0)
            CheckWCFResponse(dtData, "GetAccountID")
            If m_enumWCFResponse = WCFResponseOption.WCFResponseOK Then
                m_objStructConfig.AccountID = dtData.Rows(0).Item(0)
                DownloadSettingFromServer()
                ' The account ID is tested again after the settings download, and any nonzero
                ' value passes this implicit Boolean test. Only then is the account marked
                ' connected and the last-read support probed.
                If m_objStructConfig.AccountID Then
                    m_boolAccountConnected = True
                    CheckIfRemoteServiceSupportSensorsLastRead()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses an account ID that is already known, with no login call. IDs of 0 or below leave
    ''' m_boolAccountConnected False and skip all downloads. The flag is set before the downloads
    ''' run.
    ''' </summary>
    Private Sub ConnectToAccout(AccountID As Integer)
        m_boolAccountConnected = False
        m_objStructConfig.AccountID = AccountID
        If m_objStructConfig.AccountID > 0 Then
            m_boolAccountConnected = True
            DownloadSettingFromServer()
            CheckIfRemoteServiceSupportSensorsLastRead()
            DownloadServerDatePattern()
        End If
    End Sub

    Private Sub HandleApplicationEndRequest()
        WriteLoggerFile("DataUploader", "HandleApplicationEndRequest", 0, 0, " RECEIVE ABORT ", 0, True, True, "DataUploader", True, True)
        ' The state is written under the same lock the worker and upload handlers use. This keeps
        ' ParseDataForUpload and the DONE step from overwriting the ABORT.
        SyncLock m_objListSensorsData
            m_enumUploadState = UploadStates.ABORT
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues a history table for upload. The table is copied, so the caller's DataTable can change
    ''' afterwards without affecting what is uploaded. Tables that IsTableSelectForUpload rejects
    ''' are only logged.
    ''' </summary>
    Private Sub HandleHistoryDataUploadRequest(SensorTableData As DataTable, HouseNumber As Integer, ControllerType As Integer, Flock As Integer, TableSignature As UInteger)
        Dim structTableSensorsToProcess As New structTableSensorsInProcessData
        Try
            If IsTableSelectForUpload(HouseNumber, SensorTableData.TableName) Then
                structTableSensorsToProcess.ControllerID = HouseNumber
                structTableSensorsToProcess.ControllerType = ControllerType
                structTableSensorsToProcess.Flock = Flock
                structTableSensorsToProcess.TableSignature = TableSignature
                structTableSensorsToProcess.TableSensorsToProcess = SensorTableData.Copy
                ' Queuing and the busy checks share one lock with the worker's empty-queue check.
                ' Either the running worker sees the new table, or this call sees IDLE and starts
                ' a new worker, so a queued table is not left stranded.
                SyncLock m_objListSensorsData
                    m_objListSensorsData.Enqueue(structTableSensorsToProcess)
                    If m_enumUploadState = UploadStates.IDLE Then
                        m_boolRequestForUploadExist = True
                    End If
                    ' While a real-time upload is running, the table stays queued and no worker
                    ' starts. It is picked up by a later request that finds both uploads idle.
                    If IsUplaodRealTimeDataInProcess() Then
                        WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest1", m_objTableSensorsInProcessData.ControllerID, 0, "REAL TIME UPLOAD IN PROCESS -> UPLAOD not started!!!", 0, False, "DataUploader", True)
                    Else
                        ' A worker that is already running will dequeue this table itself, so only
                        ' a log line is written.
                        If IsUplaodTagsDataInProcess() Then
                            WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest1", m_objTableSensorsInProcessData.ControllerID, 0, "UPLOAD IN PROCESS ", 0, False, "DataUploader", True)
                        Else
                            StartHistoryUpload()
                        End If
                    End If
                End SyncLock
            Else
                WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest1", HouseNumber, 0, "Attempt to upload none selected table: " & SensorTableData.TableName, 0, False, "DataUploader", True)
            End If

        Catch ex As Exception
            WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest1", HouseNumber, 0, "Loading DATA Process: " & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the DataTable overload, but the table arrives as Object. TableName and Copy are
    ''' therefore resolved at run time, and an object without them throws into the handler below.
    ''' </summary>
    Private Sub HandleHistoryDataUploadRequest(AccountID As Integer, SensorTableData As Object, HouseNumber As Integer, ControllerType As Integer, Flock As Integer, TableSignature As UInteger)
        Dim structTableSensorsToProcess As New structTableSensorsInProcessData
        Try
            If IsTableSelectForUpload(HouseNumber, SensorTableData.TableName) Then
                structTableSensorsToProcess.ControllerID = HouseNumber
                structTableSensorsToProcess.ControllerType = ControllerType
                structTableSensorsToProcess.Flock = Flock
                structTableSensorsToProcess.TableSignature = TableSignature
                structTableSensorsToProcess.TableSensorsToProcess = SensorTableData.Copy
                SyncLock m_objListSensorsData
                    m_objListSensorsData.Enqueue(structTableSensorsToProcess)
                    If m_enumUploadState = UploadStates.IDLE Then
                        m_boolRequestForUploadExist = True
                    End If
                    If IsUplaodRealTimeDataInProcess() Then
                        WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest2", m_objTableSensorsInProcessData.ControllerID, 0, "REAL TIME UPLOAD IN PROCESS -> UPLAOD not started!!!", 0, False, "DataUploader", True)
                    Else
                        If IsUplaodTagsDataInProcess() Then
                            WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest2", m_objTableSensorsInProcessData.ControllerID, 0, "UPLOAD IN PROCESS ", 0, False, "DataUploader", True)
                        Else
                            StartHistoryUpload()
                        End If
                    End If
                End SyncLock
            Else
                WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest2", HouseNumber, 0, "Attempt to upload none selected table: " & SensorTableData.TableName, 0, False, "DataUploader", True)
            End If

        Catch ex As Exception
            WriteErrorToFile("DataUploader", "HandleHistoryDataUploadRequest2", HouseNumber, 0, "Loading DATA Process: " & vbNewLine & ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' START must be set before the thread starts: UploadSensorDataToServerThread loops only while
    ''' the state is not IDLE, so without it the thread would exit at once.
    ''' </summary>
    Private Sub StartHistoryUpload()
        WriteLoggerFile("DataUploader", "StartHistoryUpload", 0, 0, " S T A R T    U P L O A D    S E N S O R S ", 0, True, True, "DataUploader", True, True)
        m_objSensorsUploadThread = Nothing
        m_enumUploadState = UploadStates.START
        m_objSensorsUploadThread = New Thread(AddressOf UploadSensorDataToServerThread)
        m_objSensorsUploadThread.Start()
    End Sub

    Private Function IsUplaodRealTimeDataInProcess() As Boolean
        ' Any state other than IDLE counts as busy.
        If m_enumRealTimeUploadState = RealTimeUploadStates.IDLE Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Function IsUplaodTagsDataInProcess() As Boolean
        If m_enumUploadState = UploadStates.IDLE Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs the upload state machine on its own thread until the state returns to IDLE. START takes
    ''' the next queued table, ParseDataForUpload moves it through IN_PROCESS to DONE, and DONE
    ''' returns to START. The IDLE and IN_PROCESS cases do nothing and just let the loop poll again.
    ''' </summary>
    Private Sub UploadSensorDataToServerThread()
        Try
            Do While m_enumUploadState <> UploadStates.IDLE
                Select Case m_enumUploadState
                    Case UploadStates.IDLE
                    Case UploadStates.START
                        If m_objListSensorsData.Count > 0 Then
                            If m_objListSensorsData.TryDequeue(m_objTableSensorsInProcessData) Then
                                WriteLoggerFile("DataUploader", "UploadSensorDataToServerThread", m_objTableSensorsInProcessData.ControllerID, 0, "Start Uploading " & m_objTableSensorsInProcessData.TableSensorsToProcess.TableName, 0, True, True, "DataUploader", True, True)
                                ParseDataForUpload()
                            Else
                                WriteErrorToFile("DataUploader", "UploadSensorDataToServerThread", m_objTableSensorsInProcessData.ControllerID, 0, "While try to dequeue object", 0, False, "DataUploader", True)
                            End If
                        Else
                            ' The count is checked again under the lock. A table queued after the
                            ' first check keeps the state at START, so it is processed in the next
                            ' pass instead of being dropped.
                            SyncLock m_objListSensorsData
                                If m_objListSensorsData.Count = 0 Then
                                    WriteLoggerFile("DataUploader", "UploadSensorDataToServerThread", m_objTableSensorsInProcessData.ControllerID, 0, "Set Upload state to IDLE", 0, True, True, "DataUploader", True, False)
                                    m_enumUploadState = UploadStates.IDLE
                                    m_boolRequestForUploadExist = False
                                End If
                            End SyncLock
                        End If
                    Case UploadStates.IN_PROCESS
                    Case UploadStates.DONE
                        If m_objTableSensorsInProcessData.TableSensorsToProcess IsNot Nothing Then
                            WriteLoggerFile("DataUploader", "UploadSensorDataToServerThread", m_objTableSensorsInProcessData.ControllerID, 0, "Done Uploading " & m_objTableSensorsInProcessData.TableSensorsToProcess.TableName, 0, True, True, "DataUploader", True, False)
                        End If
                        ' Real-time data that arrived during the table upload is sent before the
                        ' next table is taken.
                        UploadRealTimeDataDurringTableUpload()
                        SyncLock m_objListSensorsData
                            If m_enumUploadState <> UploadStates.ABORT Then
                                m_enumUploadState = UploadStates.START
                            End If
                        End SyncLock
                    ' An abort only stops the worker. Tables still in the queue are left there.
                    Case UploadStates.ABORT
                        m_enumUploadState = UploadStates.IDLE
                        m_boolRequestForUploadExist = False
                End Select
            Loop
        Catch ex As Exception
            WriteErrorToFile("SensorsDBManager", "UploadSensorDataToServerThread", 0, 0, "Upload State:" & m_enumUploadState.ToString + vbNewLine + ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' Turns every cell of the current table into a sample through AddSensorSampleValue, then sends
    ''' the collected samples with LoadSamplesReadsToServer. The state becomes DONE even when an
    ''' exception occurs, so the worker moves on to the next table.
    ''' </summary>
    Private Sub ParseDataForUpload()
        Dim rowIndex As Integer
        Dim columnIndex As Integer
        Dim SensorID As Integer
        Dim LocalTimeExtract As String
        Dim Servedate As String
        Dim TableInProcess As DataTable
        Dim SensorSampleValue
        Dim dtCurrentTime As DateTime
        Dim strLastMeasuredTime As String
        Dim sngTimeCounter As Integer
        Dim slngRecordIndex As UInteger
        Dim tsIntervalForAddSec As DateInterval

        Try
            SyncLock m_objListSensorsData
                If m_enumUploadState <> UploadStates.ABORT Then
                    m_enumUploadState = UploadStates.IN_PROCESS
                End If
            End SyncLock
            ' Default time label made of the hour and minute without zero padding: at 9:05 it is
            ' "9:5".
            LocalTimeExtract = Now.Hour & ":" & Now.Minute
            ' Today's date, at midnight, formatted with the server's date pattern so the server
            ' can read it.
            Servedate = String.Format("{0:" & m_objServerCulruteInfo.m_strServerDatePattern & "}", New Date(Now.Year, Now.Month, Now.Day))

            TableInProcess = m_objTableSensorsInProcessData.TableSensorsToProcess
            strLastMeasuredTime = ""
            sngTimeCounter = 1
            slngRecordIndex = 0
            dtCurrentTime = Now
            tsIntervalForAddSec = DateInterval.Minute
            ' When the server can return last reads, the flock's sensors are loaded from it before
            ' parsing.
            If m_boolWCFSupportDownloadLastReadFromDB Then
                LoadFlockSensorsFromDB(AccountID, m_objTableSensorsInProcessData.ControllerType, m_objTableSensorsInProcessData.Flock, m_objTableSensorsInProcessData.ControllerID)
            End If

            For rowIndex = 0 To TableInProcess.Rows.Count - 1
                ' Tables with a "TimeDistinction" column give each row its own time, one second
                ' apart from the start time. For a start of 10:00:00 the rows get 10:00:00,
                ' 10:00:01, 10:00:02 and so on, and the interval passed on becomes seconds instead
                ' of minutes.
                If TableInProcess.Columns.Contains("TimeDistinction") Then
                    tsIntervalForAddSec = DateInterval.Second
                    If strLastMeasuredTime = "" Then
                        dtCurrentTime = Now
                        strLastMeasuredTime = dtCurrentTime.ToLongTimeString
                        LocalTimeExtract = strLastMeasuredTime

                    Else
                        LocalTimeExtract = DateAndTime.DateAdd(DateInterval.Second, sngTimeCounter, dtCurrentTime).ToLongTimeString
                        sngTimeCounter += 1
                    End If
                End If
                If TableInProcess.Columns.Contains("RecordIndex") Then
                    ' The row's record index goes with every sample of that row. The RecordIndex
                    ' column itself is skipped below and is not sent as a sample.
                    slngRecordIndex = TableInProcess.AsEnumerable.ElementAtOrDefault(rowIndex)("RecordIndex")
                End If
                For columnIndex = 0 To TableInProcess.Columns.Count - 1
                    If TableInProcess.TableName = "History View" Then
                        ' For "History View" tables, the row's own time from column 1 replaces the
                        ' computed time label.
                        LocalTimeExtract = TableInProcess.Rows(rowIndex).Item(1)
                    End If
                    ' The growth day found by GetGrowthDay is what gets passed as the SensorID
                    ' argument.
                    SensorID = GetGrowthDay(TableInProcess, rowIndex)

                    SensorSampleValue = TableInProcess.Rows(rowIndex).Item(columnIndex)
                    ' Non-numeric cells shown as "- - -" or "---" are sent as -1. Other
                    ' non-numeric values are passed on unchanged.
                    If Not IsNumeric(SensorSampleValue) Then
                        If SensorSampleValue.ToString.Contains("- - -") Or SensorSampleValue.ToString.Contains("---") Then
                            SensorSampleValue = -1
                        End If
                    End If
                    ' Every column except RecordIndex is sent, including the growth-day and time
                    ' columns, and each value is identified by its column name.
                    If Not TableInProcess.Columns(columnIndex).ColumnName.Contains("RecordIndex") Then
                        AddSensorSampleValue(m_objTableSensorsInProcessData.ControllerType, TableInProcess.TableName, m_objTableSensorsInProcessData.ControllerID,
                                             m_objTableSensorsInProcessData.Flock, SensorID, TableInProcess.Columns(columnIndex).ColumnName,
                                             SensorSampleValue, LocalTimeExtract, Servedate, 1, tsIntervalForAddSec, slngRecordIndex)
                    End If
                Next
            Next
            LoadSamplesReadsToServer()
            SyncLock m_objListSensorsData
                If m_enumUploadState <> UploadStates.ABORT Then
                    m_enumUploadState = UploadStates.DONE
                End If
            End SyncLock
        Catch ex As Exception
            SyncLock m_objListSensorsData
                If m_enumUploadState <> UploadStates.ABORT Then
                    m_enumUploadState = UploadStates.DONE
                End If
            End SyncLock
            WriteErrorToFile("DataUploader", "CollectTableSensorsRead", m_objTableSensorsInProcessData.ControllerID, 0, ex.ToString, 0, False, "DataUploader", True)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the row's growth day from the first column found among "GrowthDay", "Growth Day" and
    ''' "Growth_Day". Failing those, it reads column 1 when a RecordIndex column exists, or column 0
    ''' when that cell is numeric. If none of these applies, the function ends without a Return and
    ''' yields the Integer default, 0.
    ''' </summary>
    Private Function GetGrowthDay(TableInProcess As DataTable, rowIndex As Integer) As Integer

        If TableInProcess.Columns.Contains("GrowthDay") Then
            Return TableInProcess.Rows(rowIndex).Item("GrowthDay")
        ElseIf TableInProcess.Columns.Contains("Growth Day") Then
            Return TableInProcess.Rows(rowIndex).Item("Growth Day")
        ElseIf TableInProcess.Columns.Contains("Growth_Day") Then
            Return TableInProcess.Rows(rowIndex).Item("Growth_Day")
        ElseIf TableInProcess.Columns.Contains("RecordIndex") Then
            Return TableInProcess.Rows(rowIndex).Item(1)
        ElseIf IsNumeric(TableInProcess.Rows(rowIndex).Item(0)) Then
            Return TableInProcess.Rows(rowIndex).Item(0)
        End If
    End Function

#End Region

End Class
