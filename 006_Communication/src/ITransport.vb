''' <summary>
''' Defines the contract callers use for any transport: connect with the settings its kind needs,
''' move bytes with Send and Receive, manage port buffers, and subscribe to connection events by
''' number.
''' </summary>
Public Interface ITransport
    ''' <summary>
    ''' One signature carries serial, modem and internet settings alike; the default wait evaluates
    ''' to 90000 ms and the server port defaults to -1.
    ''' </summary>
    Function Connect(Optional ByVal _WaitTimeForEstablishConnection As Integer = BaseTransport.ONE_MINUTE + (BaseTransport.ONE_MINUTE / 2), Optional ByVal _PortName As String = "COM1", Optional ByVal _BaudRate As Integer = 9600, Optional ByVal _HandShake As IO.Ports.Handshake = IO.Ports.Handshake.None, Optional ByVal _PhoneNumber As String = "", Optional ByVal _IChipSerialNumber As String = "", Optional ByVal _TCPClientReceiveBufferSize As Integer = 1024, Optional ByVal _InternetAccountName As String = "", Optional ByVal _InternetAccountPassword As String = "", Optional ByVal _ServerURL As String = "", Optional ByVal _ServerAccessPortNumber As Integer = -1) As Boolean
    Function Disconnect() As Boolean
    Function Send(ByVal Data() As Byte) As Boolean
    Function Receive(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean
    Function BytesToRead() As Integer
    Function OutputBufferIsEmpty() As Boolean
    Sub EmptyInputBuffer()
    Sub EmptyOutputBuffer()
    ReadOnly Property ConnectionStatus As Integer
    ''' <summary>
    ''' Being the Default property, it can be read as transport("COM1").
    ''' </summary>
    Default ReadOnly Property PortStatus(ByVal PortName As String) As Integer
    Sub GetPropertiesOfPortInUse(ByRef PortName As String, ByRef PortBaudRate As Integer)
    Function DoneReceiveMessage(ByVal MessageSize As Integer) As Boolean
    ''' <summary>
    ''' The event is an Integer, so callers pass event numbers and not a shared enum type.
    ''' </summary>
    Sub TransportEventsRegisterRequest(ConsumerEventHandler As Action(Of Object), RequestedEvent As Integer)
    ReadOnly Property ErrorCode As Integer
    Sub ClosePort()

End Interface
