' Carries bytes over a TCP connection to one server address and port for the transport base class.
' Connect fills in the address and port when the constructor left them unset. ConnectTCPClient
' then starts an asynchronous connect and blocks on an event until the callback fires or the wait
' time runs out. Once connected, a 100 ms timer keeps draining whatever the network stream holds
' into the shared FIFO, and Receive only takes bytes from that FIFO. Send clears the FIFO before
' writing, and an I/O error during a send or read calls Disconnect, which stops the timer before
' closing the socket and stream.
Imports System.Management
Imports System.Net
Imports System.Net.Sockets
Imports System.Timers
Imports System.IO.Ports
Imports System.Threading
Imports ModbusCommunicationCommands
Imports DalnoMex

Public Class Internet
    Inherits BaseTransport

#Region "Constructors"
    ''' <summary>
    ''' ReDim with the receive buffer size as upper bound gives one element more than that size, so
    ''' the timer's read of exactly that many bytes always fits.
    ''' </summary>
    Public Sub New(_TCPClientReceiveBufferSize As Integer, _ServerIPAddress As IPAddress, _ServerAccessPortNumber As Integer, _WaitTimeForEstablishConnection As Integer, _LoggerPath As String)
        m_intTCPClientReceiveBufferSize = _TCPClientReceiveBufferSize
        m_objServerIPAddress = _ServerIPAddress
        m_intServerAccessPortNumber = _ServerAccessPortNumber
        m_intWaitTimeForEstablishConnection = _WaitTimeForEstablishConnection
        m_strLoggerPath = _LoggerPath

        ReDim m_byteArrayInputBuffer(_TCPClientReceiveBufferSize)


        ' The timer stays stopped until a connect succeeds, so no tick reads from a stream that
        ' does not exist yet.
        m_timer.Stop()
        m_boolDisconnected = False

        m_strTransporterName = "[Internet],"
    End Sub
#End Region

#Region "Properites"
    ''' <summary>
    ''' Returns 0 for a live connection and 1 otherwise: no client yet, no network on the machine,
    ''' or a socket that reports it is not connected.
    ''' </summary>
    Public Overrides ReadOnly Property ConnectionStatus As Integer
        Get
            If m_objTcpClient Is Nothing Then Return 1

            If My.Computer.Network.IsAvailable Then
                If m_objTcpClient.Connected Then Return 0
            End If

            Return 1
        End Get
    End Property
#End Region

