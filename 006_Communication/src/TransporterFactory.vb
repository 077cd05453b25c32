''' <summary>
''' Holds no state. Each call builds a new concrete transport and returns it as ITransport.
''' </summary>
Public Class TransporterFactory

    Public Sub New()

    End Sub

    ''' <summary>
    ''' This function create Internet transporter.
    ''' </summary>
    ''' <param name="_TCPClientReceiveBufferSize">[IChip only] This is Internet transporter receive buffer.</param>
    ''' <param name="_ServerIPAddress">The server network address to connect.</param>
    ''' <param name="_ServerAccessPortNumber">The server port network address to connect.</param>
    ''' <returns>A new Internet object.</returns>
    Public Function CreateInternet(ByVal _TCPClientReceiveBufferSize As Integer,
                                   ByVal _ServerIPAddress As System.Net.IPAddress,
                                   ByVal _ServerAccessPortNumber As Integer, ByVal _WaitTimeForEstablishConnection As Integer,
                                   ByVal _LoggerPath As String) As ITransport

        ' The arguments are passed on positionally, so their order must match the Internet
        ' constructor.
        Return New Internet(_TCPClientReceiveBufferSize, _ServerIPAddress, _ServerAccessPortNumber, _WaitTimeForEstablishConnection, _LoggerPath)
    End Function

    ''' <summary>
    ''' This function create Modem transporter.
    ''' </summary>
    ''' <param name="_PortName">Selected Com port.</param>
    ''' <param name="_BaudRate">Selected Speed to active the communication.</param>
    ''' <param name="_HandShake">Handshaking methode.</param>
    ''' <returns>A new Modem object.</returns>
    Public Function CreateModem(ByVal _PortName As String, ByVal _LoggerPath As String,
                                Optional ByVal _BaudRate As Integer = 115200, Optional ByVal _HandShake As IO.Ports.Handshake = IO.Ports.Handshake.None) As ITransport
        Return New Modem(_PortName, _LoggerPath, _BaudRate, _HandShake)
    End Function

    ''' <summary>
    ''' This function create serial transporter.
    ''' </summary>
    ''' <param name="_PortName">selected com port.</param>
    ''' <param name="_BaudRate">Selected Speed to active the communication.</param>
    ''' <returns> A new Serial object.</returns>
    Public Function CreateSerial(ByVal _PortName As String, ByVal _BaudRate As Integer, ByVal _LoggerPath As String) As ITransport
        ' The logger path comes last here but second in CreateModem. Swapping them compiles
        ' only when the types match, so check the order.
        Return New Serial(_PortName, _BaudRate, _LoggerPath)
    End Function
End Class
