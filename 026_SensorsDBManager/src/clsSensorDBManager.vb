' Holds the settings and connection state for uploading controller sensor data to a server through
' a WCF service, and starts that connection. The full constructor copies its arguments into fields
' through InitMembers, which also builds the service endpoint address from the server address and
' service version. If a server address is given, a background thread then runs
' CreateWCFObjectReference, and its result event leads to ConnectToAccout on success or to an
' error-file entry on failure. Most public properties read or write the shared WEBConfig
' structure, but until an account is connected they report fixed fallback values and ignore
' writes.
Imports System.ServiceModel
Imports System.Threading
Imports System.IO
Imports System.Linq
Imports System.Data
Imports System.Xml.Serialization
Imports System.Globalization
Imports System.Xml.Linq
Imports System.Data.SqlClient
Imports System.Collections.Concurrent
Imports DalnoMex

Imports Microsoft.Win32
Imports SensorsDBManager.clsSensorDBManager

Imports SolnoLio

Partial Public Class clsSensorDBManager
    Inherits cUnits

#Region "Class Variables Region"
    ''' <summary>
    ''' Shared by every instance, so each call to InitMembers appends four more entries, taken from
    ''' LoggerOptions in the order 0, 2, 1, 3.
    ''' </summary>
    Friend Shared m_listLogOptions As List(Of Boolean) = New List(Of Boolean)
    Private Const SENSORS_LAYOUT_FILE As String = "ControllersSensors.txt"
    Private Const SENSORS_LAST_READ_FILE As String = "SensorsLastRead.DB"
    Private Const CONFIG_FILE As String = "WebDBConfig.xml"
    Private Const DEFAULT_WCF_PATH As String = "/SUpload_V10201/WCFIISHost.svc"
    Private Const WCF_ROOT_FOLDER As String = "/SUpload"
    Private Const OLD_DEFAULT_WCF_PATH As String = "/WCFService/WCFIISHost.svc"
    Private Const OLD_WCF_ROOT_FOLDER As String = "/WCFService"
    ''' <summary>
    ''' Version that selects the older endpoint layout in InitWCFEndPointAddress; it is also the
    ''' version assumed until InitMembers stores the caller's value.
    ''' </summary>
    Private Const WCF_BASE_VERSION As Integer = 10000

    Private Const LOG_FILE As String = "SensorsDB.log"
    Private Const VIRTUAL_PLATINUM_CONTROLS_START As Int16 = 1100S
    Private Const PLATINUM_PLUS As Int16 = 23S

    Private SENSORS_TABLE_NAME_COLUMN As Integer = 0
    Private Const SENSORS_NAMES_COLUMN As Integer = 1
    Private Const SENSOR_TABLE_NAME_COLUMN As Integer = 0
    Private Const SENSOR_NAME_COLUMN As Integer = 1
    Private Const SENSOR_UNIT_TYPE_COLUMN As Integer = 2

    Private m_strSettingFile As String
    Private m_strLogFile As String

    Private m_odjDSSensorDataForServer As DataSet
    Private m_dtSensorsDataForTransfer As DataTable

    ''' <summary>
    ''' Real-time data is held in a stack, so the newest table is taken first, while alarms are held
    ''' in a queue and come out in arrival order; both collections are concurrent so the upload
    ''' threads and the producer can share them.
    ''' </summary>
    Private m_objRealTimeDataQueue As ConcurrentStack(Of DataTable) = New ConcurrentStack(Of DataTable)
    Private m_objRealtimeAlarmsQueue As ConcurrentQueue(Of DataTable) = New ConcurrentQueue(Of DataTable)

    Private m_objSensorsSamplesData As XDocument = New XDocument(New XElement("SensorsRead"))
    Private m_objSensorSampleData As XElement
    Private m_listStrSensorsMapColumnsNames As List(Of String)
    Private m_objNewSensorDBRow As DataRow
    Private m_strSensorsListFolder As String
    Private m_strSensorID As String
    Private m_objSensorDescription As structSensorDescription

    Private m_objDTSensorsLastRead As DataTable = New DataTable
    Private m_listStrSensorsLastReadDBTableColumnsNames As List(Of String)

    Private m_objWCF As WCFServiceAdapter.ServerDALClient
    Private m_objStructConfig As WEBConfig = New WEBConfig
    Private m_objListSensorsData As ConcurrentQueue(Of structTableSensorsInProcessData) = New ConcurrentQueue(Of structTableSensorsInProcessData)
    Private m_enumUploadState As UploadStates = UploadStates.IDLE
    Private m_enumRealTimeUploadState As RealTimeUploadStates = RealTimeUploadStates.IDLE

    Private m_objSensorsUploadThread As System.Threading.Thread
    Private m_objRealTimeSensorsUploadThread As System.Threading.Thread

    Private m_objTableSensorsInProcessData As structTableSensorsInProcessData

    Private m_objEventManagerObj As clsEventsManager

    Dim WithEvents m_objTimer As New System.Timers.Timer

    Private m_enumCurrentLengthUnit As LengthUnits
    Private m_enumcurrentWeightUnit As WeightUnits
    Private m_enumCurrentTempUnit As TempUnits
    Private m_enumcurrentPressureUnit As PressureUnits
    ''' <summary>
    ''' Indexed in parallel with m_arrayStrPressureDisplayFormat; both arrays have six entries, and
    ''' the last factor is zero.
    ''' </summary>
    Private m_arraySngPressureFactor As Single() = New Single() {0.00999F, 0.0040147F, 1.0F, 0.010197F, 0.10197F, 0.0F}
    Private m_arrayStrPressureDisplayFormat As String() = New String() {"{0:0.000}", "{0:0.000}", "{0:0}", "{0:0.000}", "{0:0.00}", "{0:0}"}
    Private m_boolOffline As Boolean
    Private m_boolSaveOfflineData As Boolean

    Private m_strOfflineDataPath As String

    Private m_DSOfflineData As DataTable = New DataTable("OffLineData")
    Private m_dtSensorsOnDB As DataTable = New DataTable
    Private m_strWCFEndPointAddress As String = String.Empty
    Private m_strCurrentWCFServerFolder As String = String.Empty
    Private m_strServerIP As String = String.Empty
    Private m_boolWCFSupportDownloadLastReadFromDB = True
    Private m_enumDBSchemeVersion As DB_Scheme_Versions = DB_Scheme_Versions.Base
    ''' <summary>
    ''' Reset to False at the start of CreateWCFObjectReference, before any new connection attempt.
    ''' </summary>
    Private m_boolWCFConnected As Boolean = False
    Private m_boolAccountConnected As Boolean = False
    ''' <summary>
    ''' Read by CreateWCFObjectReference after FindWCFLocationAtServer returns, to decide which
    ''' result the connect event reports.
    ''' </summary>
    Private m_enumWCFResponse As WCFResponseOption = WCFResponseOption.WCFResponseOK
    Private m_strWCFErrorResponse As String = ""
    Private m_objLock = New Object
    Private m_enumErrorCode As WCFAndDBErrorCodes = WCFAndDBErrorCodes.Err_None

    Private m_strAccountName As String
    Private m_strAcc1 As String
    Private m_boolRequestForUploadExist As Boolean = False

    Private m_objServerCulruteInfo As ServerCulruteInfo
    Private m_objServerCulture As CultureInfo
    Private m_intWCFServerVersion As Integer = WCF_BASE_VERSION
    Private m_strAppVersion As String = ""

    '<==== Add for main screen
    Private m_listObjControllerMainScreenMetaData As Dictionary(Of Short, List(Of MainScreenKeyMetaData)) = New Dictionary(Of Short, List(Of MainScreenKeyMetaData))
    Private m_listObjMainScreenKeyMetaData As List(Of MainScreenKeyMetaData) = New List(Of MainScreenKeyMetaData)
    Private m_dtMainScreenMetaData As DataTable = New DataTable("MainScreenMetaData")
    '<==== Add RMA
    Private m_dtServerRealTimeAlarms As DataTable = New DataTable
    Private m_boolAlarmsReadyForUpload As Boolean = False
    Private m_dsServerTablesTemplates As DataSet
    Private m_listSensorUnitType As Dictionary(Of String, SensorUnitType) = New Dictionary(Of String, SensorUnitType)
    ''' <summary>
    ''' Column names for the server tags table, in the order listed.
    ''' </summary>
    Private m_strListServerTagsTableColumnsNames As List(Of String) = New List(Of String) From {"TagID", "GrowthDay", "RValue", "RDateTime", "FarmID", "ControllerID", "HouseID", "FlockID", "RelationID", "RoomNumber"}

    ''' <summary>
    ''' Occur for connect WCF result
    ''' </summary>
    ''' <param name="WCFConnectResult"></param>
    ''' <remarks></remarks>
    Private Event ConnectWCFToServerResult As ConnectWCFToServerResultEventHandler
    Private m_boolErrReadingLastRecordsFromServer As Boolean
    Private m_boolServerContainsRealTimeDataForHouse As Boolean
    Private m_boolStopDownloadSetting As Boolean = False
    Private m_objLastTimeSettingWereDownloaded As DateTime