#Region "Privte Methods"
    ''' <summary>
    ''' Blocks the caller for at most m_intWaitTimeForEstablishConnection milliseconds while
    ''' BeginConnect runs in the background. ConnectResultCallback sets m_mreConnectComplete when
    ''' the attempt ends, whether or not it worked, so Connected is checked afterwards to tell
    ''' success from failure. Every outcome raises TE_PortOpen with True or False.
    ''' </summary>
    Private Sub ConnectTCPClient()
        Try
            Log("[ConnectTCPClient]")

            m_objTcpClient = New TcpClient()
            ' A fresh event is made for each attempt before BeginConnect starts, so a callback
            ' that fires at once still has this attempt's event to signal.
            m_mreConnectComplete = New ManualResetEvent(False)
            m_objTcpClient.ReceiveBufferSize = m_intTCPClientReceiveBufferSize
            m_objTcpClient.BeginConnect(m_objServerIPAddress, m_intServerAccessPortNumber, New AsyncCallback(AddressOf ConnectResultCallback), Nothing)


            If m_mreConnectComplete.WaitOne(m_intWaitTimeForEstablishConnection, False) Then

                If m_objTcpClient.Connected Then
                    Log("[ConnectTCPClient],[Connect Succeeded]")

                    ' The stream is taken only after a successful connect; ReceiveData and
                    ' SendData treat a Nothing stream as a closed connection.
                    m_objStreem = m_objTcpClient.GetStream()

                    ' Starts polling the stream into the FIFO; each tick restarts the timer
                    ' itself.
                    m_timer.Start()
                    m_timer.Interval = 100

                    m_boolDisconnected = False

                    RaiseTransportEvent(TransportEventType_enum.TE_PortOpen, True)
                Else
                    ' The attempt ended but the socket is not connected, such as a refused
                    ' connection, so it is recorded as a closed socket rather than a timeout.
                    m_boolDisconnected = True
                    m_enumErrorCode = TransporterErrorsCodes.TE_InternetSocketClose
                    Log("[ConnectTCPClient],[Connect Failed: Timeout]", True)
                    RaiseTransportEvent(TransportEventType_enum.TE_PortOpen, False)
                End If
            Else
                ' WaitOne ran out of time before the callback fired.
                m_boolDisconnected = True
                m_enumErrorCode = TransporterErrorsCodes.TE_InternetTimeOut
                Log("[ConnectTCPClient],[Connect Failed: Timeout]", True)
                RaiseTransportEvent(TransportEventType_enum.TE_PortOpen, False)
            End If
        Catch ex As Exception
            m_boolDisconnected = True
            m_enumErrorCode = TransporterErrorsCodes.TE_InternetSocketClose
            Log("[ConnectTCPClient],[Connect Failed: " & ex.ToString & "]", True)
            RaiseTransportEvent(TransportEventType_enum.TE_PortOpen, False)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the transport disconnected first, so ReceiveData and SendData stop using the stream
    ''' even if closing throws. Returns False only when closing throws.
    ''' </summary>
    Private Function DisconnectTCPClient() As Boolean
        Try
            m_boolDisconnected = True

            If m_objTcpClient IsNot Nothing Then
                Log("[DisconnectTCPClient]")

                ' Connected is False once the remote side has closed or the connect failed; the
                ' socket and the stream still hold their handles then, and only Shutdown needs a
                ' connected socket.
                If m_objTcpClient.Connected Then m_objTcpClient.Client.Shutdown(SocketShutdown.Both)
                m_objTcpClient.Client.Close()

                If m_objStreem IsNot Nothing Then m_objStreem.Close()

                m_objTcpClient.Close()

                ' Dropping the client reference makes ConnectionStatus report 1 and makes the next
                ' ConnectTCPClient build a new client.
                Utilities.DisposeObject(m_objStreem)
                m_objTcpClient = Nothing
            End If

            Return True
        Catch ex As Exception
            Log("[DisconnectTCPClient],[Connect Failed: " & ex.ToString & "]", True)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the FIFO already holds at least NumberOfBytesToRead bytes, which are
    ''' then dequeued into Data from index 0. Asking for 8 bytes with 5 queued returns False and
    ''' leaves all 5 in place, so the caller can retry after the timer adds more. Data must be at
    ''' least that long.
    ''' </summary>
    Protected Overrides Function ReceiveData(ByRef Data() As Byte, NumberOfBytesToRead As Integer) As Boolean
        Try
            If m_objStreem Is Nothing OrElse m_boolDisconnected Then
                Log("[SendData],[Connection is close]", True)

                ' The event is raised when the stream is unusable but the transport is not yet
                ' flagged disconnected, or when an error code is already recorded.
                If m_boolDisconnected = False Or m_enumErrorCode <> TransporterErrorsCodes.TE_None Then
                    RaiseTransportEvent(TransportEventType_enum.TE_SendData, True)
                End If

                Return False
            End If

            If m_objFifo.Count < NumberOfBytesToRead Then
                Return False
            End If

            For intC = 0 To NumberOfBytesToRead - 1
                Data(intC) = CByte(m_objFifo.Dequeue())
            Next
            Return True
        Catch ex As System.IO.IOException
            ' Handles the failure only while the transport is not marked disconnected or has no
            ' error code; otherwise a repeated error just returns False with no second event or
            ' Disconnect. The error code passed to the event is offset by 12.
            If m_boolDisconnected = False Or m_enumErrorCode = TransporterErrorsCodes.TE_None Then
                m_boolDisconnected = True
                m_enumErrorCode = TransporterErrorsCodes.TE_InternetOtherConnectionExist
                RaiseTransportEvent(TransportEventType_enum.TE_SendData, True, , , m_enumErrorCode + 12)
                Log("[ReceiveData],[" & ex.ToString & "]", True)
                Disconnect()
            End If

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Clears the FIFO and the buffer position before writing, so bytes left from an earlier reply
    ''' are not read as the answer to this message. The write is synchronous, and True means the
    ''' stream accepted all of Data, not that the server replied.
    ''' </summary>
    Protected Overrides Function SendData(Data() As Byte) As Boolean
        Try
            If m_objStreem Is Nothing OrElse m_boolDisconnected Then
                Log("[SendData],[Connection is close", True)

                If m_boolDisconnected = False Or m_enumErrorCode = TransporterErrorsCodes.TE_None Then
                    RaiseTransportEvent(TransportEventType_enum.TE_SendData, True)
                End If

                Return False
            End If

            m_objFifo.Clear()
            m_intInternalBufferNextPosition = 0
            m_boolWriteCompleted = False
            m_objStreem.Write(Data, 0, Data.Length)
            Return True
        Catch ex As System.IO.IOException
            If m_boolDisconnected = False Or m_enumErrorCode = TransporterErrorsCodes.TE_None Then
                m_boolDisconnected = True

                m_enumErrorCode = TransporterErrorsCodes.TE_InternetOtherConnectionExist

                Log("[SendData],[" & ex.ToString & "],[", True)
                RaiseTransportEvent(TransportEventType_enum.TE_SendData, True, , , m_enumErrorCode + 12)
                Disconnect()
            End If

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only signals the waiting ConnectTCPClient; whether the connect worked is judged there from
    ''' Connected.
    ''' </summary>
    Private Sub ConnectResultCallback(result As IAsyncResult)
        If m_mreConnectComplete IsNot Nothing Then
            m_mreConnectComplete.Set()
        End If
    End Sub

    Private Sub ReadCallback(result As IAsyncResult)
        m_boolReadCompleted = False
    End Sub

    Private Sub WriteCallback(result As IAsyncResult)


        m_boolWriteCompleted = True
        m_objStreem.EndWrite(m_objAsyncResult)
    End Sub

    ''' <summary>
    ''' Reads and discards up to 1025 bytes at a time while the stream reports data. It pauses 250
    ''' ms after each read so bytes still arriving are caught by the next DataAvailable check, then
    ''' clears the FIFO. With no stream only the FIFO is cleared, and a SocketException leaves the
    ''' FIFO as it was.
    ''' </summary>
    Private Sub EmptyStreamBuffer()
        Dim readBuffer(1024) As Byte
        Dim intWaitTime As Integer = 250
        Dim intNumByteRead As Integer = 0
        Dim strMethod = Reflection.MethodBase.GetCurrentMethod.Name
        Dim mreWait As New System.Threading.ManualResetEvent(False)

        Try
            If m_objStreem Is Nothing Then
                m_objFifo.Clear()

                Exit Sub
            End If

            While m_objStreem.DataAvailable
                intNumByteRead = m_objStreem.Read(readBuffer, 0, readBuffer.Length)
                mreWait.WaitOne(intWaitTime, False)
            End While

            m_objFifo.Clear()

        Catch ex As SocketException
        End Try
    End Sub
#End Region

#Region "Interface BaseTransport Methods"
    ''' <summary>
    ''' Timers.Timer raises Elapsed on a thread pool thread, so the FIFO is filled on a different
    ''' thread from the one calling Receive. The timer is stopped during the tick so reads never
    ''' overlap, and it is restarted only if nothing threw. After an exception polling stays off
    ''' until the next successful connect.
    ''' </summary>
    Private Sub m_timer_Elapsed(sender As Object, e As ElapsedEventArgs) Handles m_timer.Elapsed
        m_timer.Stop()

        Try
            If m_objStreem.DataAvailable Then
                ' Read returns how many bytes it actually copied, which may be fewer than
                ' requested, and only that many are queued.
                m_intInternalBufferNextPosition = m_objStreem.Read(m_byteArrayInputBuffer, 0, m_intTCPClientReceiveBufferSize)

                For intC = 0 To m_intInternalBufferNextPosition - 1
                    m_objFifo.Enqueue(m_byteArrayInputBuffer(intC))

                Next
            End If

        Catch ex As Exception
            Log("[m_timer_Elapsed],[" & ex.ToString & "]", True)
            RaiseTransportEvent(TransportEventType_enum.TE_SendData, True)

            Return
        End Try

        m_timer.Start()
    End Sub

    ''' <summary>
    ''' Only the server URL and port parameters are used, and only when the constructor left the
    ''' address Nothing or the port at zero or below. _ServerURL must then be a literal IP address,
    ''' since IPAddress.Parse does not resolve host names. The result is always True; the connect
    ''' outcome comes through the TE_PortOpen event.
    ''' </summary>
    Public Overrides Function Connect(Optional _WaitTimeForEstablishConnection As Integer = 90000, Optional _PortName As String = "COM1", Optional _BaudRate As Integer = 9600, Optional _HandShake As Handshake = Handshake.None, Optional _PhoneNumber As String = "", Optional _IChipSerialNumber As String = "", Optional _TCPClientReceiveBufferSize As Integer = 1024, Optional _InternetAccountName As String = "", Optional _InternetAccountPassword As String = "", Optional _ServerURL As String = "", Optional _ServerAccessPortNumber As Integer = -1) As Boolean
        If m_objServerIPAddress Is Nothing Then m_objServerIPAddress = IPAddress.Parse(_ServerURL)
        If m_intServerAccessPortNumber <= 0 Then m_intServerAccessPortNumber = _ServerAccessPortNumber
        StartLog("", 0, m_objServerIPAddress.ToString, m_intServerAccessPortNumber, "")

        ConnectTCPClient()

        Return True
    End Function

    ''' <summary>
    ''' Stops polling before closing, so no tick reads from a closed stream. TE_PortClose carries
    ''' the close result, and the transport ends up marked disconnected whatever happened.
    ''' </summary>
    Public Overrides Function Disconnect() As Boolean
        m_timer.Stop()

        Dim boolDisconnectResult As Boolean = DisconnectTCPClient()

        If m_boolDisconnected = False Then
            Log("[Disconnect A]")
            RaiseTransportEvent(TransportEventType_enum.TE_PortClose, boolDisconnectResult)
        Else
            Log("[Disconnect B]")
            RaiseTransportEvent(TransportEventType_enum.TE_PortClose, boolDisconnectResult)
        End If

        m_boolDisconnected = True

        Return boolDisconnectResult
    End Function

    Public Overrides Function DoneReceiveMessage(MessageSize As Integer) As Boolean
        Return True
    End Function

    Public Overrides Function Receive(ByRef Data() As Byte, NumberOfBytesToRead As Integer) As Boolean
        Return ReceiveData(Data, NumberOfBytesToRead)
    End Function

    Public Overrides Function Send(Data() As Byte) As Boolean
        Return SendData(Data)
    End Function

    ''' <summary>
    ''' Counts only bytes the timer has already moved into the FIFO, not bytes still waiting in the
    ''' socket.
    ''' </summary>
    Public Overrides Function BytesToRead() As Integer
        Return m_objFifo.Count
    End Function

    Public Overrides Sub EmptyInputBuffer()
        EmptyStreamBuffer()
    End Sub

    ''' <summary>
    ''' SendData writes synchronously, so nothing is ever reported as pending.
    ''' </summary>
    Public Overrides Function OutputBufferIsEmpty() As Boolean
        Return True
    End Function
