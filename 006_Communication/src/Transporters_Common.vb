' Defines the transport kinds and a mutable container of settings for configuring one.
' TransportPropertiesSet holds serial-port options, timing values, the server address and log
' settings. Both its constructor and SetValues fill every field, either from the arguments or from
' the defaults, and SetValues replaces an empty log path with the application folder. The property
' setters store whatever they are given, with no checks.
Imports System.IO.Ports
Imports System.Net

''' <summary>
''' In order to add new transporter to system add it to TransportersType
''' </summary>
Public Enum TransportersType
    ''' <summary>
    ''' None is 0, so an unset TransportersType field reads as None; Com is an alias of Serial (1).
    ''' </summary>
    None = 0
    Serial
    Modem
    Internet
    Demo
    OffLine
    Com = Serial
End Enum

Public Class TransportPropertiesSet
    Private _PortName As String
    Private _BaudRate As Integer
    Private _WaitTimeForModemCommand As Integer
    Private _WaitTimeForReceiveHeader As Integer
    Private _WaitTimeForReceiveData As Integer
    ''' <summary>
    ''' Timing values default to 1000, 2000, 500 and 180000; the last equals
    ''' BaseTransport.THREE_MINUTE.
    ''' </summary>
    Private _WaitTimeForEstablishConnection As Integer
    Private _Handshake As Handshake
    Private _StopBit As Integer
    Private _DataBit As Integer
    Private _RtsEnabled As Boolean
    Private _DtrEnabled As Boolean
    Private _ReceivedBytesThreshold As Integer
    Private _CommandWriteTimeout As Integer
    Private _ServerIPAddress As IPAddress
    Private _ServerAccessPortNumber As Integer
    ''' <summary>
    ''' Defaults to 1024, the same as the _TCPClientReceiveBufferSize default of Connect.
    ''' </summary>
    Private _ReceiveBufferSize As Integer
    Private _LogAll As Boolean
    Private _LogPath As String

    ''' <summary>
    ''' With no arguments the result is COM1 at 9600 baud, 8 data bits, 1 stop bit, no handshake,
    ''' RTS and DTR on, a threshold of 1, no server address and the application folder as log path.
    ''' </summary>
    Public Sub New()
        SetValues()
    End Sub

    ''' <summary>
    ''' Every field is overwritten on each call, so passing only some arguments resets the others to
    ''' their defaults instead of keeping earlier values. The establish-connection default here is
    ''' 180000, while Connect's own default wait is 90000.
    ''' </summary>
    Public Sub SetValues(Optional ByVal PortName As String = "COM1", Optional ByVal BaudRate As Integer = 9600, Optional ByVal WaitTimeForEstablishConnection As Integer = 180000, Optional ByVal WaitTimeForModemCommand As Integer = 1000, Optional ByVal WaitTimeForReceiveHeader As Integer = 2000, Optional ByVal WaitTimeForReceiveData As Integer = 500, Optional ByVal Handshake As Handshake = Handshake.None, Optional ByVal StopBit As Integer = 1, Optional ByVal DataBit As Integer = 8, Optional ByVal RtsEnabled As Boolean = True, Optional ByVal DtrEnable As Boolean = True, Optional ByVal ReceivedBytesThreshold As Integer = 1, Optional ByVal CommandWriteTimeout As Integer = 500, Optional ByVal ReceiveBufferSize As Integer = 1024, Optional ByVal ServerIPAddress As IPAddress = Nothing, Optional ByVal ServerAccessPortNumber As Integer = 0, Optional ByVal LogAll As Boolean = True, Optional ByVal LogPath As String = "")
        _PortName = PortName
        _BaudRate = BaudRate
        _WaitTimeForModemCommand = WaitTimeForModemCommand
        _WaitTimeForEstablishConnection = WaitTimeForEstablishConnection
        _WaitTimeForReceiveHeader = WaitTimeForReceiveHeader
        _WaitTimeForReceiveData = WaitTimeForReceiveData
        _Handshake = Handshake
        _StopBit = StopBit
        _DataBit = DataBit
        _RtsEnabled = RtsEnabled
        ' The parameter is named DtrEnable, so a named-argument call must write DtrEnable:=, not
        ' DtrEnabled:=.
        _DtrEnabled = DtrEnable
        _ReceivedBytesThreshold = ReceivedBytesThreshold
        _CommandWriteTimeout = CommandWriteTimeout
        ' Defaults to Nothing, so a set built without an address carries no server endpoint.
        _ServerIPAddress = ServerIPAddress
        _ServerAccessPortNumber = ServerAccessPortNumber
        _ReceiveBufferSize = ReceiveBufferSize
        _LogAll = LogAll
        _LogPath = LogPath
        ' The application directory gets a trailing backslash, so a file name can be appended
        ' directly, as BaseTransport does with its logger path.
        If LogPath = "" Then
            _LogPath = My.Application.Info.DirectoryPath & "\"
        End If
    End Sub

    Public Property PortName As String
        Get
            Return _PortName
        End Get
        Set(value As String)
            _PortName = value
        End Set
    End Property

    Public Property BaudRate As Integer
        Get
            Return _BaudRate
        End Get
        Set(value As Integer)
            _BaudRate = value
        End Set
    End Property

    Public Property WaitTimeForModemCommand As Integer
        Get
            Return _WaitTimeForModemCommand
        End Get
        Set(value As Integer)
            _WaitTimeForModemCommand = value
        End Set
    End Property

    Public Property WaitTimeForReceiveHeader As Integer
        Get
            Return _WaitTimeForReceiveHeader
        End Get
        Set(value As Integer)
            _WaitTimeForReceiveHeader = value
        End Set
    End Property

    Public Property WaitTimeForReceiveData As Integer
        Get
            Return _WaitTimeForReceiveData
        End Get
        Set(value As Integer)
            _WaitTimeForReceiveData = value
        End Set
    End Property

    Public Property WaitTimeForEstablishConnection As Integer
        Get
            Return _WaitTimeForEstablishConnection
        End Get
        Set(value As Integer)
            _WaitTimeForEstablishConnection = value
        End Set
    End Property

    Public Property Handshake As Handshake
        Get
            Return _Handshake
        End Get
        Set(value As Handshake)
            _Handshake = value
        End Set
    End Property

    Public Property StopBit As Integer
        Get
            Return _StopBit
        End Get
        Set(value As Integer)
            _StopBit = value
        End Set
    End Property

    Public Property DataBit As Integer
        Get
            Return _DataBit
        End Get
        Set(value As Integer)
            _DataBit = value
        End Set
    End Property

    Public Property RtsEnabled As Boolean
        Get
            Return _RtsEnabled
        End Get
        Set(value As Boolean)
            _RtsEnabled = value
        End Set
    End Property

    Public Property DtrEnabled As Boolean
        Get
            Return _DtrEnabled
        End Get
        Set(value As Boolean)
            _DtrEnabled = value
        End Set
    End Property

    Public Property ReceivedBytesThreshold As Integer
        Get
            Return _ReceivedBytesThreshold
        End Get
        Set(value As Integer)
            _ReceivedBytesThreshold = value
        End Set
    End Property

    Public Property CommandWriteTimeout As Integer
        Get
            Return _CommandWriteTimeout
        End Get
        Set(value As Integer)
            _CommandWriteTimeout = value
        End Set
    End Property

    Public Property ServerIPAddress As IPAddress
        Get
            Return _ServerIPAddress
        End Get
        Set(value As IPAddress)
            _ServerIPAddress = value
        End Set
    End Property

    Public Property ServerAccessPortNumber As Integer
        Get
            Return _ServerAccessPortNumber
        End Get
        Set(value As Integer)
            _ServerAccessPortNumber = value
        End Set
    End Property

    Public Property ReceiveBufferSize As Integer
        Get
            Return _ReceiveBufferSize
        End Get
        Set(value As Integer)
            _ReceiveBufferSize = value
        End Set
    End Property

    Public Property LogAll As Boolean
        Get
            Return _LogAll
        End Get
        Set(value As Boolean)
            _LogAll = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike SetValues, this setter keeps an empty string as it is, without falling back to the
    ''' application folder.
    ''' </summary>
    Public Property LogPath As String
        Get
            Return _LogPath
        End Get
        Set(value As String)
            _LogPath = value
        End Set
    End Property
End Class
