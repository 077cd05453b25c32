''' <summary>
''' A plain holder for connection settings. Nothing is validated when values are set.
''' </summary>
Public Class TransportConnectionParameters
    Private _PortName As String
    Private _PhoneNumber As String
    Private _BaudRate As Integer
    Private _WaitTimeForEstablishConnection As Integer
    Private _ServerIPAddress As String
    Private _ServerAccessPortNumber As Integer

    ''' <summary>
    ''' The defaults are COM1 at 9600 baud, no phone number, a 180000 ms wait, no server address
    ''' and port 0. These differ from the Connect defaults of 90000 ms and port -1.
    ''' </summary>
    Public Sub New()
        SetValues("COM1", 9600, "", BaseTransport.THREE_MINUTE, "", 0)
    End Sub

    ''' <summary>
    ''' Set Transpoter connection parameteres.
    ''' </summary>
    ''' <param name="PortName">Selected Comm port.</param>
    ''' <param name="BaudRate">The speed in which communication passed.</param>
    ''' <param name="PhoneNumber">The number we used for connect in case of Modem Transporter.</param>
    ''' <param name="WaitTimeForEstablishConnection">Time after we try to connect that if not succeed we get errorCode.</param>
    ''' <param name="ServerIPAddress">the IP address in case of Internet connection.</param>
    ''' <param name="ServerAccessPortNumber">the IP port address in case of Internet connection.</param>
    ''' <remarks>
    ''' LastModified date:19/11/2020.
    ''' </remarks>
    Public Sub SetValues(Optional ByVal PortName As String = "COM1", Optional ByVal BaudRate As Integer = 9600, Optional ByVal PhoneNumber As String = "", Optional ByVal WaitTimeForEstablishConnection As Integer = BaseTransport.THREE_MINUTE, Optional ByVal ServerIPAddress As String = "", Optional ByVal ServerAccessPortNumber As Integer = 0)
        ' Values are stored exactly as given. Empty names and zero or negative times and ports
        ' are kept.
        _PortName = PortName
        _PhoneNumber = PhoneNumber
        _BaudRate = BaudRate
        _ServerIPAddress = ServerIPAddress
        _ServerAccessPortNumber = ServerAccessPortNumber
        _WaitTimeForEstablishConnection = WaitTimeForEstablishConnection

    End Sub

    Public Property PortName As String
        Get
            Return _PortName
        End Get
        Set(value As String)
            _PortName = value
        End Set
    End Property

    Public Property PhoneNumber As String
        Get
            Return _PhoneNumber
        End Get
        Set(value As String)
            _PhoneNumber = value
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

    Public Property WaitTimeForEstablishConnection As Integer
        Get
            Return _WaitTimeForEstablishConnection
        End Get
        Set(value As Integer)
            _WaitTimeForEstablishConnection = value
        End Set
    End Property

    Public Property ServerIPAddress As String
        Get
            Return _ServerIPAddress
        End Get
        Set(value As String)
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
End Class
