' STAND-IN for the maker's protocol library VelvonoNetProtocol (clsRNP), which can't be had.
' It frames each request over the project's own ITransport and waits for the answer of the
' controller stand-in (stubs/ControllerStandIn). Only the members that 006_Communication calls are
' here, plus TransmitMessage for writing a table back. It is compiled into Communication.vbproj.
'
' Request: STX, op, controller ID, command (2 bytes), version, offset (4 bytes), size (2 bytes),
'          data (writes only), checksum.
' Answer:  STX, status (0 or a ProtocolError Nack code), data length (2 bytes), data, checksum.
' Numbers are little endian; the checksum is the low byte of the sum of every byte before it.
Imports Communication

Namespace Global.VelvonoNetProtocol

    ''' <summary>
    ''' What RNPError hands on: the code, its text, what the protocol was doing and the attempt.
    ''' </summary>
    Public Class clsRNPError
        Public ErrorCode As Integer
        Public ErrorDescription As String
        Public ProtocolState As String
        Public Attempt As Integer
    End Class

    Public Class clsRNP

        Public Const STX As Byte = &H2
        Public Const OP_PING As Byte = AscW("P"c)
        Public Const OP_SIZE As Byte = AscW("S"c)
        Public Const OP_READ As Byte = AscW("R"c)
        Public Const OP_WRITE As Byte = AscW("W"c)
        Public Const OP_READ_DB As Byte = AscW("D"c)
        Private Const HEADER_SIZE As Integer = 4
        Private Const ATTEMPTS As Integer = 3

        Public Event BytesReceived(ByVal BytesReceived As Integer)
        Public Event RNPError(ByVal objProtocolError As Object)

        Private m_intBlockSize As Integer
        Private m_objTransport As ITransport
        Private m_intDelayTime As Integer
        Private m_strLogFile As String
        Private m_boolAbort As Boolean
        Private m_intStatus As Integer = ProtocolError.NackNoError
        Private m_objLock As New Object

        Public Sub New(ByVal BlockSize As Integer, ByVal Transport As ITransport, ByVal DelayTime As Integer, ByVal TransporterName As String,
                       ByVal PortName As String, ByVal BaudRate As Integer, ByVal LoggerPath As String, ByVal LogEnabled As Boolean, ByVal StartPaused As Boolean)
            m_intBlockSize = BlockSize
            m_objTransport = Transport
            m_intDelayTime = If(DelayTime > 0, DelayTime, 3500)
            m_boolAbort = StartPaused
            If LogEnabled Then m_strLogFile = IO.Path.Combine(If(LoggerPath, ""), "RNP.log")
            Log("New " & TransporterName & " " & PortName & " " & BaudRate & " block " & BlockSize)
        End Sub

        ''' <summary>
        ''' The last answer's status: NackNoError, the Nack code the controller sent, or NackTimeout.
        ''' </summary>
        Public Function RequestStatus() As Integer
            Return m_intStatus
        End Function

        Public Sub AbortProtoclProcess()
            m_boolAbort = True
        End Sub

        Public Sub ResumeProtoclProcess()
            m_boolAbort = False
        End Sub

        Public Function ping(ByVal ControllerID As Integer, ByRef ProtocolVersion As Integer, ByRef ControllerType As Integer, ByRef BigEndian As Boolean) As Boolean
            Return ping(ControllerID, ProtocolVersion, ControllerType, BigEndian, 0)
        End Function

        ''' <summary>
        ''' The controller answers its type, protocol version (2 bytes), byte order and sub type.
        ''' </summary>
        Public Function ping(ByVal ControllerID As Integer, ByRef ProtocolVersion As Integer, ByRef ControllerType As Integer, ByRef BigEndian As Boolean, ByRef ControllerSubType As Integer) As Boolean
            Dim Answer() As Byte = Nothing
            If Not Exchange(OP_PING, CByte(ControllerID), 0, 0, 0, 0, Nothing, Answer) OrElse Answer.Length < 5 Then Return False
            ControllerType = Answer(0)
            ProtocolVersion = BitConverter.ToUInt16(Answer, 1)
            BigEndian = Answer(3) <> 0
            ControllerSubType = Answer(4)
            Return True
        End Function

        ''' <summary>
        ''' Reads MessageSize bytes of table MessageCommand from Offset into Buffer, from index 0.
        ''' </summary>
        Public Function ReadMessage(ByRef Buffer() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16, ByVal MessageSize As UInt16, ByVal Offset As Integer, ByVal MessageVersion As Byte) As Boolean
            Return ReadInto(Buffer, OP_READ, ControllerID, MessageCommand, MessageVersion, CUInt(Offset), MessageSize)
        End Function

        ''' <summary>
        ''' Asks the controller how many bytes table MessageCommand holds; the answer fills
        ''' TotalMessageSize bytes of Buffer.
        ''' </summary>
        Public Function GetCommandSize(ByRef Buffer() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16, ByVal TotalMessageSize As UInt16, ByVal MessageVersion As Byte) As Boolean
            Return ReadInto(Buffer, OP_SIZE, ControllerID, MessageCommand, MessageVersion, 0, TotalMessageSize)
        End Function

        ''' <summary>
        ''' Reads TotalRecordsToRead records of a database table from record MasterDBIndex on.
        ''' </summary>
        Public Function ReadDBMessage(ByRef Buffer() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16, ByVal TotalRecordsToRead As UInt64, ByVal MasterDBIndex As UInt64, ByVal MessageVersion As Byte) As Boolean
            Return ReadInto(Buffer, OP_READ_DB, ControllerID, MessageCommand, MessageVersion, CUInt(MasterDBIndex), CUShort(TotalRecordsToRead))
        End Function

        ''' <summary>
        ''' Writes MessageSize bytes of Buffer, from index 0, into table MessageCommand at Offset.
        ''' </summary>
        Public Function TransmitMessage(ByVal Buffer() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16, ByVal MessageSize As UInt16, ByVal Offset As Integer, ByVal MessageVersion As Byte) As Boolean
            Dim Data(MessageSize - 1) As Byte
            Array.Copy(Buffer, Data, MessageSize)
            Return Exchange(OP_WRITE, ControllerID, MessageCommand, MessageVersion, CUInt(Offset), MessageSize, Data, Nothing)
        End Function

        Private Function ReadInto(ByRef Buffer() As Byte, ByVal Op As Byte, ByVal ControllerID As Byte, ByVal Command As Int16, ByVal Version As Byte, ByVal Offset As UInteger, ByVal Size As UShort) As Boolean
            Dim Answer() As Byte = Nothing
            If Not Exchange(Op, ControllerID, Command, Version, Offset, Size, Nothing, Answer) Then Return False
            Array.Copy(Answer, 0, Buffer, 0, Math.Min(Answer.Length, Buffer.Length))
            Return True
        End Function

        ''' <summary>
        ''' Sends one request and waits up to the delay time for its answer, trying again after a
        ''' timeout or a bad checksum. A Nack from the controller is final.
        ''' </summary>
        Private Function Exchange(ByVal Op As Byte, ByVal ControllerID As Byte, ByVal Command As Int16, ByVal Version As Byte, ByVal Offset As UInteger,
                                  ByVal Size As UShort, ByVal Data() As Byte, ByRef Answer() As Byte) As Boolean
            SyncLock m_objLock
                If m_boolAbort OrElse m_objTransport Is Nothing Then
                    m_intStatus = ProtocolError.NackBusy
                    Return False
                End If
                Dim Request As New List(Of Byte)({STX, Op, ControllerID})
                Request.AddRange(BitConverter.GetBytes(Command))
                Request.Add(Version)
                Request.AddRange(BitConverter.GetBytes(Offset))
                Request.AddRange(BitConverter.GetBytes(Size))
                If Data IsNot Nothing Then Request.AddRange(Data)
                Request.Add(Checksum(Request, Request.Count))

                For Attempt As Integer = 1 To ATTEMPTS
                    m_intStatus = ReceiveAnswer(Request.ToArray, Answer)
                    If m_intStatus = ProtocolError.NackNoError Then Return True
                    Dim objError As New clsRNPError With {.ErrorCode = m_intStatus, .ErrorDescription = CType(m_intStatus, ProtocolError).ToString,
                                                          .ProtocolState = ChrW(Op) & " table " & Command & " offset " & Offset & " size " & Size, .Attempt = Attempt}
                    Log("[" & objError.ErrorDescription & "] " & objError.ProtocolState & " attempt " & Attempt)
                    RaiseEvent RNPError(objError)
                    If m_intStatus <> ProtocolError.NackTimeout AndAlso m_intStatus <> ProtocolError.NackChecksum Then Exit For
                    If m_boolAbort Then Exit For
                Next
                Return False
            End SyncLock
        End Function

        Private Function ReceiveAnswer(ByVal Request() As Byte, ByRef Answer() As Byte) As Integer
            If Not m_objTransport.Send(Request) Then Return ProtocolError.NackTimeout
            Dim Header(HEADER_SIZE - 1) As Byte
            If Not WaitFor(HEADER_SIZE, False) OrElse Not m_objTransport.Receive(Header, HEADER_SIZE) Then Return ProtocolError.NackTimeout
            If Header(0) <> STX Then Return ProtocolError.NackHeader
            Dim Length As Integer = BitConverter.ToUInt16(Header, 2)
            If Not WaitFor(Length + 1, True) Then Return ProtocolError.NackTimeout
            Dim Rest(Length) As Byte
            If Not m_objTransport.Receive(Rest, Length + 1) Then Return ProtocolError.NackTimeout
            Dim Frame As New List(Of Byte)(Header)
            Frame.AddRange(Rest)
            If Checksum(Frame, Frame.Count - 1) <> Frame(Frame.Count - 1) Then Return ProtocolError.NackChecksum
            ReDim Answer(Length - 1)
            Array.Copy(Rest, Answer, Length)
            Return Header(1)
        End Function

        ''' <summary>
        ''' Waits until the transport holds Count bytes; while data comes in, BytesReceived tells
        ''' how many more arrived.
        ''' </summary>
        Private Function WaitFor(ByVal Count As Integer, ByVal IsData As Boolean) As Boolean
            Dim Deadline As Date = Now.AddMilliseconds(m_intDelayTime)
            Dim Reported As Integer = 0
            Do
                Dim Available As Integer = Math.Min(m_objTransport.BytesToRead, Count)
                ' The data bytes only; the checksum after them is not counted.
                Dim DataBytes As Integer = Math.Min(Available, Count - 1)
                If IsData AndAlso DataBytes > Reported Then
                    RaiseEvent BytesReceived(DataBytes - Reported)
                    Reported = DataBytes
                End If
                If Available >= Count Then Return True
                If m_boolAbort OrElse Now > Deadline Then Return False
                Threading.Thread.Sleep(20)
            Loop
        End Function

        Public Shared Function Checksum(ByVal Frame As IList(Of Byte), ByVal Count As Integer) As Byte
            Dim Sum As Integer = 0
            For Index As Integer = 0 To Count - 1
                Sum += Frame(Index)
            Next
            Return CByte(Sum And &HFF)
        End Function

        Private Sub Log(ByVal Text As String)
            If String.IsNullOrEmpty(m_strLogFile) Then Return
            Try
                IO.File.AppendAllText(m_strLogFile, "[" & Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & "] " & Text & vbCrLf)
            Catch ex As Exception
            End Try
        End Sub
    End Class

End Namespace