#End Region  ' Class Variables Region

    ''' <summary>
    ''' Until an account is connected the getter reports OnceADay, but the setter, unlike the other
    ''' setters here, still writes the configured value.
    ''' </summary>
    Public Property UploadIntervals As COLLECT_RESULOTION
        Get
            If Not m_boolAccountConnected Then
                Return COLLECT_RESULOTION.OnceADay
            Else
                Return m_objStructConfig.UploadIntervals
            End If
        End Get
        Set(ByVal value As COLLECT_RESULOTION)
            m_objStructConfig.UploadIntervals = value
        End Set
    End Property

    ''' <summary>
    ''' Reports False whenever no account is connected, whatever the stored Active flag holds.
    ''' </summary>
    Public ReadOnly Property IsActive As Boolean
        Get
            If Not m_boolAccountConnected Then
                Return False
            Else
                Return m_objStructConfig.Active
            End If
        End Get
    End Property

    Public ReadOnly Property AccountID As Integer
        Get
            Return m_objStructConfig.AccountID
        End Get
    End Property

    Public ReadOnly Property ServerIP As String
        Get
            Return m_strServerIP
        End Get
    End Property

    ''' <summary>
    ''' True only when an account is connected and the stored AccountID is positive; InitMembers
    ''' stores the ID only when the argument is above zero, so zero or a negative ID leaves this
    ''' False.
    ''' </summary>
    Public ReadOnly Property ISRegister As Boolean
        Get
            If Not m_boolAccountConnected Then
                Return False
            Else
                Return m_objStructConfig.AccountID > 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Falls back to 100 records while no account is connected, and writes are dropped in that
    ''' state.
    ''' </summary>
    Public Property NumberOfRecordsToSend As Integer
        Get
            If Not m_boolAccountConnected Then
                Return 100
            Else
                Return m_objStructConfig.NumberOfRecordsToUpload
            End If
        End Get
        Set(ByVal value As Integer)
            If Not m_boolAccountConnected Then Return
            m_objStructConfig.NumberOfRecordsToUpload = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored value even when no account is connected; only the setter
    ''' checks the connection.
    ''' </summary>
    Public Property WaitTimeBetweenMainScreenUpload As Integer
        Get
            Return m_objStructConfig.WaitTimeBetweenMainScreenUpload
        End Get
        Set(ByVal value As Integer)
            If Not m_boolAccountConnected Then Return
            m_objStructConfig.WaitTimeBetweenMainScreenUpload = value
        End Set
    End Property

    Public Property UpLoadTime As String
        Get
            Return m_objStructConfig.UploadTime
        End Get
        Set(ByVal value As String)
            If Not m_boolAccountConnected Then Return
            m_objStructConfig.UploadTime = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new list on each call, so callers can change it without touching the configuration;
    ''' any exception while copying is swallowed, leaving the list empty or partly filled.
    ''' </summary>
    Public ReadOnly Property HousesToCollect As List(Of Integer)
        Get
            Dim listHouses As New List(Of Integer)
            Try
                If m_objStructConfig.UploadHouses IsNot Nothing Then listHouses.AddRange(m_objStructConfig.UploadHouses)
            Catch ex As Exception
            End Try
            Return listHouses
        End Get
    End Property

    Public ReadOnly Property TablesToCollect As List(Of String)
        Get
            Dim listTables As New List(Of String)
            Try
                If m_objStructConfig.UploadTables IsNot Nothing Then listTables.AddRange(m_objStructConfig.UploadTables)
            Catch ex As Exception
            End Try
            Return listTables
        End Get
    End Property

    ''' <summary>
    ''' Writes are ignored while no account is connected, so enabling upload has no effect until
    ''' then.
    ''' </summary>
    Public WriteOnly Property EnableDisableUpload As Boolean
        Set(ByVal value As Boolean)
            If Not m_boolAccountConnected Then Return
            m_objStructConfig.Active = value
        End Set
    End Property

    Public ReadOnly Property SaveLocalyToEXCEL As Boolean
        Get
            Return m_objStructConfig.SaveLocalyToExcel
        End Get
    End Property

    Public ReadOnly Property ServerCulrute As CultureInfo
        Get
            Return m_objServerCulture
        End Get
    End Property

    Public ReadOnly Property ServerCulruteObj As ServerCulruteInfo
        Get
            Return m_objServerCulruteInfo
        End Get
    End Property

    Public ReadOnly Property WCFVersion As Integer
        Get
            Return m_intWCFServerVersion
        End Get
    End Property

    ''' <summary>
    ''' Default property with two parameters, so an instance can be indexed as obj(type, version);
    ''' it returns an empty string while no account is connected, otherwise CreateSignature called
    ''' with "_" and both values.
    ''' </summary>
    Default Public ReadOnly Property ControllerSignature(ByVal ControllerType As String, ByVal ControllerVersion As String) As String
        Get
            If Not m_boolAccountConnected Then
                Return ""
            Else
                Return CreateSignature("_", ControllerType, ControllerVersion)
            End If
        End Get
    End Property

    Public Property OffLineMode As Boolean
        Get
            Return m_boolOffline
        End Get
        Set(ByVal value As Boolean)
            m_boolOffline = value
        End Set
    End Property

    Public Property SaveOfflineData As Boolean
        Get
            Return m_boolSaveOfflineData
        End Get
        Set(ByVal value As Boolean)
            m_boolSaveOfflineData = value
        End Set
    End Property

    Public Property OfflineDataPath As String
        Get
            Return m_strOfflineDataPath
        End Get
        Set(ByVal value As String)
            m_strOfflineDataPath = value
        End Set
    End Property

    ''' <summary>
    ''' Leaves every field at its initializer: InitMembers is not called, no connection is started
    ''' and no sensor list is loaded.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal AppVersion As String, ByVal WCFServerVersion As Integer, ByVal ServerIP As String, ByVal ServerDatePattern As String, ByVal ServerDateSeperator As String, ByVal ServerCultureName As String, ByVal AccountID As Integer, ByVal AccountName As String, ByVal Account2 As String, ByVal SettingFolder As String, ByVal LogsFolder As String, ByVal EventManagerObj As clsEventsManager, ByVal LoggerOptions As List(Of Boolean))
        InitMembers(AppVersion, WCFServerVersion, ServerIP, ServerDatePattern, ServerDateSeperator, ServerCultureName, AccountID, AccountName, Account2, SettingFolder, LogsFolder, EventManagerObj, LoggerOptions)
        ' The handler is attached before the connect thread starts, so the result event raised
        ' from that thread is not missed.
        AddHandler ConnectWCFToServerResult, AddressOf OnConnectWCFToServerResult
        If ServerIP <> "" Then
            Dim objConnectThread As New System.Threading.Thread(AddressOf CreateWCFObjectReference)
            objConnectThread.IsBackground = True
            ' The True argument becomes RaiseEventInTheEnd, so the thread raises
            ' ConnectWCFToServerResult when it finishes.
            objConnectThread.Start(True)
        End If
        ' Makes sure the folder ends with a backslash before file names are appended; for example
        ' "C:\Settings" (length 11, last backslash at 2) becomes "C:\Settings\", while
        ' "C:\Settings\" (last backslash at 11) is left as is.
        If m_strSensorsListFolder.LastIndexOf("\") < m_strSensorsListFolder.Length - 1 Then
            m_strSensorsListFolder &= "\"
        End If
        ' The sensor list is built only when the layout file exists in that folder; otherwise no
        ' list is loaded.
        If File.Exists(m_strSensorsListFolder & SENSORS_LAYOUT_FILE) Then CreateSensorsList()
        m_objEventManagerObj = EventManagerObj
        ' The event manager argument must be set, because its ApplicationEndRequest event is
        ' subscribed here.
        AddHandler m_objEventManagerObj.ApplicationEndRequest, AddressOf HandleApplicationEndRequest
    End Sub

    ''' <summary>
    ''' Order matters: m_strServerIP and m_intWCFServerVersion must be assigned before
    ''' InitWCFEndPointAddress runs, since it reads both. LoggerOptions needs at least four entries.
    ''' The settings and log paths join the folder and file name with no separator, so both folders
    ''' need a trailing separator from the caller.
    ''' </summary>
    Private Sub InitMembers(ByVal AppVersion As String, ByVal WCFServerVersion As Integer, ByVal ServerIP As String, ByVal ServerDatePattern As String, ByVal ServerDateSeperator As String, ByVal ServerCultureName As String, ByVal AccountID As Integer, ByVal AccountName As String, ByVal Acc2 As String, ByVal SettingFolder As String, ByVal LogsFolder As String, ByVal EventManagerObj As clsEventsManager, ByVal LoggerOptions As List(Of Boolean))
        m_strAppVersion = AppVersion
        m_intWCFServerVersion = WCFServerVersion
        m_objServerCulruteInfo = New ServerCulruteInfo(ServerCultureName, ServerDatePattern, ServerDateSeperator)
        ' Removes every occurrence of a fixed literal from Acc2 before storing it.
        m_strAcc1 = Acc2.Replace("!@#~1958", "")
        m_strAccountName = AccountName
        m_strSensorsListFolder = SettingFolder
        m_strSettingFile = SettingFolder & CONFIG_FILE
        m_strLogFile = LogsFolder & LOG_FILE
        m_objStructConfig.AccountID = 0
        m_boolAlarmsReadyForUpload = False
        ' The timer is stopped before its interval is set to one minute, converted to milliseconds
        ' by the library helper.
        m_objTimer.Stop()
        m_objTimer.Interval = DalnoMex.Utilities.ConvertCollectTimeResulotion(COLLECT_RESULOTION.One_Minute, COLLECT_RESULOTION_TIME_FORMAT.InMiliSecoconds, REFERENCE_TIME.Customize, DateTime.MinValue, False)
        m_strServerIP = ServerIP
        InitWCFEndPointAddress()
        m_listStrSensorsMapColumnsNames = New List(Of String) From {"ID", "TagID", "TagName", "TagDiscription", "SensorType", "TagUnits", "ControllerType"}
        m_listStrSensorsLastReadDBTableColumnsNames = New List(Of String) From {"SensorID", "SampleTimeSignature"}
        m_dtSensorsDataForTransfer = New DataTable("Tags")
        m_odjDSSensorDataForServer = New DataSet
        ' Clears any earlier samples from the root element so a new run starts with an empty
        ' document.
        m_objSensorsSamplesData.Root.RemoveAll()
        ' AccountID was reset to 0 above, so a zero or negative argument leaves the account
        ' unregistered.
        If AccountID > 0 Then m_objStructConfig.AccountID = AccountID
        m_listLogOptions.Add(LoggerOptions(0))
        m_listLogOptions.Add(LoggerOptions(2))
        m_listLogOptions.Add(LoggerOptions(1))
        m_listLogOptions.Add(LoggerOptions(3))
        ' Takes the current time as the last time settings were downloaded.
        m_objLastTimeSettingWereDownloaded = New DateTime(Now.Ticks)
    End Sub

    ''' <summary>
    ''' Runs on the thread that raised the event, which for the constructor is the background
    ''' connect thread, so ConnectToAccout runs there too.
    ''' </summary>
    Private Sub OnConnectWCFToServerResult(ByVal WCFConnectResult As Boolean)
        If WCFConnectResult Then
            ' AccountID is read through the property, so this passes the ID stored in the
            ' configuration.
            ConnectToAccout(AccountID)
        Else
            DalnoMex.Utilities.WriteErrorToFile("SensorDB", "OnConnectWCFToServerResult", 0, 0, "Failed To Connect To WCF", 0, False, "DataUploader", True)
        End If
    End Sub

    Private Sub InitWCFEndPointAddress()
        If m_strServerIP <> "" Then
            If m_intWCFServerVersion = WCF_BASE_VERSION Then
                m_strCurrentWCFServerFolder = OLD_WCF_ROOT_FOLDER & "/"
                m_strWCFEndPointAddress = String.Format("{0}{1}{2}", "http://", m_strServerIP, OLD_DEFAULT_WCF_PATH)
                ' For one particular server address the older folder is replaced by a fixed one,
                ' in both the endpoint and the stored folder.
                If m_strServerIP.Contains("192.168.1.87") Then
                    m_strWCFEndPointAddress = m_strWCFEndPointAddress.Replace(m_strCurrentWCFServerFolder, "/VelvonoProxy/")
                    m_strCurrentWCFServerFolder = "/VelvonoProxy/"
                End If
            Else
                ' In this branch m_strCurrentWCFServerFolder is assigned only for the special
                ' address below; for other servers it keeps its earlier value.
                m_strWCFEndPointAddress = String.Format("{0}{1}{2}/{3}", "http://", m_strServerIP, "/SUpload_V" & CStr(m_intWCFServerVersion), "WCFIISHost.svc")
                If m_strServerIP.Contains("192.168.1.87") Then
                    m_strCurrentWCFServerFolder = "/SUpload_V10201/"
                    m_strWCFEndPointAddress = String.Format("{0}{1}{2}/{3}", "http://", m_strServerIP, m_strCurrentWCFServerFolder, "WCFIISHost.svc")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disposes any earlier client before building a new binding and endpoint, so each call starts
    ''' a fresh connection attempt.
    ''' </summary>
    Private Sub CreateWCFObjectReference(ByVal RaiseEventInTheEnd As Boolean)
        Dim objBinding As BasicHttpBinding
        Dim objEndPoint As EndpointAddress
        DalnoMex.Utilities.DisposeObject(m_objWCF)
        objBinding = New BasicHttpBinding
        m_boolWCFConnected = False
        ' Buffer, pool and message limits are all raised to Integer.MaxValue so large responses
        ' are not cut off by the binding defaults.
        objBinding.MaxBufferSize = Integer.MaxValue
        objBinding.MaxBufferPoolSize = 2147483647
        objBinding.MaxReceivedMessageSize = 2147483647
        ' Rebuilds the address if it is still empty; a usable address needs a non-empty server
        ' address, and the constructor starts this thread only in that case.
        If m_strWCFEndPointAddress = String.Empty Then
            InitWCFEndPointAddress()
        End If
        objEndPoint = New EndpointAddress(m_strWCFEndPointAddress)
        ' The binding and endpoint are passed to FindWCFLocationAtServer and disposed right after
        ' it returns.
        FindWCFLocationAtServer(objBinding, objEndPoint)
        DalnoMex.Utilities.DisposeObject(objEndPoint)
        DalnoMex.Utilities.DisposeObject(objBinding)
        ' When raised, the result reflects m_enumWCFResponse as left by FindWCFLocationAtServer:
        ' True only for WCFResponseOK.
        If RaiseEventInTheEnd Then
            If m_enumWCFResponse = WCFResponseOption.WCFResponseOK Then
                RaiseEvent ConnectWCFToServerResult(True)
            Else
                RaiseEvent ConnectWCFToServerResult(False)
            End If
        End If
    End Sub

End Class
