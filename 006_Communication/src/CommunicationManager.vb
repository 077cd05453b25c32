' Builds and drives one communication stack made of a transport device (internet, modem or
' serial), a protocol object and a MessageAssembly, and offers connect, disconnect and ping on top
' of it. The constructor stores the settings and queues internal and caller callbacks per
' CommunicationEvents value in m_listObjActions. EstablishCommunicationComponents then creates the
' transporter, registers those callbacks with it, creates the protocol over that transporter and
' finally the MessageAssembly over the protocol, stopping at the first recorded error. Connect
' rebuilds the stack when needed and asks the transporter to connect. The transporter's callbacks
' then update connection status, port in use and the state of the protocol and assembly. Failures
' go through SetError into m_objCommunicationError, which every build step checks, and are raised
' to the external event manager.
Imports System.IO.Ports
Imports Velvono.NetProtocol
Imports RN_MultiCommPortAdapter

Public Class CommunicationManager
    Public m_strLoggerPath As String = My.Application.Info.DirectoryPath
    Private m_objLogger As Logger
    Private m_objConsumersEventsHandlers As New List(Of ConsumersEventsHandlers)
    Private m_objExternalEventManager As DalnoMex.clsEventsManager
    Public Event RequestToDisconnect()
    ''' <summary>
    ''' Current error record. NoErrorOccur reads its ErrorCode to gate each build step, and Connect
    ''' replaces it at the start of every attempt.
    ''' </summary>
    Private m_objCommunicationError As CommunicarionErrorInfo

    ''' <summary>
    ''' Callbacks to hand to each transporter, kept in the order added.
    ''' RegisterClientCommunicationEventsHandlers replays the whole list whenever a new transporter
    ''' is built.
    ''' </summary>
    Private m_listObjActions As New List(Of CommunicationAction)

    'General
    Private m_boolDemoMode As Boolean
    Private m_strInBoxFolder As String
    Private m_strOutBoxFolder As String
    Private m_strErrorFolder As String

    'Protocol
    Private m_enumRequestedProtocol As Protocols
    Private m_intProtocolBlockSize As Integer = 255
    ''' <summary>
    ''' Typed Object so either protocol class fits. Every call on it is late-bound, so a missing
    ''' member fails only at run time.
    ''' </summary>
    Private m_objProtocol As Object = Nothing

    'Transporter
    Private WithEvents m_objTransporter As ITransport
    Private m_objTansporterFactory As TransporterFactory
    Private m_intTransporterBaudrate As Integer = 9600
    Private m_enumTransporterHandshake As Handshake = Handshake.None
    Private m_enumTransporter As TransportersType = TransportersType.None
    Private m_intTransporterDelayTime As Integer = 3500
    Private m_intConnectionStatus As BaseTransport.Connection_Status = BaseTransport.Connection_Status.DISCONNECTED
    Private m_intWaitTimeForEstablishConnection As Integer = 90000

    ''' <summary>
    ''' Set by Connect before the connect call, and cleared on a successful disconnect or on an
    ''' exception in Connect. PortInUse and PortInUseBaudRate expose these two fields.
    ''' </summary>
    Private m_strPortInUse As String = ""
    Private m_intPortInUseBaudRate As Integer = 0
    ''' <summary>
    ''' The requested port and baud rate are what EstablishCommunicationComponents passes to the
    ''' device factories.
    ''' </summary>
    Private m_strRequestedPort As String = ""
    Private m_intRequestedPortBaudRate As Integer = 0
    Private m_strIChipSerialNumber As String
    Private m_strTCPClientReceiveBufferSize As Integer
    Private m_strInternetAccountName As String
    Private m_strInternetAccountPassword As String
    Private m_strServerURL As String
    ''' <summary>
    ''' Delay times indexed by the integer value of TransportersType, so that enum must stay within
    ''' 0 to 5. The constructor overwrites the slot for the chosen type and CreateProtocol reads it.
    ''' </summary>
    Private m_arrayIntDefaultTransporterDelayTime() As Integer = {0, 0, 3500, 3500, 0, 0}
    ''' <summary>
    ''' True until the constructor finishes. While True, SetError returns at once, so construction
    ''' failures are not logged, stored or raised through it; only codes written straight to
    ''' ErrorCode take effect then.
    ''' </summary>
    Private m_boolInitObject As Boolean = True
    Private m_intServerAccessPortNumber As Integer

    Private m_objMessageAssembly As MessageAssembly

    ''' <summary>
    ''' Creates none of the logger, factory, error record or callbacks that the other members use.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Stores the settings, builds the whole stack once and reports the resulting code through the
    ''' ByRef CommunicationErrorCode. _ServerAccessPortNumber -1 selects the server lookup path in
    ''' CreateInternetTransporter, while a positive value means _ServerURL is parsed as an IP
    ''' address and used directly.
    ''' </summary>
    Public Sub New(_Protocol As Protocols,
                   _TransporterType As TransportersType,
                   _TransporterDelayTime As Integer,
                    _ConnectionComplete As Action(Of Object),
                    _ConnectionShutdown As Action(Of Object),
                    _DisconnectionComplete As Action(Of Object),
                    _objExternalEventManager As DalnoMex.clsEventsManager,
                    _LoggerPath As String,
                    _InBoxFolder As String,
                    _OutBoxFolder As String,
                    _ErrorFolder As String,
                   ByRef CommunicationErrorCode As CommunicationErrorCodes,
                   Optional _LoggerObject As Object = Nothing,
                   Optional _ProtocolBlockSize As Integer = 255,
                   Optional _WaitTimeForEstablishConnection As Integer = 90000, 'Special 90 sec time to connect
                   Optional _PortName As String = "COM1",
                   Optional _BaudRate As Integer = 9600,
                   Optional _HandShake As Handshake = Handshake.None,
                   Optional _IChipSerialNumber As String = "",
                   Optional _TCPClientReceiveBufferSize As Integer = 1024,
                   Optional _InternetAccountName As String = "",
                   Optional _InternetAccountPassword As String = "",
                   Optional _ServerURL As String = "",
                   Optional _ServerAccessPortNumber As Integer = -1)

        m_enumRequestedProtocol = _Protocol
        m_objTansporterFactory = New TransporterFactory
        m_objLogger = New Logger
        m_objLogger.LoggerPath = _LoggerPath

        m_enumTransporter = _TransporterType
        m_objExternalEventManager = _objExternalEventManager
        m_intProtocolBlockSize = _ProtocolBlockSize
        ' Uses the transporter enum as an array index, so a caller-supplied delay replaces the
        ' default for that type only. For example, passing 5000 for the type at index 2 turns
        ' {0,0,3500,3500,0,0} into {0,0,5000,3500,0,0}.
        m_arrayIntDefaultTransporterDelayTime(m_enumTransporter) = _TransporterDelayTime
        m_strInBoxFolder = _InBoxFolder
        m_strOutBoxFolder = _OutBoxFolder
        m_strErrorFolder = _ErrorFolder


        ' The ten-argument overload is used so the server access port number is stored too.
        InitTransporterRelatedMembers(_WaitTimeForEstablishConnection,
                                      _PortName,
                                      _BaudRate,
                                      _HandShake,
                                      _IChipSerialNumber,
                                      _TCPClientReceiveBufferSize,
                                      _InternetAccountName,
                                      _InternetAccountPassword,
                                      _ServerURL,
                                      _ServerAccessPortNumber)

        'Register Internal CommunicationManager according to requested action
        AddCommunicationAction(AddressOf ConnectionComplete, CommunicationEvents.ConnectionProcessComplete)
        ' For each event the internal handler is queued before the caller's, so m_listObjActions
        ' holds them in that order. The internal handlers that take Boolean fit Action(Of Object)
        ' through VB relaxed delegate conversion, and the Object argument is converted when they
        ' run.
        AddCommunicationAction(_ConnectionComplete, CommunicationEvents.ConnectionProcessComplete)
        AddCommunicationAction(AddressOf DisconnectionComplete, CommunicationEvents.DisonnectionProcessComplete)
        AddCommunicationAction(_DisconnectionComplete, CommunicationEvents.DisonnectionProcessComplete)
        AddCommunicationAction(AddressOf ConnectionShutdown, CommunicationEvents.CennectionShutDown)
        AddCommunicationAction(_ConnectionShutdown, CommunicationEvents.CennectionShutDown)
        ' The build runs only after the action list is complete, because its registration step
        ' replays that list onto the new transporter.
        EstablishCommunicationComponents()

        CommunicationErrorCode = m_objCommunicationError.ErrorCode
        ' From here on SetError records, logs and raises errors.
        m_boolInitObject = False
    End Sub
    Public ReadOnly Property CommunicationError As CommunicarionErrorInfo
        Get
            Return m_objCommunicationError
        End Get
    End Property
    Public ReadOnly Property MessageAssembly
        Get
            Return m_objMessageAssembly
        End Get
    End Property

    ''' <summary>
    ''' Read only when a MessageAssembly is constructed, so a change takes effect at the next
    ''' rebuild.
    ''' </summary>
    Public WriteOnly Property SetDemoMode As Boolean
        Set(value As Boolean)
            m_boolDemoMode = value
        End Set
    End Property

    ''' <summary>
    ''' Used by CreateProtocol and CreateMessageAssembly, so a new value applies only to components
    ''' built afterwards.
    ''' </summary>
    Public Property ProtocolBlockSize As Integer
        Get
            Return m_intProtocolBlockSize
        End Get
        Set(value As Integer)
            m_intProtocolBlockSize = value
        End Set
    End Property

    ''' <summary>
    ''' A change affects only the next EstablishCommunicationComponents. Connect runs that when no
    ''' transporter exists, or for an Internet connection with port number -1.
    ''' </summary>
    Public Property ConnectionType As TransportersType
        Set(value As TransportersType)
            m_enumTransporter = value
        End Set
        Get
            Return m_enumTransporter
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 when no transporter exists. Otherwise it delegates to the transporter's default
    ''' indexed property with the port name.
    ''' </summary>
    Public ReadOnly Property PortStatus(Optional PortName As String = "") As Integer

        Get
            If m_objTransporter Is Nothing Then
                Return 1
            Else
                Return m_objTransporter(PortName)
            End If
        End Get
    End Property

    Public ReadOnly Property PortInUse As String
        Get
            Return m_strPortInUse
        End Get
    End Property
    Public ReadOnly Property PortInUseBaudRate As Integer
        Get
            Return m_intPortInUseBaudRate
        End Get
    End Property

    ''' <summary>
    ''' Setting this does not change the baud rate passed to the device factories, which use the
    ''' requested baud rate stored by InitTransporterRelatedMembers.
    ''' </summary>
    Public Property TransporterBaudrate As Integer
        Set(value As Integer)
            m_intTransporterBaudrate = value
        End Set
        Get
            Return m_intTransporterBaudrate
        End Get
    End Property

    ''' <summary>
    ''' Indexed by TransportersType, so an index outside 0 to 5 throws IndexOutOfRangeException.
    ''' Only VelvonoNetProtocol creation reads the slot of the current type; the multi-port adapter
    ''' always reads slot 1.
    ''' </summary>
    Public Property TransporterDelayTime(TransporterDeviceType As TransportersType) As Integer
        Set(value As Integer)
            m_arrayIntDefaultTransporterDelayTime(TransporterDeviceType) = value
        End Set
        Get
            Return m_arrayIntDefaultTransporterDelayTime(TransporterDeviceType)
        End Get
    End Property

    ''' <summary>
    ''' Passed to CreateTransportDevice on each build, where only the modem factory uses it.
    ''' </summary>
    Public Property TransporterHandshake As Handshake
        Set(value As Handshake)
            m_enumTransporterHandshake = value
        End Set
        Get
            Return m_enumTransporterHandshake
        End Get
    End Property
    ''' <summary>
    ''' Exposes the transporter connection status as Integer. The connect and disconnect callbacks
    ''' also write it, replacing any value a caller set.
    ''' </summary>
    Public Property ConnectionStatus As Integer
        Get
            Return m_intConnectionStatus
        End Get
        Set(value As Integer)
            m_intConnectionStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Same as the ten-argument overload, except that m_intServerAccessPortNumber keeps its
    ''' previous value.
    ''' </summary>
    Private Sub InitTransporterRelatedMembers(_WaitTimeForEstablishConnection As Integer,
                                              _PortName As String,
                                              _BaudRate As Integer,
                                              _HandShake As Handshake,
                                              _IChipSerialNumber As String,
                                              _TCPClientReceiveBufferSize As Integer,
                                              _InternetAccountName As String,
                                              _InternetAccountPassword As String,
                                              _ServerURL As String)
        m_intTransporterBaudrate = _BaudRate
        m_enumTransporterHandshake = _HandShake
        m_intWaitTimeForEstablishConnection = _WaitTimeForEstablishConnection
        m_strRequestedPort = _PortName
        m_intRequestedPortBaudRate = _BaudRate
        m_strIChipSerialNumber = _IChipSerialNumber
        m_strTCPClientReceiveBufferSize = _TCPClientReceiveBufferSize
        m_strInternetAccountName = _InternetAccountName
        m_strInternetAccountPassword = _InternetAccountPassword
        m_strServerURL = _ServerURL
    End Sub

    ''' <summary>
    ''' Copies connection settings into the fields that EstablishCommunicationComponents reads. The
    ''' baud rate lands in both the requested and the transporter baud rate fields.
    ''' </summary>
    Private Sub InitTransporterRelatedMembers(_WaitTimeForEstablishConnection As Integer,
                                              _PortName As String,
                                              _BaudRate As Integer,
                                              _HandShake As Handshake,
                                              _IChipSerialNumber As String,
                                              _TCPClientReceiveBufferSize As Integer,
                                              _InternetAccountName As String,
                                              _InternetAccountPassword As String,
                                              _ServerURL As String,
                                              _ServerAccessPortNumber As Integer)
        m_intTransporterBaudrate = _BaudRate
        m_enumTransporterHandshake = _HandShake
        m_intWaitTimeForEstablishConnection = _WaitTimeForEstablishConnection
        m_strRequestedPort = _PortName
        m_intRequestedPortBaudRate = _BaudRate
        m_strIChipSerialNumber = _IChipSerialNumber
        m_strTCPClientReceiveBufferSize = _TCPClientReceiveBufferSize
        m_strInternetAccountName = _InternetAccountName
        m_strInternetAccountPassword = _InternetAccountPassword
        m_strServerURL = _ServerURL
        m_intServerAccessPortNumber = _ServerAccessPortNumber
    End Sub

    ''' <summary>
    ''' Appends without checking for duplicates or a Nothing action, and every entry is later
    ''' forwarded to the transporter as given.
    ''' </summary>
    Private Sub AddCommunicationAction(_Action As Action(Of Object), _Event As CommunicationEvents)
        Dim objCommunicationAction As New CommunicationAction
        objCommunicationAction.CommincationEvent = _Event
        objCommunicationAction.EventAction = _Action
        m_listObjActions.Add(objCommunicationAction)
        objCommunicationAction = Nothing
    End Sub

    ''' <summary>
    ''' Pairs a callback with the event it answers. The entries live in m_listObjActions.
    ''' </summary>
    Private Structure CommunicationAction
        Dim EventAction As Action(Of Object)
        Dim CommincationEvent As CommunicationEvents
    End Structure

    Private Structure ConsumersEventsHandlers
        Dim EventRequested As CommunicationEvents
        Dim EventsHandler As Action(Of Object)
    End Structure


    ''' <summary>
    ''' Each step runs only while no error is recorded, so the first failure leaves all later
    ''' components uncreated; a failed transporter means no callbacks, protocol or assembly. Running
    ''' it again builds a fresh transporter, protocol and assembly and re-registers every queued
    ''' callback on the new transporter.
    ''' </summary>
    Private Sub EstablishCommunicationComponents()
        'Create Device
        CreateTransportDevice(m_strRequestedPort, m_intRequestedPortBaudRate, m_enumTransporterHandshake, m_strIChipSerialNumber, m_strTCPClientReceiveBufferSize, m_strInternetAccountName, m_strInternetAccountPassword, m_strServerURL, m_intServerAccessPortNumber)
        If ErrorOnEstablishingConnection() Then
            Exit Sub
        End If

        'Register Connection complete handler
        If NoErrorOccur() Then
            ' Passing Nothing makes the registration replay all of m_listObjActions onto the new
            ' transporter.
            RegisterClientCommunicationEventsHandlers(Nothing, CommunicationEvents.ConnectionProcessComplete)
        End If

        If NoErrorOccur() Then
            ' The protocol must come after the transporter, since VelvonoNetProtocol is
            ' constructed over m_objTransporter.
            CreateProtocol(m_enumRequestedProtocol, m_objLogger.m_strLoggerPath, m_intProtocolBlockSize, m_strRequestedPort, m_intRequestedPortBaudRate)
        End If

        'Create Message Assebbly
        If NoErrorOccur() Then
            ' The assembly is built over the protocol just created.
            CreateMessageAssembly()
        End If

        'Register Message Assembly Read/Write to disconnect connection event
        If NoErrorOccur() Then
            ' When the assembly's read/write processing stops, the transporter is told to
            ' disconnect. The handler is attached to the new assembly instance, so a rebuild does
            ' not stack handlers on one object.
            AddHandler m_objMessageAssembly.ReadWritePrecessStoped, AddressOf DisconnectConnection
        End If
    End Sub


    Private Sub CreateTransportDevice(_PortName As String, _BaudRate As Integer, _HandShake As Handshake, _IChipSerialNumber As String, _TCPClientReceiveBufferSize As Integer, _InternetAccountName As String, _InternetAccountPassword As String, _ServerURL As String, _ServerAccessPortNumber As Integer)
        Try
            ' A type with no case here, such as TransportersType.None, creates nothing and records
            ' no error, leaving m_objTransporter as it was.
            Select Case m_enumTransporter
                Case TransportersType.Internet
                    CreateInternetTransporter(_IChipSerialNumber, _InternetAccountName, _InternetAccountPassword, _ServerURL, _TCPClientReceiveBufferSize, m_intWaitTimeForEstablishConnection, _ServerAccessPortNumber)
                Case TransportersType.Modem
                    CreateModemTransporter(_PortName, _BaudRate, _HandShake)
                Case TransportersType.Serial
                    CreateSerialTransporter(_PortName, _BaudRate)
            End Select

        Catch ex As Exception
            ' Catches anything the creator methods let escape; they normally record their own
            ' errors.
            SetError("CommunicationManager", "CreateTransportDevice", CommunicationErrorCodes.CE_CreatingTransporter, ex.ToString)
        End Try
    End Sub

    Private Sub CreateProtocol(_Protocol As Protocols, _LoggerPath As String, _ProtocolBlockSize As Integer, _PortName As String, _BaudRate As Integer)
        Try
            m_enumRequestedProtocol = _Protocol
            ' Cleared first, so an unmatched protocol value leaves m_objProtocol Nothing rather
            ' than the previous instance.
            m_objProtocol = Nothing
            'Select and create protocol
            Select Case _Protocol
                Case Protocols.VelvonoNetProtocol
                    ' Receives the live transporter, the delay for the current transporter type
                    ' and that type's name as text.
                    m_objProtocol = New VelvonoNetProtocol.clsRNP(_ProtocolBlockSize, m_objTransporter, m_arrayIntDefaultTransporterDelayTime(m_enumTransporter), m_enumTransporter.ToString, _PortName, _BaudRate, _LoggerPath, True, False)
                Case Protocols.TelvirioNetMultiPortAdapter
                    ' Reads delay slot 1 whatever the transporter type, and takes the inbox,
                    ' outbox and error folders but not the transporter.
                    m_objProtocol = New RN_MultiCommPortAdapter.VelvonoNetAPI(m_arrayIntDefaultTransporterDelayTime(1), m_strInBoxFolder, "", m_strOutBoxFolder, m_strErrorFolder, _BaudRate, 5, "", True, "")


            End Select
        Catch ex As Exception
            SetError("ComunicationManager", "CreateProtocol", CommunicationErrorCodes.CE_CreatingProtocol, ex.ToString)
        End Try
    End Sub

    Private Sub CreateMessageAssembly()
        Try
            ' The previous assembly is disposed before a new one is made. A failure there is only
            ' logged and does not stop the new construction.
            If m_objMessageAssembly IsNot Nothing Then
                m_objMessageAssembly.Dispose()
                m_objMessageAssembly = Nothing
            End If
        Catch ex As Exception
            m_objLogger.WriteErrorToLog("CommunicationFactory",
                                         "CreateMessageAssembly",
                                         Nothing,
                                         Nothing,
                                         "AAA" & vbNewLine & ex.ToString,
                                         0)
        End Try

        Try
            ' Writes a marker through the error log before every construction attempt.
            m_objLogger.WriteErrorToLog("CommunicationFactory",
                                         "CreateMessageAssembly",
                                         Nothing,
                                         Nothing,
                                         "DDD",
                                         0)
            m_objMessageAssembly = New MessageAssembly(m_objProtocol, m_intProtocolBlockSize, m_objExternalEventManager, m_boolDemoMode)




            If m_objMessageAssembly Is Nothing Then
                m_objLogger.WriteErrorToLog("CommunicationFactory",
                                            "CreateMessageAssembly",
                                            Nothing,
                                            Nothing,
                                            "CCC",
                                            0)
            End If
        Catch ex As Exception
            ' A construction failure is logged and recorded in m_objCommunicationError, so
            ' NoErrorOccur returns False afterwards.
            m_objLogger.WriteErrorToLog("CommunicationFactory",
                                         "CreateMessageAssembly",
                                         Nothing,
                                         Nothing,
                                         "BBB" & vbNewLine & ex.ToString,
                                         0)
            m_objCommunicationError.ErrorCode = CommunicationErrorCodes.CE_General
            SetError("CommunicationManager", "CreateMessageAssembly", CommunicationErrorCodes.CE_General, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts either a ready CommunicarionErrorInfo, recognised by its runtime type name and
    ''' adopted as is (as with clsIchip's ErrorInfo), or an error code from which a new record is
    ''' filled with module, function, description and transporter type. Either way it logs the
    ''' description and raises CommunicationError with the record on the external event manager.
    ''' </summary>
    Private Sub SetError(_ModuleName As String, _FunctionName As String, _CommunicationErrorInfo As Object, Optional _ErrorDiscription As String = "")
        If m_boolInitObject = True Then Exit Sub
        If _CommunicationErrorInfo.GetType().Name = "CommunicarionErrorInfo" Then
            m_objCommunicationError = CType(_CommunicationErrorInfo, CommunicarionErrorInfo)
        Else
            m_objCommunicationError = New CommunicarionErrorInfo("CommunicationManager")
            ' Late binding converts the boxed code to the ErrorCode type.
            m_objCommunicationError.ErrorCode = _CommunicationErrorInfo
            m_objCommunicationError.ErrorDescription = _ErrorDiscription
            m_objCommunicationError.FunctionName = _FunctionName
            m_objCommunicationError.ModuleName = _ModuleName
            m_objCommunicationError.ConnectionType = m_enumTransporter
        End If

        m_objLogger.WriteErrorToLog("CommunicationFactory",
                                         _FunctionName,
                                         Nothing,
                                         Nothing,
                                         _ErrorDiscription,
                                         0)
        m_objExternalEventManager.Raise_Event(DalnoMex.clsEventsManager.Events.CommunicationError, m_objCommunicationError)
    End Sub

    ''' <summary>
    ''' True only when the current record's code is CE_None. Every build step and Connect gate on
    ''' it.
    ''' </summary>
    Private Function NoErrorOccur() As Boolean
        If m_objCommunicationError.ErrorCode = CommunicationErrorCodes.CE_None Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function ErrorOnEstablishingConnection() As Boolean
        If (NoErrorOccur()) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs when the MessageAssembly raises ReadWritePrecessStoped. When no transporter exists it
    ''' only logs.
    ''' </summary>
    Private Sub DisconnectConnection()
        m_objLogger.WriteInfoToLog("CommunicationManager", "DisconnectConnection", 0, 0, "DisconnectConnection: ", 0, True, False, False)
        If m_objTransporter IsNot Nothing Then
            m_objTransporter.Disconnect()
        End If
    End Sub

    ''' <summary>
    ''' The shutdown data is ignored. The transporter's error code is mapped into
    ''' m_objCommunicationError and the protocol's running process is aborted.
    ''' </summary>
    Private Sub ConnectionShutdown(ShutdownData As Object)
        m_objLogger.WriteInfoToLog("CommunicationManager", "ConnectionShutdown", 0, 0, "ConnectionShutdown: ", 0, True, False, False)
        m_objCommunicationError.ErrorCode = SetTransporterError()
        m_objProtocol.AbortProtoclProcess()
    End Sub

    ''' <summary>
    ''' On a failed disconnect nothing changes, so status and port in use stay as they were.
    ''' </summary>
    Private Sub DisconnectionComplete(DisconnectSucceed As Boolean)
        m_objLogger.WriteInfoToLog("CommunicationManager", "DisconnectionComplete", 0, 0, "Disconnection Result: " & DisconnectSucceed.ToString, 0, True, False, False)
        If DisconnectSucceed Then
            m_intConnectionStatus = BaseTransport.Connection_Status.DISCONNECTED
            m_strPortInUse = ""
            m_intPortInUseBaudRate = 0
            m_objProtocol.AbortProtoclProcess()
        End If
    End Sub


    ''' <summary>
    ''' The success path runs in this order: for Internet the close-port request is sent first, then
    ''' the status becomes CONNECTED, the protocol resumes, and the assembly resumes last. Connect
    ''' also calls this with True directly for the multi-port adapter protocol.
    ''' </summary>
    Private Sub ConnectionComplete(ConnectSucceed As Boolean)
        If Not ConnectSucceed Then
            m_objLogger.WriteInfoToLog("CommunicationManager", "ConnectionComplete", 0, 0, "Event Jump For Connect Failed", 0, True, False, False)
            m_intConnectionStatus = BaseTransport.Connection_Status.DISCONNECTED
            ' A failed connect keeps the port in use that Connect recorded.
            m_objCommunicationError.ErrorCode = SetTransporterError()
        Else
            m_objLogger.WriteInfoToLog("CommunicationManager", "ConnectionComplete", 0, 0, "Event Jump For Connect Succeed", 0, True, False, False)
            If m_enumTransporter = TransportersType.Internet Then
                CloseRemotePortOnServer()
            End If

            m_intConnectionStatus = BaseTransport.Connection_Status.CONNECTED
            ' Only VelvonoNetProtocol is resumed. The multi-port adapter protocol is left as is.
            If m_enumRequestedProtocol = Protocols.VelvonoNetProtocol Then
                m_objProtocol.ResumeProtoclProcess()
            End If
            m_objMessageAssembly.ResumeCommunication()
        End If
    End Sub

    Private Function SetTransporterError() As CommunicationErrorCodes
        ' Maps the transporter's code into CommunicationErrorCodes by adding 12, so transporter
        ' code 3 becomes value 15. A transporter must exist.
        Return m_objTransporter.ErrorCode + 12
    End Function

#Region "Transporters"

#Region "Internet"
    ''' <summary>
    ''' Reaches the server in one of two ways. A negative _ServerAccessPortNumber looks up address
    ''' and port from the account data through clsIchip. Zero or positive uses the number as the
    ''' port and parses _ServerURL as an IP address only when it is greater than 0, so 0 leaves the
    ''' address Nothing.
    ''' </summary>
    Private Sub CreateInternetTransporter(_IChipSerialNumber As String, _InternetAccountName As String, _InternetAccountPassword As String, _ServerURL As String, _TCPClientReceiveBufferSize As Integer, _WaitTimeForEstablishConnection As Integer, _ServerAccessPortNumber As Integer)
        Try
            Dim objICHIP As New clsIchip
            Dim PortNumber As Integer
            Dim ServerIpAddress As Net.IPAddress
            Dim GetIChipDataSucceed As Boolean

            ' IPAddress.Parse throws FormatException on a host name, which the outer catch records
            ' as CE_CreatingIntenetDevice.
            If _ServerAccessPortNumber > 0 Then ServerIpAddress = Net.IPAddress.Parse(_ServerURL)

            Select Case _ServerAccessPortNumber
                Case Is < 0
                    '=========================================
                    ' Validate I Chip ID, Account Name and Account PWD
                    '=========================================
                    If _IChipSerialNumber = "" Or _InternetAccountName = "" Or _InternetAccountPassword = "" Then
                        ' If any of the three is empty, creation stops with
                        ' CE_InternetIncorrectConnectionParams before any server call.
                        SetError("CommunicationManager", "CreateInternetTransporter", CommunicationErrorCodes.CE_InternetIncorrectConnectionParams, "")
                        Exit Sub
                    End If

                    '=========================================
                    ' Get IP Address and port number from the server
                    '=========================================
                    m_objLogger.WriteInfoToLog("CommunicationFactory",
                                         "CreateInternetTransporter",
                                         Nothing,
                                         Nothing,
                                         "Get IP Address and port number from the server (I Chip ID:" & _IChipSerialNumber & ", Account name:" & _InternetAccountName & ", account PWD: ****, server URL:" & _ServerURL & ")",
                                         0,
                                         False,
                                         False,
                                         False)
                    ' ServerIpAddress and PortNumber are passed as variables for GetIChipData to
                    ' fill; this branch sets them nowhere else.
                    GetIChipDataSucceed = objICHIP.GetIChipData(_IChipSerialNumber, _InternetAccountName, _InternetAccountPassword, _ServerURL, ServerIpAddress, PortNumber)
                    If GetIChipDataSucceed = False Then
                        ' Passes the lookup's own error record, which SetError adopts when its
                        ' type is CommunicarionErrorInfo.
                        SetError("CommunicationManager", "CreateInternetTransporter", objICHIP.ErrorInfo, "")
                        Exit Sub
                    End If
                Case Else
                    PortNumber = _ServerAccessPortNumber
            End Select

            '=========================================
            ' Create Internet Transporter object
            '=========================================
            m_objTransporter = m_objTansporterFactory.CreateInternet(_TCPClientReceiveBufferSize, ServerIpAddress, PortNumber, _WaitTimeForEstablishConnection, m_objLogger.m_strLoggerPath)
            ' A Nothing result writes the code directly, so it is neither logged nor raised, but
            ' it still stops the later build steps.
            If (m_objTransporter Is Nothing) Then
                m_objCommunicationError.ErrorCode = CommunicationErrorCodes.CE_CreatingIntenetDevice

                Exit Sub
            End If

        Catch ex As Exception
            SetError("CommunicationManager", "CreateInternetTransporter", CommunicationErrorCodes.CE_CreatingIntenetDevice, ex.ToString)
        End Try
    End Sub

    Private Sub CloseRemotePortOnServer()

        ' The request is m_strIChipSerialNumber between a fixed prefix and suffix, ended by a
        ' newline and sent as ASCII. It goes over the transporter right after an Internet connect
        ' succeeds.
        Dim closePortRequest As String = "R_" & m_strIChipSerialNumber & "_1" & vbNewLine
        Dim closePortBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(closePortRequest)
        m_objTransporter.Send(closePortBytes)

    End Sub

#End Region

#Region "Modem"
    Private Sub CreateModemTransporter(_PortName As String, _BaudRate As Integer, _HandShake As Handshake)
        Try

            ' The modem gets port, logger path, baud rate and handshake. A Nothing result records
            ' CE_CreatingModemDevice.
            m_objTransporter = m_objTansporterFactory.CreateModem(_PortName,
                                                                  m_objLogger.m_strLoggerPath,
                                                                  _BaudRate,
                                                                  _HandShake)

            If (m_objTransporter Is Nothing) Then
                SetError("CommunicationManager", "CreateModemTransporter", CommunicationErrorCodes.CE_CreatingModemDevice, "")
                Exit Sub
            End If

        Catch ex As Exception
            SetError("CommunicationManager", "CreateModemTransporter", CommunicationErrorCodes.CE_CreatingModemDevice, ex.ToString)
        End Try
    End Sub

#End Region

#Region "Serial"
    Private Sub CreateSerialTransporter(_PortName As String, _BaudRate As Integer)
        Try

            ' Serial creation takes no handshake, so TransporterHandshake has no effect here.
            m_objTransporter = m_objTansporterFactory.CreateSerial(_PortName,
                                                                   _BaudRate,
                                                                   m_objLogger.m_strLoggerPath)
            If (m_objTransporter Is Nothing) Then
                SetError("CommunicationManager", "CreateSerialTransporter", CommunicationErrorCodes.CE_CreatingSerialDevice, "")
                Exit Sub
            End If
        Catch ex As Exception
            SetError("CommunicationManager", "CreateSerialTransporter", CommunicationErrorCodes.CE_CreatingSerialDevice, ex.ToString)
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Starts with a fresh error record, then takes one of three paths. With no transporter, it
    ''' rebuilds the stack from the passed settings. For every Internet call with port -1, it
    ''' rebuilds so the server lookup runs again. For the multi-port adapter, it skips the
    ''' transporter and fires the ConnectionProcessComplete actions with True. In every other case
    ''' the existing stack is kept, and the passed settings reach only the transporter's Connect,
    ''' not the stored fields.
    ''' </summary>
    Public Sub Connect(Optional _WaitTimeForEstablishConnection As Integer = 90000, Optional _PortName As String = "COM1", Optional _BaudRate As Integer = 9600, Optional _HandShake As Handshake = Handshake.None, Optional _PhoneNumber As String = "", Optional _IChipSerialNumber As String = "", Optional _TCPClientReceiveBufferSize As Integer = 1024, Optional _InternetAccountName As String = "", Optional _InternetAccountPassword As String = "", Optional _ServerURL As String = "", Optional _OutputConnectFailMessage As String = "", Optional _ServerAccessPortNumber As Integer = -1)
        Try
            '=========================================
            ' Create Communication Error
            '=========================================
            m_objCommunicationError = New CommunicarionErrorInfo("CommunicationManager")

            '=========================================
            ' Establish communication components
            '=========================================
            If (m_objTransporter Is Nothing) Then
                InitTransporterRelatedMembers(_WaitTimeForEstablishConnection, _PortName, _BaudRate, _HandShake, _IChipSerialNumber, _TCPClientReceiveBufferSize, _InternetAccountName, _InternetAccountPassword, _ServerURL, _ServerAccessPortNumber)
                EstablishCommunicationComponents()
            ElseIf m_enumTransporter = TransportersType.Internet And _ServerAccessPortNumber = -1 Then
                InitTransporterRelatedMembers(_WaitTimeForEstablishConnection, _PortName, _BaudRate, _HandShake, _IChipSerialNumber, _TCPClientReceiveBufferSize, _InternetAccountName, _InternetAccountPassword, _ServerURL, _ServerAccessPortNumber)
                EstablishCommunicationComponents()
            ElseIf m_enumRequestedProtocol = Protocols.TelvirioNetMultiPortAdapter Then
                For Each objAction In m_listObjActions
                    ' The internal ConnectionComplete is first in the list, so it marks the status
                    ' CONNECTED and resumes the assembly. Port in use is not recorded on this
                    ' path.
                    If objAction.CommincationEvent = CommunicationEvents.ConnectionProcessComplete Then objAction.EventAction(True)
                Next
                Exit Sub
            End If

            ' A failed rebuild stops here without calling the transporter.
            If NoErrorOccur() Then
                ' The port is recorded before the connect result is known. Only a successful
                ' disconnect or an exception during Connect clears it.
                m_strPortInUse = _PortName
                m_intPortInUseBaudRate = _BaudRate
                m_objTransporter.Connect(_WaitTimeForEstablishConnection, _PortName, _BaudRate, _HandShake, _PhoneNumber, _IChipSerialNumber, _TCPClientReceiveBufferSize, _InternetAccountName, _InternetAccountPassword, _ServerURL, _ServerAccessPortNumber)
            End If

        Catch ex As Exception
            ' An exception clears the port in use before the error is recorded and raised.
            m_objLogger.WriteErrorToLog("CommunicationFactory",
                                        "Connect",
                                        Nothing,
                                        Nothing,
                                        ex.ToString,
                                        0)
            m_strPortInUse = ""
            m_intPortInUseBaudRate = 0
            SetError("CommunicationManager", "Connect", CommunicationErrorCodes.CE_General, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Does not touch the transporter. It only raises CommunicationDisconnect on the external event
    ''' manager for whatever handles that event.
    ''' </summary>
    Public Sub Disconnect()
        m_objExternalEventManager.Raise_Event(DalnoMex.clsEventsManager.Events.CommunicationDisconnect, Nothing)
    End Sub

    Public Sub CloseCommunicationPort()
        ' Closes the transporter's port directly and needs a transporter to exist. No status or
        ' port-in-use fields change.
        m_objTransporter.ClosePort()
    End Sub

    ''' <summary>
    ''' Delegates to the protocol's late-bound ping, which fills the ByRef version, type and byte
    ''' order. A missing protocol is logged but the call still goes ahead, so its exception is
    ''' caught, logged and turned into False.
    ''' </summary>
    Public Function Ping(_ControllerID As Integer, ByRef _ProtocolVersion As Integer, ByRef _ControlleType As Integer, ByRef BigEndian As Boolean) As Boolean
        Try
            If m_objProtocol Is Nothing Then
                m_objLogger.WriteErrorToLog("CommunicationFactory",
                                            "PingController A",
                                            Nothing,
                                            Nothing,
                                            " m_objProtocol Is Nothing",
                                            0)
            End If

            Return m_objProtocol.ping(_ControllerID, _ProtocolVersion, _ControlleType, BigEndian)

        Catch ex As Exception
            m_objLogger.WriteErrorToLog("CommunicationFactory",
                                        "PingController A",
                                        Nothing,
                                        Nothing,
                                        ex.ToString,
                                        0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same as the first overload plus the controller subtype, but without the missing-protocol
    ''' log. Any exception returns False.
    ''' </summary>
    Public Function Ping(_ControllerID As Integer,
                         ByRef _ProtocolVersion As Integer,
                         ByRef _ControlleType As Integer,
                         ByRef BigEndian As Boolean,
                         ByRef _ControlleSubType As Integer) As Boolean
        Try

            Return m_objProtocol.ping(_ControllerID, _ProtocolVersion, _ControlleType, BigEndian, _ControlleSubType)

        Catch ex As Exception
            m_objLogger.WriteErrorToLog("CommunicationFactory",
                                        "PingController B",
                                        Nothing,
                                        Nothing,
                                        ex.ToString,
                                        0)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' With an action, forwards only that one to the current transporter without storing it in
    ''' m_listObjActions, so a later rebuild does not re-register it. Without one, it replays the
    ''' whole list and ignores RequestEvent.
    ''' </summary>
    Public Sub RegisterClientCommunicationEventsHandlers(Optional RequestedAction As Action(Of Object) = Nothing, Optional RequestEvent As CommunicationEvents = CommunicationEvents.ConnectionProcessComplete)
        Try
            If RequestedAction IsNot Nothing Then
                m_objTransporter.TransportEventsRegisterRequest(RequestedAction, RequestEvent)
            Else
                For Each objAction In m_listObjActions
                    m_objTransporter.TransportEventsRegisterRequest(objAction.EventAction, objAction.CommincationEvent)
                Next
            End If
        Catch ex As Exception
            SetError("CommunicationManager", "RegisterClientCommunicationEventsHandlers", CommunicationErrorCodes.CE_General, ex.ToString)
        End Try
    End Sub

End Class
