' Provides the abstract base a concrete transport derives from to satisfy ITransport. Connecting,
' disconnecting, sending and receiving are left abstract, while the rest of the interface gets
' do-nothing or fixed-result defaults that a subclass may override. Consumers register callbacks
' through TransportEventsRegisterRequest, and a subclass notifies them with RaiseTransportEvent,
' so a handler must be registered before the event it wants. Diagnostics go through Log, which
' appends to Transporter.log under m_strLoggerPath and moves the file into the Archive folder once
' it reaches 5,000,000 bytes. StartLog builds the session header that is written again at the top
' of each fresh log file. CommunicarionErrorInfo bundles a failure code with the connection
' settings in one value.
Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' Holds one failure's CommunicationErrorCodes value together with connection details; fields the
''' constructor does not set stay at their defaults, Nothing for the strings.
''' </summary>
Public Structure CommunicarionErrorInfo
    Public ErrorCode As CommunicationErrorCodes
    Public ConnectionType As TransportersType
    Public PhoneNumber As String
    Public InternetDeviceSN As String
    Public Account As String
    Public PWD As String
    Public ErrorDescription As String
    Public ModuleName As String
    Public FunctionName As String
    Public URL As String

    ''' <summary>
    ''' A structure also keeps its implicit parameterless constructor, and CE_None is 0, so New
    ''' CommunicarionErrorInfo() also starts with ErrorCode CE_None, only without a module name.
    ''' </summary>
    Public Sub New(ModuleName As String)
        Me.ErrorCode = CommunicationErrorCodes.CE_None
        Me.ModuleName = ModuleName
    End Sub
End Structure

