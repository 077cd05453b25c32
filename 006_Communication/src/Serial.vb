' Wraps a SerialPort as a transport that opens, closes, reads and writes one serial line. Connect
' opens the port with the given name and baud rate and raises a CONNECTED event with the outcome,
' and Disconnect closes it and raises DISCONNECTED. Incoming bytes are copied by the port's
' DataReceived handler into the FIFO shared with the base class, and Receive, BytesToRead and
' DoneReceiveMessage read that FIFO rather than the port. Most operations go through the Device
' property, which yields Nothing while the port is closed, so they return False or 0 or do nothing
' instead of touching a closed port.
Imports System.IO.Ports
Imports VelvonoNetProtocol

Public Class Serial
    Inherits BaseTransport

    Private WithEvents m_objSerialComm As System.IO.Ports.SerialPort

    Private Const THRESHOLD As Integer = 1
    Private m_strPortName As String
    Private m_intBaudRate As Integer

    ''' <summary>
    ''' Declared with upper bound 256, so it holds 257 bytes; this caps how much one DataReceived
    ''' call moves into the FIFO.
    ''' </summary>
    Private m_tempBuffe(256) As Byte 'Byte
    Private m_BytesToRead As Integer

    Public Sub New()

        m_objSerialComm = New SerialPort

    End Sub

    Public Sub New(ByVal _PortName As String, ByVal _BaudRate As Integer, ByVal _LoggerPath As String)

        m_strPortName = _PortName
        m_intBaudRate = _BaudRate
        m_strLoggerPath = _LoggerPath
        m_objSerialComm = New SerialPort

        m_strTransporterName = "[Serial],"

    End Sub

    ''' <summary>
    ''' An empty name matches whichever port is open; otherwise the open port's name must match, so
    ''' with COM3 open, PortStatus("COM3") is PORT_OPEN and PortStatus("COM1") is PORT_CLOSE.
    ''' </summary>
    Default Public Overrides ReadOnly Property PortStatus(ByVal PortName As String) As Integer
        Get


            PortStatus = Port_Status.PORT_CLOSE

            If m_objSerialComm.IsOpen Then
                If PortName = "" Then
                    PortStatus = Port_Status.PORT_OPEN
                Else
                    If PortName = m_objSerialComm.PortName Then
                        PortStatus = Port_Status.PORT_OPEN
                    End If
                End If
            End If

        End Get
    End Property

    ''' <summary>
    ''' With the default True, a closed port yields Nothing, which is the guard the other members
    ''' test; passing False returns the port object whether open or not.
    ''' </summary>
    Private ReadOnly Property Device(Optional ByVal CheckIfPortIsOpen As Boolean = True) As System.IO.Ports.SerialPort
        Get

            Try
                If CheckIfPortIsOpen Then
                    If Not (m_objSerialComm.IsOpen) Then
                        Return Nothing
                    End If
                End If

                Return m_objSerialComm

            Catch ex As Exception
                Log("[Device],[" & ex.ToString & "]", True, False)
                Return Nothing
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Already open with no name given returns True without touching the baud rate; the same name
    ''' and the same baud rate also returns True. Any other request closes and reopens the port, so
    ''' passing BaudRate 0 with the current name still reopens it unless the current rate is also 0.
    ''' </summary>
    Protected Overloads Overrides Function OpenPort(Optional ByVal PortName As String = "", Optional ByVal BaudRate As Integer = 0) As Boolean

        If m_objSerialComm Is Nothing Then Return False

        If m_objSerialComm.IsOpen Then
            If PortName = "" Then Return True
            If PortName = Device.PortName And BaudRate = Device.BaudRate Then Return True
            Device.Close()
        End If

        If PortName <> "" Then m_objSerialComm.PortName = PortName

        ' A BaudRate of 0 falls back to the rate given to the constructor.
        m_objSerialComm.BaudRate = IIf(BaudRate = 0, m_intBaudRate, BaudRate)

        ' Each failure stores its own error code and logs it, so callers can tell a missing port
        ' from one already in use.
        Try

            m_objSerialComm.Open()
            Return True

        Catch ex As System.IO.IOException
            'IOException ‘ is thrown if the port is not open or it does not exist. 
            m_enumErrorCode = TransporterErrorsCodes.TE_ComPortNotExist
            Log("[OpenPort],[" & ex.ToString & "]", True, False)
            Return False
        Catch ex As System.InvalidOperationException
            'InvalidOperationException ‘ is thrown if it is already open. 
            m_enumErrorCode = TransporterErrorsCodes.TE_ComPortAlreadyOpen
            Log("[OpenPort],[" & ex.ToString & "]", True, False)
            Return False
        Catch ex As Exception
            m_enumErrorCode = TransporterErrorsCodes.TE_General
            Log("[OpenPort],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

    Public Overrides Sub ClosePort()

        Try
            If Device(True) Is Nothing Then Exit Sub

            If Me.PortStatus("") = Port_Status.PORT_OPEN Then Device.Close()
        Catch ex As Exception
            Log("[ClosePort],[" & ex.ToString & "]", True, False)
        End Try

    End Sub


    Protected Overrides Sub EmptyPortBuffers()

        If Device Is Nothing Then Exit Sub

        Device.DiscardInBuffer()
        Device.DiscardOutBuffer()

    End Sub

    ''' <summary>
    ''' Counts bytes already moved into the FIFO, not bytes waiting in the port, and reports False
    ''' whenever the port is closed, even if the FIFO still holds data.
    ''' </summary>
    Protected Overrides Function ReceiveExpectedByteComplete(ByVal ExpectedNumberOfByte As Integer) As Boolean

        If Device Is Nothing Then Return False

        Dim BytesInBuffer As Integer = m_objFifo.Count

        If BytesInBuffer < ExpectedNumberOfByte Then
            Return False
        Else
            Return True
        End If

    End Function

    Protected Overrides Function ReceiveData(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean

        Try

            If Device Is Nothing Then
                Return False
            End If

            ' Read may return fewer bytes than asked for, so the loop keeps reading at the next
            ' offset until NumberOfBytesToRead bytes are in Data; Data must have at least that
            ' many elements.
            Dim Offset As Integer = 0
            While Offset < NumberOfBytesToRead
                Offset += Device.Read(Data, Offset, NumberOfBytesToRead - Offset)
            End While
            Return True
        Catch ex As Exception
            Log("[ReceiveData],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

    Protected Overrides Function SendData(ByVal Data() As Byte) As Boolean

        Try
            If Device Is Nothing Then
                Return False
            End If

            ' Discarding both port buffers first drops any unread input still in the port, but
            ' leaves the FIFO as it is.
            Me.EmptyPortBuffers()
            Device.Write(Data, 0, Data.Length)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' SerialPort raises this event on a separate thread, so the FIFO can grow while Receive is
    ''' dequeuing from it.
    ''' </summary>
    Private Sub DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_objSerialComm.DataReceived
        ReadDataFromBufer()
    End Sub


    'OLD-  Receive the message
    Private Sub ReadDataFromBufer()

        Try

            'Move data from serial to fifo ( need to be scalled when TransferControlPanel is canceled )

            m_BytesToRead = Device.BytesToRead
            If m_BytesToRead = 0 Then Exit Sub

            ' With 300 bytes waiting, only 257 are read here and the other 43 stay in the port's
            ' buffer until a later read.
            If m_BytesToRead > m_tempBuffe.Length Then m_BytesToRead = m_tempBuffe.Length

            Try
                ' Read returns how many bytes it actually copied, which may be fewer than asked
                ' for, so that count replaces the requested count before the FIFO loop.
                m_BytesToRead = Device.Read(m_tempBuffe, 0, m_BytesToRead)
            Catch ex As Exception
                Log("[ReadDataFromBufer],[" & ex.ToString & "]", True, False)
                Exit Sub
            End Try

            'Insert data to fifo
            For i As Integer = 0 To m_BytesToRead - 1
                m_objFifo.Enqueue(m_tempBuffe(i))
            Next

        Catch ex As Exception
            Log("[ReadDataFromBufer],[" & ex.ToString & "]", True, False)
        End Try

    End Sub


    ''' <summary>
    ''' Only the port name and baud rate are used here; the other parameters are ignored by this
    ''' transport. Success is judged from the port status after OpenPort rather than from its return
    ''' value.
    ''' </summary>
    Public Overrides Function Connect(Optional ByVal _WaitTimeForEstablishConnection As Integer = 90000, Optional ByVal _PortName As String = "COM1", Optional ByVal _BaudRate As Integer = 9600, Optional ByVal _HandShake As Handshake = Handshake.None, Optional ByVal _PhoneNumber As String = "", Optional ByVal _IChipSerialNumber As String = "", Optional ByVal _TCPClientReceiveBufferSize As Int32 = 1024, Optional ByVal _InternetAccountName As String = "", Optional ByVal _InternetAccountPassword As String = "", Optional ByVal _ServerURL As String = "", Optional ByVal _ServerAccessPortNumber As Int32 = -1) As Boolean

        OpenPort(_PortName, _BaudRate)

        If Me.PortStatus("") = Port_Status.PORT_OPEN Then

            RaiseTransportEvent(TransportEvents.CONNECTED, True)
            Return True

        Else

            ' StartLog is called only on failure, with the port and rate that were tried.
            StartLog(_PortName, _BaudRate)
            RaiseTransportEvent(TransportEvents.CONNECTED, False)

            Return False
        End If

    End Function


    Public Overrides Function Disconnect() As Boolean

        ' If the port is already closed, this returns False and raises no DISCONNECTED event.
        If Device Is Nothing Then Return False

        Dim bln_Success As Boolean = True

        ClosePort()

        bln_Success = Me.PortStatus("") = Port_Status.PORT_CLOSE

        RaiseTransportEvent(TransportEvents.DISCONNECTED, bln_Success)

        Return bln_Success

    End Function

    ''' <summary>
    ''' All or nothing: with 5 bytes in the FIFO and 8 requested, it returns False and all 5 bytes
    ''' stay queued for a later call.
    ''' </summary>
    Public Overrides Function Receive(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean

        Try

            If Device Is Nothing Then
                Return False
            End If

            If m_objFifo.Count < NumberOfBytesToRead Then
                Return False
            End If

            For i As Integer = 0 To NumberOfBytesToRead - 1
                Data(i) = CByte(m_objFifo.Dequeue())
            Next
            Return True
        Catch ex As Exception
            Log("[Receive],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

    Public Overrides Function Send(ByVal Data() As Byte) As Boolean

        Try
            If Device Is Nothing Then
                Return False
            End If

            ' Same clearing step as in SendData, but a failed write is logged here.
            Me.EmptyPortBuffers()
            Device.Write(Data, 0, Data.Length)
            Return True
        Catch ex As Exception
            Log("[Send],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

    Public Overrides Function DoneReceiveMessage(ByVal MessageSize As Integer) As Boolean

        Return Me.ReceiveExpectedByteComplete(MessageSize)

    End Function

    ''' <summary>
    ''' Reports the FIFO count, not the port's own BytesToRead, and 0 while the port is closed.
    ''' </summary>
    Public Overrides Function BytesToRead() As Integer

        If Device Is Nothing Then
            Return 0
        Else
            Return m_objFifo.Count
        End If

    End Function

    Public Overrides Sub EmptyInputBuffer()

        If Device Is Nothing Then Return

        Device.DiscardInBuffer()
        ' Both the port buffer and the FIFO are cleared, so no earlier input reaches the next
        ' Receive.
        m_objFifo.Clear()
    End Sub

    Public Overrides Sub EmptyOutputBuffer()

        If Device Is Nothing Then Return

        Device.DiscardOutBuffer()

    End Sub

End Class