#End Region

#Region "Internal Variables"
    Private m_objTcpClient As TcpClient
    ''' <summary>
    ''' Set only after a successful connect and closed on disconnect; Nothing means there is no
    ''' usable connection.
    ''' </summary>
    Private m_objStreem As NetworkStream
    ''' <summary>
    ''' Replaced on every connect attempt and set by ConnectResultCallback.
    ''' </summary>
    Private m_mreConnectComplete As ManualResetEvent
    Private m_mreReadDone As System.Threading.ManualResetEvent
    Private m_mreWriteDone As System.Threading.ManualResetEvent
    Private m_boolReadCompleted As Boolean = False
    Private m_boolWriteCompleted As Boolean = False
    Private m_objAsyncResult As IAsyncResult
    ''' <summary>
    ''' Byte count of the latest timer read; SendData resets it to 0.
    ''' </summary>
    Private m_intInternalBufferNextPosition As Integer = 0
    Private WithEvents m_timer As New Timers.Timer
    Private m_intTCPClientReceiveBufferSize As Integer
    Private m_objServerIPAddress As IPAddress
    Private m_intServerAccessPortNumber As Integer
    ''' <summary>
    ''' True from a failed connect or any disconnect until the next successful connect; SendData and
    ''' ReceiveData refuse to run while it is set.
    ''' </summary>
    Private m_boolDisconnected As Boolean
#End Region
End Class