Partial Public MustInherit Class BaseTransport
    Implements ITransport

    ''' <summary>
    ''' Three distinct values: PORT_OPEN is 0, PORT_CLOSE is 1 and Is_Close is 2, so Is_Close is not
    ''' an alias of PORT_CLOSE.
    ''' </summary>
    Public Enum Port_Status
        PORT_OPEN
        PORT_CLOSE
        Is_Close
    End Enum

    ''' <summary>
    ''' Connect and Disconnect are aliases, so Connect equals CONNECTED (0) and Disconnect equals
    ''' DISCONNECTED (1).
    ''' </summary>
    Public Enum Connection_Status
        CONNECTED
        DISCONNECTED
        Connect = CONNECTED
        Disconnect = DISCONNECTED
    End Enum

    ''' <summary>
    ''' Pairs an event number with the callback to run; RaiseTransportEvent scans a list of these
    ''' and invokes each entry whose EventRequested matches.
    ''' </summary>
    Protected Structure ConsumersEventsHandlers
        Dim EventRequested As TransportEvents
        Dim EventsHandler As Action(Of Object)
    End Structure

    ''' <summary>
    ''' TE_ComPortNotExist through TE_ConnectionAbortedByUser (1 to 16) appear in the same order as
    ''' the CommunicationErrorCodes block after CE_TRANSPORTER_ERROR_CODES_START (12), so each such
    ''' CE value is 12 plus the TE value; busy, for example, is 12 + 5 = 17.
    ''' </summary>
    Protected Enum TransporterErrorsCodes
        TE_None
        TE_ComPortNotExist
        TE_ComPortAlreadyOpen
        TE_ModemFailedToInit
        TE_ModemConnectionFailedDueToNoCarriar
        TE_ModemConnectionFailedDueToBusy
        TE_ModemConnectionFailedDueToNoDialTone
        TE_ModemConnectionFailedDueToNoAnswer
        TE_ModemConnectionFailedDueToTimeout
        TE_ModemHungupFailed
        TE_ModemGeneralError
        TE_ModemPortAccessDenied
        TE_InternetTimeOut
        TE_InternetSocketClose
        TE_InternetOtherConnectionExist
        TE_InvalidConnectionSetupParameters
        TE_ConnectionAbortedByUser
        TE_General
    End Enum

    ''' <summary>
    ''' CONNECTED and DISCONNECTED alias the first two values, 0 and 1; RaiseTransportEvent takes a
    ''' plain Integer, so a caller may pass either name or its number.
    ''' </summary>
    Protected Enum TransportEvents
        ConnectionProcessComplete
        DisonnectionProcessComplete
        RequestToDisconnectCommunication
        CennectionShutDown
        CONNECTED = ConnectionProcessComplete
        DISCONNECTED = DisonnectionProcessComplete
    End Enum

    Protected m_objManualResetEvent As ManualResetEvent
    Protected m_byteArrayInputBuffer() As Byte
    ''' <summary>
    ''' Created in New; TransportEventsRegisterRequest appends to it and RaiseTransportEvent walks
    ''' it in insertion order.
    ''' </summary>
    Protected m_objConsumersEventsHandlers As List(Of ConsumersEventsHandlers)
    ''' <summary>
    ''' File names are concatenated straight onto this prefix ("Transporter.log", "Archive\..."), so
    ''' it must end with a path separator.
    ''' </summary>
    Protected m_strLoggerPath As String
    ''' <summary>
    ''' Read by callers through ErrorCode as its underlying Integer.
    ''' </summary>
    Protected m_enumErrorCode As TransporterErrorsCodes
    Protected m_objFifo As Queue
    ''' <summary>
    ''' 90000 ms, the same value that Connect's default wait ONE_MINUTE + ONE_MINUTE / 2 evaluates
    ''' to.
    ''' </summary>
    Protected m_intWaitTimeForEstablishConnection As Integer = 90000
    Protected m_strTransporterName As String
    ''' <summary>
    ''' Set by StartLog; MoveLoggerFileToArchive writes it again as the first text of each new log
    ''' file.
    ''' </summary>
    Private m_strLogHeader As String
    ''' <summary>
    ''' Durations in milliseconds: 60000, 120000 and 180000.
    ''' </summary>
    Public Const ONE_MINUTE As Integer = 60000
    Public Const TWO_MINUTE As Integer = 120000
    Public Const THREE_MINUTE As Integer = 180000

    ''' <summary>
    ''' The default wait is computed as 60000 + 60000 / 2; the / operator yields the Double 90000,
    ''' which is converted back to Integer.
    ''' </summary>
    Public MustOverride Function Connect(Optional ByVal _WaitTimeForEstablishConnection As Integer = ONE_MINUTE + (ONE_MINUTE / 2), Optional ByVal _PortName As String = "COM1", Optional ByVal _BaudRate As Integer = 9600, Optional ByVal _HandShake As Handshake = Handshake.None, Optional ByVal _PhoneNumber As String = "", Optional ByVal _IChipSerialNumber As String = "", Optional ByVal _TCPClientReceiveBufferSize As Integer = 1024, Optional ByVal _InternetAccountName As String = "", Optional ByVal _InternetAccountPassword As String = "", Optional ByVal _ServerURL As String = "", Optional ByVal _ServerAccessPortNumber As Integer = -1) As Boolean Implements ITransport.Connect
    Public MustOverride Function Disconnect() As Boolean Implements ITransport.Disconnect
    Public MustOverride Function Receive(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean Implements ITransport.Receive
    Public MustOverride Function Send(ByVal Data() As Byte) As Boolean Implements ITransport.Send
    Public MustOverride Function DoneReceiveMessage(ByVal MessageSize As Integer) As Boolean Implements ITransport.DoneReceiveMessage


    Public Sub New()
        ' The base constructor runs before any subclass constructor body, so the subscriber list
        ' exists before subclass code can register or raise events.
        m_objConsumersEventsHandlers = New List(Of ConsumersEventsHandlers)
        ' The port's thread (the Internet timer, the serial and modem DataReceived) fills the FIFO
        ' while the reading thread empties it, so every call on it takes the queue's lock.
        m_objFifo = Queue.Synchronized(New Queue)
    End Sub

    ''' <summary>
    ''' Reports PortStatus for an empty port name, so a subclass that overrides PortStatus changes
    ''' this result as well.
    ''' </summary>
    Public Overridable ReadOnly Property ConnectionStatus As Integer Implements ITransport.ConnectionStatus
        Get
            Return PortStatus("")
        End Get
    End Property

    ''' <summary>
    ''' Being the Default property, it can also be read as transport("COM1").
    ''' </summary>
    Default Public Overridable ReadOnly Property PortStatus(ByVal PortName As String) As Integer Implements ITransport.PortStatus
        Get
            Dim Status As Port_Status
            Status = Port_Status.PORT_OPEN

        End Get
    End Property

    ''' <summary>
    ''' Converts the TransporterErrorsCodes value to Integer, so callers see TE numbering (TE_None =
    ''' 0) and not CommunicationErrorCodes numbering.
    ''' </summary>
    Public ReadOnly Property ErrorCode As Integer Implements ITransport.ErrorCode
        Get
            Return m_enumErrorCode
        End Get
    End Property

    ''' <summary>
    ''' Runs matching callbacks synchronously on the calling thread, in registration order. A
    ''' callback receives Data when it is supplied and otherwise EventParam1 boxed as Boolean, so
    ''' with the defaults a subscriber gets True. An exception thrown by a callback propagates out
    ''' of this method and skips the remaining subscribers.
    ''' </summary>
    Protected Sub RaiseTransportEvent(ByVal TransportEvent As Integer, Optional ByVal EventParam1 As Boolean = True, Optional ByVal EventParam2 As Integer = 0, Optional ByVal eventParam3 As String = "", Optional ByVal Data As Object = Nothing)
        For Each Subsrciber In m_objConsumersEventsHandlers
            If Subsrciber.EventRequested = TransportEvent Then
                If Data Is Nothing Then
                    Subsrciber.EventsHandler.Invoke(EventParam1)
                Else
                    Subsrciber.EventsHandler.Invoke(Data)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Default hooks for subclasses: until overridden, OpenPort, ReceiveExpectedByteComplete,
    ''' ReceiveData and SendData report success, and EmptyPortBuffers does nothing.
    ''' </summary>
    Protected Overridable Function OpenPort(Optional ByVal PortName As String = "", Optional ByVal BaudRate As Integer = 0) As Boolean
        Return True
    End Function

    Protected Overridable Sub EmptyPortBuffers()

    End Sub

    Protected Overridable Function ReceiveExpectedByteComplete(ByVal ExpectedNumberOfByte As Integer) As Boolean
        Return True
    End Function

    Protected Overridable Function ReceiveData(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean
        Return True
    End Function

    Protected Overridable Function SendData(ByVal Data() As Byte) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Returns milliseconds since local midnight; at 01:02:03.004 it gives 4 + 3*1000 + 2*60000 +
    ''' 1*3600000 = 3,723,004. The count restarts at 0 at midnight, so an elapsed time measured
    ''' across midnight comes out negative.
    ''' </summary>
    Protected Function CurrentTimeInMilisecends() As Long
        Dim _Now As DateTime = Now
        Dim TimeNow As Long = _Now.Millisecond +
                                         (_Now.Second * 1000) +
                                         (_Now.Minute * ONE_MINUTE) +
                                         (_Now.Hour * 60 * ONE_MINUTE)
        Return TimeNow
    End Function

    ''' <summary>
    ''' Writes a boxed header made of two 86-asterisk lines, one row per Description entry, then two
    ''' more asterisk lines, and stores it in m_strLogHeader. m_strTransporterName must already be
    ''' set, because Replace is called on it.
    ''' </summary>
    Protected Sub StartLog(Optional ByVal PortName As String = "", Optional ByVal BaudRate As Integer = 0,
                           Optional ByVal IPAddress As String = "", Optional ByVal IPPortNumber As Integer = 0, Optional ByVal TargetDevice As String = "")
        Dim AsterisksLine As String = StrDup(86, "*")
        AsterisksLine = String.Format("{0}{1}{0}{1}", AsterisksLine, vbCrLf)
        Dim SpaceBetweenColumns As String = StrDup(12, "*")
        Dim LineOfDash As String = StrDup(45, "-")
        ' In every row the widths from _Len, _Len2 and _Len3 add up to 74, and the trailing
        ' 12-asterisk spacer brings the row to 86, the width of the asterisk line; row 4, for
        ' example, is 29 + 21 + 24 + 12 = 86. Alignment pads short text but never truncates, so
        ' longer text widens its row.
        Dim _Len As List(Of Integer) = New List(Of Integer)({20, 20, 32, 74, 29, 29, 29, 29, 29, 29})
        Dim _Len2 As List(Of Integer) = New List(Of Integer)({54, 54, 42, 0, 21, 21, 21, 21, 21, 21})
        Dim _Len3 As List(Of Integer) = New List(Of Integer)({0, 0, 0, 0, 24, 24, 24, 24, 24, 24})

        Dim Description As List(Of String) = New List(Of String)({"START NEW RNP SESSION AT: " & DateAndTime.Now.ToString, LineOfDash, "Communication Details",
                                                                  "", "CONNECTION TYPE:", "SELECTED PORT:", "PORT BAUD RATE:", "TARGET DEVICE:", "IP:", "IP PORT:"})
        ' Only rows 4 to 9 carry a value; every "[" and every "]," sequence is removed from the
        ' transporter name.
        Dim ConnectionParams As List(Of String) = New List(Of String)({"", "", "", "", m_strTransporterName.Replace("[", "").Replace("],", ""), PortName, BaudRate.ToString,
                                                                                TargetDevice.ToString, IPAddress.ToString, IPPortNumber})
        Dim _Str As String = AsterisksLine
        For ColumnNumber = 0 To _Len.Count - 1
            ' Each row is the spacer left-aligned in the first width, the description in the
            ' second, the value in the third, then the bare spacer again and CRLF.
            _Str &= String.Format("{0,-" & _Len(ColumnNumber) & "}{1,-" & _Len2(ColumnNumber) & "}{2,-" & _Len3(ColumnNumber) & "}{0}{3}", SpaceBetweenColumns, Description(ColumnNumber), ConnectionParams(ColumnNumber), vbCrLf)
        Next
        m_strLogHeader = _Str & AsterisksLine
        ' Written raw, as a header, so it carries no tag or timestamp prefix.
        Log(m_strLogHeader, True, True)
    End Sub

    ''' <summary>
    ''' Unless IsHeader is set, the text is prefixed with a tag and the local time. IsError defaults
    ''' to True, so a call that omits it is tagged [ERROR MSG]. Because the size check runs before
    ''' the write, the file can pass 5,000,000 bytes by one message before it is archived. Every
    ''' exception is caught here, so logging does not throw to the caller.
    ''' </summary>
    Protected Sub Log(ByVal msg As String, Optional ByVal IsError As Boolean = True, Optional ByVal IsHeader As Boolean = False)
        Try
            If LoggerFileToBig() Then
                MoveLoggerFileToArchive()
            End If
            Dim ErrorString As String = "[INFO MSG] "
            Dim _DateTime As String = "[Date: " & My.Computer.Clock.LocalTime & "]"
            If IsError Then
                ErrorString = "[ERROR MSG] "
            End If
            If Not IsHeader Then
                msg = ErrorString & _DateTime & msg
            End If

            Debug.WriteLine(msg)
            ' Appends the message and a CRLF, creating the file if it is absent.
            My.Computer.FileSystem.WriteAllText(m_strLoggerPath & "Transporter.log", msg & vbCrLf, True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' check that logger file noy excede 5 Mega byte
    ''' </summary>
    ''' <returns>return true if file excede the max size fo file</returns>
    ''' <remarks>Created 27/1/2020</remarks>
    Private Function LoggerFileToBig() As Boolean
        ' When the file does not exist, the function reaches its end without a Return and yields
        ' the Boolean default, False, so nothing is archived.
        If My.Computer.FileSystem.FileExists(m_strLoggerPath & "Transporter.log") Then
            Dim logFileInfo As IO.FileInfo
            logFileInfo = My.Computer.FileSystem.GetFileInfo(m_strLoggerPath & "Transporter.log")
            ' The threshold is inclusive: a file of exactly 5,000,000 bytes is archived.
            If logFileInfo.Length >= 5000000 Then
                Return True
            Else
                Return False
            End If
        End If

    End Function
    ''' <summary>
    ''' Get logger file length, if excede max than backup file , write file to log file and restart logger file.
    ''' </summary>
    ''' <returns>Return true if file created and data moved.</returns>
    ''' <remarks>
    ''' Created at 27/01/2020.
    ''' </remarks>
    Private Function MoveLoggerFileToArchive() As Boolean
        ' Any exception, such as a missing Archive folder, returns False and leaves
        ' Transporter.log in place, so Log keeps appending to it.
        Try
            '-------------------------------------------------------------
            ' Get the wanted file informatio.
            '-------------------------------------------------------------
            Dim _FileInfo As IO.FileInfo
            _FileInfo = My.Computer.FileSystem.GetFileInfo(m_strLoggerPath & "Transporter.log")

            '-------------------------------------------------------------------------------------
            ' Get the Archive files and move logger file to file with index that not or exist
            ' or with first index.
            '-------------------------------------------------------------------------------------
            Dim _Files As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
            _Files = My.Computer.FileSystem.GetFiles(m_strLoggerPath & "Archive")

            ' The index starts at 1 and grows by one for each archived file whose name contains
            ' Transporter, plus one more when Transporter_<index>.Log already exists at that
            ' point. An empty Archive folder therefore gives Transporter_1.Log, and a folder
            ' holding only Transporter_1.Log gives Transporter_2.Log.
            Dim _IncrementAmount As Integer = 1
            For Each File In _Files
                _FileInfo = My.Computer.FileSystem.GetFileInfo(File)

                If _FileInfo.Name.Contains("Transporter") Then
                    _IncrementAmount += 1

                    ' Get next free name, (Transporter_1, Transporter_2....)
                    '--------------------------------------------------------
                    If My.Computer.FileSystem.FileExists(m_strLoggerPath & "Archive\Transporter_" & _IncrementAmount & ".Log") Then
                        _IncrementAmount += 1
                    End If
                End If
            Next


            ' MoveFile without overwrite throws when the target name is taken, and that ends in
            ' the Catch.
            My.Computer.FileSystem.MoveFile(My.Computer.FileSystem.GetFileInfo(m_strLoggerPath & "Transporter.log").FullName,
                                        m_strLoggerPath & "Archive\Transporter_" & _IncrementAmount & ".Log")
            ' Starts the new file with the saved header. The log was just moved away, so the size
            ' check inside Log finds no file and the archiving does not run again.
            Log(m_strLogHeader, True, True)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

#Region "Abstract Function"
    ''' <summary>
    ''' A do-nothing or fixed-result default for the remaining ITransport members; a subclass
    ''' overrides the ones its port supports.
    ''' </summary>
    Public Overridable Sub ClosePort() Implements ITransport.ClosePort
    End Sub
#End Region

    ''' <summary>
    ''' Leaves both ByRef arguments unchanged unless overridden.
    ''' </summary>
    Public Overridable Sub GetPropertiesOfPortInUse(ByRef PortName As String, ByRef PortBaudRate As Integer) Implements ITransport.GetPropertiesOfPortInUse

    End Sub

    ''' <summary>
    ''' Until overridden, a transport reports an empty output buffer and 0 bytes waiting.
    ''' </summary>
    Public Overridable Function OutputBufferIsEmpty() As Boolean Implements ITransport.OutputBufferIsEmpty
        Return True
    End Function

    Public Overridable Function BytesToRead() As Integer Implements ITransport.BytesToRead
        Return 0
    End Function

    Public Overridable Sub EmptyInputBuffer() Implements ITransport.EmptyInputBuffer

    End Sub

    Public Overridable Sub EmptyOutputBuffer() Implements ITransport.EmptyOutputBuffer

    End Sub

    ''' <summary>
    ''' The pair is added only when EventHandlerExist returns False for it, and it affects events
    ''' raised afterwards. A callback that registers a new pair while RaiseTransportEvent is
    ''' iterating makes that loop throw, because the list changes during enumeration.
    ''' </summary>
    Public Sub TransportEventsRegisterRequest(ConsumerEventHandler As Action(Of Object), RequestedEvent As Integer) Implements ITransport.TransportEventsRegisterRequest
        Dim Requester As New ConsumersEventsHandlers
        Requester.EventRequested = RequestedEvent
        Requester.EventsHandler = ConsumerEventHandler
        If Not EventHandlerExist(Requester) Then
            m_objConsumersEventsHandlers.Add(Requester)
        End If
    End Sub

End Class
