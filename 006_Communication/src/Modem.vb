' Drives a dial-up modem on a serial port as a BaseTransport, using AT commands in command mode
' and a byte FIFO in data mode. Connect opens and prepares the port, dials without waiting, and
' starts a 100 ms Windows Forms timer that polls a small state machine until carrier detect
' reports a connection, a failure reply arrives, or the wait time runs out. The result is reported
' through RaiseTransportEvent. DataReceiveForCommandMode parses modem replies and releases the
' ManualResetEvent that WriteCommandToModem waits on. On connection it is swapped for DataReceive,
' which queues raw bytes for Receive. Disconnect escapes to command mode with "+++", sends ATH,
' and falls back to reopening the port if carrier detect is still held.
Option Strict On

Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.String

Public Class Modem : Inherits BaseTransport

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach ErrorReceived, PinChanged, Disposed
    ''' and the command-mode receive handler as soon as the constructor assigns the port.
    ''' </summary>
    Dim WithEvents m_objSerialComm As System.IO.Ports.SerialPort
    Dim m_objSax As Object
    ''' <summary>
    ''' Reply wait in milliseconds that WriteCommandToModem uses whenever its caller passes a
    ''' timeout of 0.
    ''' </summary>
    Dim m_intCommandTimeout As Integer = 1000

    ''' <summary>
    ''' PinChanged sets this on every carrier-detect change. Each waiter creates a new unsignalled
    ''' instance first, so an earlier change cannot release a later wait.
    ''' </summary>
    Private m_objWaitForModemDCDrop As Threading.ManualResetEvent


    Private m_enumHandshake As Handshake
    Private m_intStopBit As Integer
    Private m_intDataBit As Integer
    Private m_boolRtsEnabled As Boolean
    Private m_boolDtrEnable As Boolean
    Private m_intReceivedBytesThreshold As Integer
    Private m_intCommandWriteTimeout As Integer
    ''' <summary>
    ''' Becomes CONNECTED only in PinChanged, when carrier detect is held on an open port. The sync
    ''' state machine polls it to decide that dialling succeeded.
    ''' </summary>
    Private m_enumModemStatus As Modem_Status = Modem_Status.DISCONNECTED
    ''' <summary>
    ''' Collects every command-mode chunk since it was last cleared. ParseModemAnswer scans the
    ''' whole text, so a reply split across several DataReceived events is still recognised. A
    ''' recognised reply replaces the text with its parse label.
    ''' </summary>
    Private m_strModemResponseForATCommand As String = ""
    ''' <summary>
    ''' Holds only the most recent chunk read in command mode. It is also the ByRef target that
    ''' ParseModemAnswer writes its label into.
    ''' </summary>
    Private m_strModemResponse As String = ""
    Private m_enumModemFramework As ModemFramework = ModemFramework.DOT_NET
    Private m_strConnectToRemoteModemError As String
    ''' <summary>
    ''' Each Tick stops the timer before running ModemSyncProcessManager. The timer only runs again
    ''' if a handler restarts it, so state checks never overlap.
    ''' </summary>
    Private WithEvents m_timerCheckThat2ModemsAreSync As New System.Windows.Forms.Timer
    Private m_boolModemToModemSyncInProcess As Boolean = False
    ''' <summary>
    ''' Set by ParseModemAnswer on ERROR, BUSY, NO DIAL, NO CARRIER or NO ANSWER, and by
    ''' HangupModem. The timer-driven state machine reads it to end the wait.
    ''' </summary>
    Private m_boolAbortModemToModemSyncProcess As Boolean = False
    ''' <summary>
    ''' True for the duration of HangupModem. While set, Send and Receive refuse to run, and the
    ''' command-mode handler parses every chunk even when it has no line feed.
    ''' </summary>
    Private m_boolHangup As Boolean = False
    ''' <summary>
    ''' Millisecond timestamp taken when dialling starts. The state machine subtracts it from the
    ''' current time and compares the result with m_intWaitTimeForEstablishConnection.
    ''' </summary>
    Private m_boolConnectionProcessStartTime As Long
    Private m_objSyncContext As Threading.SynchronizationContext

    Private Const THRESHOLD As Integer = 1
    ''' <summary>
    ''' A VB upper bound of 256 gives 257 bytes. ReadDataFromBufer moves at most this many bytes per
    ''' event.
    ''' </summary>
    Private m_tempBuffe(256) As Byte
    Private m_BytesToRead As Integer
    ''' <summary>
    ''' Last command written, including its CRLF. ParseModemAnswer checks it for ATZ before treating
    ''' an ERROR reply as a failure.
    ''' </summary>
    Private m_strModemCommand As String
    ''' <summary>
    ''' The escape sequence, which WriteCommandToModem writes bare while every other command gets
    ''' CRLF appended.
    ''' </summary>
    Private _PLUS_PLUS_PLUS As String = "+++"
    Private _HANG_UP As String = "ATH"
    Private _ECHO_OFF As String = "ATE0"
    Private _ECHO_ON As String = "ATE1"
    Private _UD As String = "AT#UD"
    Private Const _3_MINUTES As Integer = 180000

    Private Const _MINUTE_AND_HALF As Integer = 90000
    Private Const WAIT_TIME_FOR_CONNECTION_TO_ESTABLISH As Integer = 90000


    ''' <summary>
    ''' Only configures the port and timer; nothing is opened here. PrepareModemForDialing or
    ''' HangupModem opens the port later.
    ''' </summary>
    Public Sub New(ByVal _PortName As String,
                    ByVal _LoggerPath As String,
                    ByVal _BaudRate As Integer,
                    ByVal _HandShake As Handshake)

        m_objSerialComm = New System.IO.Ports.SerialPort
        With m_objSerialComm
            ' A baud rate of 0 selects 115200, so New("COM3", path, 0, Handshake.None) runs at
            ' 115200 while 9600 is kept as given.
            .BaudRate = CInt(IIf(_BaudRate = 0, 115200, _BaudRate))
            .PortName = _PortName
            .Handshake = _HandShake
            .StopBits = StopBits.One
            .DataBits = 8
            .ReceivedBytesThreshold = THRESHOLD
            .WriteTimeout = 500
            .DtrEnable = True
            .RtsEnable = True

        End With

        With m_timerCheckThat2ModemsAreSync
            .Stop()
            .Interval = 100
        End With

        m_strLoggerPath = _LoggerPath
        m_objSyncContext = System.ComponentModel.AsyncOperationManager.SynchronizationContext
        m_strTransporterName = "[Modem],"
    End Sub
    ''' <summary>
    ''' An empty name reports PORT_OPEN whenever the port is open. A non-empty name must equal the
    ''' configured PortName exactly, so "COM1" against "COM2" reads as closed even when COM2 is
    ''' open.
    ''' </summary>
    Default Public Overloads Overrides ReadOnly Property PortStatus(ByVal PortName As String) As Integer
        Get
            Dim status As Port_Status = Port_Status.PORT_CLOSE
            If m_objSerialComm.IsOpen Then
                If PortName <> "" Then

                    If PortName = m_objSerialComm.PortName Then
                        status = Port_Status.PORT_OPEN
                    End If
                Else
                    status = Port_Status.PORT_OPEN
                End If

            End If
            Return CInt(status)
        End Get

    End Property

    ''' <summary>
    ''' Returns the Modem_Status value as an integer, using VB's default enum numbering: CONNECTED
    ''' is 0 and DISCONNECTED is 1.
    ''' </summary>
    Public Overrides ReadOnly Property ConnectionStatus As Integer
        Get
            Return CInt(m_enumModemStatus)
        End Get

    End Property

#Region "Public function for Connect caller"
    ' 1. Open port
    ' 2. Send Reset and then Factory default
    ' 2. Send parameters to modem
    ' 3. Dial
    ' 4. Wait until DCD goes down
    Private Function DialTORemoteModem(ByVal _PortName As String, ByVal _BaudRate As Integer, ByVal _PhoneNumber As String) As Boolean
        ' Success here means only that the dial command was written. The real outcome arrives
        ' later through the timer and RaiseTransportEvent.
        Try
            m_boolModemToModemSyncInProcess = True
            m_boolAbortModemToModemSyncProcess = False
            If PrepareModemForDialing(_PortName, _BaudRate) Then
                DialRemoteModem(_PhoneNumber)
                ' The timer starts only after ATDT is sent, and the start time is stamped right
                ' after. The timeout therefore counts from dialling, not from port preparation.
                m_timerCheckThat2ModemsAreSync.Start()
                m_boolConnectionProcessStartTime = CurrentTimeInMilisecends()
            Else
                m_enumErrorCode = BaseTransport.TransporterErrorsCodes.TE_ModemFailedToInit
                ' A preparation failure is reported through the same event path as a dial failure,
                ' with TE_ModemFailedToInit already stored for the receiver.
                RaiseTransportEvent(0, False, 0, "", Nothing)
                Return False
            End If
            Return True
        Catch ex As Exception
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemGeneralError
            ' The exception text is lower-cased before the search, so "Access Denied" in any case
            ' maps to TE_ModemPortAccessDenied.
            If ex.ToString.ToLower.Contains("access denied") Then
                m_enumErrorCode = TransporterErrorsCodes.TE_ModemPortAccessDenied
            End If
            Log("[ConnectToModem],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

#End Region
#Region "Public functions for Hangup caller"
    ' 1. Try with CloseSerial
    Private Function HangupModem() As Boolean
        ' Allows up to three escape attempts, then up to two ATH attempts. Only an ATH that leaves
        ' carrier detect low returns True. If both ATH attempts fail, the close-and-reopen
        ' fallback runs and the result is still False.
        Dim _numberOfHangupAttempts As Integer = 2
        Dim _setCommandModeRetries As Integer = 3
        Dim _boolSetCommandMode As Boolean = False

        Try
            Log("[HangupModem],[START]", False, False)
            m_boolHangup = True
            ' Discards pending input and output so stale data-mode bytes do not mix with the
            ' replies to "+++" and ATH.
            CleenCommunicationLine()
            ' Switches back to command-mode parsing. Removing the command handler before adding it
            ' keeps it from being attached twice when it is already subscribed.
            RemoveHandler m_objSerialComm.DataReceived, AddressOf DataReceive


            RemoveHandler m_objSerialComm.DataReceived, AddressOf DataReceiveForCommandMode
            AddHandler m_objSerialComm.DataReceived, AddressOf DataReceiveForCommandMode
            If m_boolModemToModemSyncInProcess Then
                ' Raising the abort flag makes the next timer tick of a dial still in progress end
                ' as a failure instead of waiting on.
                m_boolAbortModemToModemSyncProcess = True
            End If

            ' The port may already have been closed, for example by an earlier failed hang-up, and
            ' the escape sequence needs it open.
            If PortStatus("") = Port_Status.PORT_CLOSE Then
                OpenPort("", 0)

            End If

            For i As Integer = 1 To _setCommandModeRetries Step 1
                Log("[HangupModem],[SetModemInCommandMode] ATTEMP NUMBER: " & i.ToString & vbCrLf, False, False)
                _boolSetCommandMode = SetModemInCommandMode()
                Log("[HangupModem],[SetModemInCommandMode] ATTEMP NUMBER: " & i.ToString & ": " & _boolSetCommandMode.ToString & vbCrLf, False, False)

                If _boolSetCommandMode = True Then
                    ' Pushing the counter past the limit ends the For loop early once command mode
                    ' is reached.
                    i = _setCommandModeRetries + 1
                End If
            Next

            If _boolSetCommandMode = True Then
                While _numberOfHangupAttempts <> 0
                    ' Cleared so that the log line on failure shows only the reply to this ATH
                    ' attempt.
                    m_strModemResponse = vbNullString
                    If SendATHCommand() Then
                        m_enumModemStatus = Modem_Status.DISCONNECTED

                        ClosePort()
                        Log("[HangupModem],[OK]", False, False)
                        m_boolHangup = False
                        Return True
                    Else
                        Log("[HangupModem],[Write Hang up Failed->Modem response:]" & m_strModemResponse, True, False)

                    End If
                    _numberOfHangupAttempts -= 1
                End While

                ' Reached only after every ATH attempt failed. The port-close fallback runs only
                ' if carrier is still held.
                If Not DCDSignalHold() Then
                    Log("[HangupModem],[Hang up Failed->Try with closing the port]", True, False)
                    HangupModemByClosingPort()
                End If
            Else
                Log("[HangupModem],[Failed to set modem into command mode]", True, False)
            End If


            m_boolHangup = False

            ' Every path that reaches here failed, including one where the fallback may have
            ' dropped the line.
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemHungupFailed
            Return False
        Catch ex As Exception
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemGeneralError
            m_boolHangup = False
            Log("[HangupModem],[" & ex.ToString & "]", True, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Closing the port drops DTR, which is set to enabled in the constructor. After a 100 ms pause
    ''' the port is reopened and ATH is tried once more; its result is ignored.
    ''' </summary>
    Private Sub HangupModemByClosingPort()
        Try
            ClosePort()
            Threading.Thread.Sleep(100)
            OpenPort("", 0)
            SendATHCommand()
        Catch ex As Exception
            Log("[HangupModemByClosingPort],[" & ex.ToString & "]", True, False)
        End Try


    End Sub

    ''' <summary>
    ''' Empties both buffers, then keeps discarding output until BytesToWrite reaches 0. On a closed
    ''' port this returns at once, because OutputBufferIsEmpty reports True.
    ''' </summary>
    Private Sub CleenCommunicationLine()
        EmptyInputBuffer()
        EmptyOutputBuffer()
        Log("Wait For Line to Get Quiet ", False, False)

        While Not OutputBufferIsEmpty()

            EmptyOutputBuffer()

        End While

        Log("DONE Waiting For Line to Get Quiet ", False, False)

    End Sub
#End Region

#Region "Private function for the send & receive"
    Protected Overrides Function ReceiveData(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean

        Try
            If m_objSerialComm Is Nothing Then
                Return False
            End If
            ' Bytes come from the FIFO filled in data mode. Nothing is dequeued unless the
            ' FIFO holds every requested byte; if a dequeue still fails, False is returned.
            If m_objFifo.Count < NumberOfBytesToRead Then
                Return False
            End If
            ' Data must already hold at least NumberOfBytesToRead elements. A shorter array raises
            ' an exception partway through, and the catch returns False after those bytes have
            ' been dequeued.
            For bytecounter As Integer = 0 To NumberOfBytesToRead - 1
                Data(bytecounter) = CByte(m_objFifo.Dequeue)
            Next

            Return True
        Catch
            Return False
        End Try
    End Function

    Protected Overrides Function SendData(ByVal Data() As Byte) As Boolean
        Try

            ' Discards the driver's pending input and output before each write. Received bytes
            ' already moved into the FIFO are kept.
            EmptyPortBuffers()
            ' A write blocked longer than the constructor's 500 ms WriteTimeout throws, and the
            ' method returns False.
            m_objSerialComm.Write(Data, 0, Data.Length)
            Return True
        Catch ex As Exception
            Log("[SendData],[" & ex.ToString & "]", True, False)
            Return False
        End Try
    End Function
#End Region

#Region "Private functions for sending commands to Modem"

    Private Function SetModemInCommandMode() As Boolean


        ' Handshake stays None after this, including when the port is later reopened with these
        ' settings.
        m_objSerialComm.Handshake = System.IO.Ports.Handshake.None

        ' Allows 10 s for a reply to "+++". The result of the bare "AT" sent a second later is not
        ' checked.
        If WriteCommandToModem(_PLUS_PLUS_PLUS, 10000, True) Then
            ' A pause of 1 s after the escape sequence comes before the next command.
            System.Threading.Thread.Sleep(1000)
            WriteCommandToModem("AT", 0, True)
            Return True
        Else
            Return False
        End If

    End Function

    Private Function SendATHCommand() As Boolean
        Try

            If WriteCommandToModem(_HANG_UP, 10000, True) Then
                ' Waits up to 3 s for a carrier-detect change. Then the pin state is read, so the
                ' result reflects the line and not whether the wait timed out.
                WaitForModemToHangedUp()
                Return DCDSignalHold()
            Else
                Log("[SendATHCommand],[Failed writing ATH], modem response:" & m_strModemResponse, True, False)
                Return False
            End If
        Catch ex As Exception
            Log("[SendATHCommand],[" & ex.ToString & "]", True, False)
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Returns True when carrier detect is not held, meaning the line has dropped.
    ''' </summary>
    Private Function DCDSignalHold() As Boolean
        If m_objSerialComm.CDHolding Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub WaitForModemToHangedUp()

        ' Created before the wait, so only a carrier-detect change after ATH was acknowledged can
        ' end the wait early.
        m_objWaitForModemDCDrop = New Threading.ManualResetEvent(False)


        m_objWaitForModemDCDrop.WaitOne(3000, False)

    End Sub

    Private Function ResetModem() As Boolean
        ' The reset string comes from the modem's WMI entry for this port. If no entry matches, an
        ' empty string is sent, which goes out as a bare CRLF.
        Dim strResetCommand As String = QuerySystemForModemCommand("Reset")
        Return WriteCommandToModem(strResetCommand, 0, True)

    End Function

    Private Function Send_ECHO_OFF_CommandToModem() As Boolean
        Return WriteCommandToModem(_ECHO_OFF, 0, True)

    End Function

    ''' <summary>
    ''' Any exception while building or sending the init string counts as failure.
    ''' </summary>
    Private Function InitiateModem() As Boolean
        Try
            Dim strInitiateCommandString As String = CreateModemInitiateCommands()

            ' The init string is sent and its reply awaited before the next command.
            Return WriteCommandToModem(strInitiateCommandString, 0, True)

        Catch ex As Exception
            Return False


        End Try
    End Function

    Private Sub DialRemoteModem(ByVal PhoneNumber As String)
        ' No reply is awaited. The CONNECT or failure reply is handled by
        ' DataReceiveForCommandMode and the timer instead.
        WriteCommandToModem("ATDT" & PhoneNumber, 0, False)
    End Sub

    Private Sub WaitForConnectionToEstablishedWithRemoteModem()

        ' Waits up to 90 s for any carrier-detect change. On timeout only the error text is
        ' recorded, and no status changes.
        m_objWaitForModemDCDrop = New Threading.ManualResetEvent(False)

        If Not m_objWaitForModemDCDrop.WaitOne(_MINUTE_AND_HALF, False) Then
            m_strConnectToRemoteModemError = "Wait For Remote Modem timed out"
        End If

    End Sub

    ''' <summary>
    ''' Both parameters are ignored; the port reopens with whatever PortName and BaudRate are
    ''' currently set. Exceptions map to error codes: IOException becomes TE_ComPortNotExist and
    ''' InvalidOperationException becomes TE_ComPortAlreadyOpen.
    ''' </summary>
    Protected Overrides Function OpenPort(Optional ByVal PortName As String = "", Optional ByVal BaudRate As Integer = Nothing) As Boolean

        If m_objSerialComm Is Nothing Then
            Return False
        End If

        Try

            Log("[OpenPort],[Port State:" & m_objSerialComm.IsOpen.ToString & ", Port Name:" & m_objSerialComm.PortName & "]", False, False)
            If m_objSerialComm.IsOpen = True Then
                ' An open port is closed first, so this always ends with a fresh Open of the
                ' current settings.
                m_objSerialComm.Close()
            End If


            Log("[OpenPort],[Port Baud rate:" & CStr(m_objSerialComm.BaudRate) & "]", False, False)
            m_objSerialComm.Open()


            Return True
        Catch ex As System.IO.IOException
            m_enumErrorCode = TransporterErrorsCodes.TE_ComPortNotExist
            Log("[OpenPort],[" & ex.ToString & "]", True, False)
            Return False
        Catch ex As System.InvalidOperationException
            m_enumErrorCode = TransporterErrorsCodes.TE_ComPortAlreadyOpen
            Log("[OpenPort],[" & ex.ToString & "]", True, False)
            Return False
        Catch ex As System.Exception
            m_enumErrorCode = TransporterErrorsCodes.TE_General
            Log("[OpenPort],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

    Public Overrides Sub ClosePort()
        Try
            ' PortStatus("") is PORT_OPEN whenever the port is open, so the close only runs when
            ' there is something to close.
            If Me.PortStatus("") = Port_Status.PORT_OPEN Then
                m_objSerialComm.Close()

            End If
        Catch ex As Exception
            Log("[ClosePort],[" & ex.ToString & "]", True, False)
        End Try

    End Sub

    Protected Overrides Sub EmptyPortBuffers()
        m_objSerialComm.DiscardInBuffer()
        m_objSerialComm.DiscardOutBuffer()

    End Sub

#End Region
#Region "Private functions for the send & receive caller"

    ''' <summary>
    ''' Counts only bytes already moved into the FIFO by DataReceive, not bytes still waiting in the
    ''' driver.
    ''' </summary>
    Protected Overrides Function ReceiveExpectedByteComplete(ByVal ExpectedNumberOfByte As Integer) As Boolean
        ' This counts bytes already moved into the FIFO.
        Dim BytesCounter As Integer = m_objFifo.Count
        If BytesCounter < ExpectedNumberOfByte Then
            Return False
        Else
            Return True
        End If

    End Function

    Private Function PrepareModemForDialing(ByVal _PortName As String, ByVal _BaudRate As Integer) As Boolean
        Try

            Dim boolResult As Boolean = True
            Dim responseFromModem As Boolean = False

            If m_objSerialComm.IsOpen = True Then
                ' The port must be closed before PortName can change, because SerialPort rejects
                ' that change while open.
                ClosePort()
            End If

            m_objSerialComm.PortName = _PortName
            m_objSerialComm.BaudRate = _BaudRate

            If Not OpenPort() Then
                Return False
            End If
            m_strModemResponseForATCommand = ""

            ' Gives the modem 1.2 s after opening before the first command is sent.
            Threading.Thread.Sleep(1200)
            m_strModemResponseForATCommand = ""

            boolResult = ResetModem()
            ' The accumulator is cleared after each step so the next command's reply is parsed
            ' alone.
            m_strModemResponseForATCommand = ""

            boolResult = InitiateModem()
            m_strModemResponseForATCommand = ""

            boolResult = Send_ECHO_OFF_CommandToModem()
            Threading.Thread.Sleep(1000)
            m_strModemResponseForATCommand = ""
            ' ResetModem and InitiateModem each overwrite boolResult, so only the echo-off reply
            ' decides the result.
            Return boolResult

        Catch ex As Exception
            Log("[PrepareModemForDialing],[" & ex.ToString & "]", True, False)
            Return False
        End Try
    End Function

#End Region
#Region "Private Functions Part 4 - Send AT Command to modem and query System Info"
    ''' <summary>
    ''' Sends one command and, by default, blocks until DataReceiveForCommandMode recognises a reply
    ''' or the wait ends. With the arguments ("ATH", 10000) it waits up to 10 s; with ("ATZ", 0) it
    ''' waits m_intCommandTimeout, which is 1000 ms. When no reply is awaited it returns True once
    ''' the write succeeds.
    ''' </summary>
    Private Function WriteCommandToModem(ByVal Command As String, Optional ByVal WaitTimeoutForResponse As Integer = 0, Optional ByVal _WaitForResponse As Boolean = True) As Boolean
        Dim ManualResetEventResult As Boolean = False

        Try

            Dim WaitTimeForModemAnswer As Integer = m_intCommandTimeout
            m_strModemCommand = Command
            ' "+++" must go out with no line terminator; every other command gets CRLF.
            If m_strModemCommand <> _PLUS_PLUS_PLUS Then
                m_strModemCommand &= vbCrLf
            End If
            If WaitTimeoutForResponse <> 0 Then
                WaitTimeForModemAnswer = WaitTimeoutForResponse
            End If

            Log("[WriteCommandToModem],[Command:" & Command & ", WaitTimeForModemAnswer:" & CStr(WaitTimeForModemAnswer) & ",_WaitForResponse:" & _WaitForResponse.ToString & "]", False, False)
            If Me.m_objManualResetEvent IsNot Nothing Then Me.m_objManualResetEvent.Close()
            ' The event is replaced before the write, so a reply arriving immediately afterwards
            ' sets the event this call waits on.
            Me.m_objManualResetEvent = New System.Threading.ManualResetEvent(False)

            m_objSerialComm.Write(m_strModemCommand)

            If _WaitForResponse Then
                ' Only a reply that ParseModemAnswer recognises sets the event. Other text, or a
                ' timeout, leads to False.
                ManualResetEventResult = Me.m_objManualResetEvent.WaitOne(WaitTimeForModemAnswer, False)
                If Not ManualResetEventResult Then
                    Log("[WriteCommandToModem],[" & Command & " Timed out]", True, False)

                    If Me.m_objManualResetEvent IsNot Nothing Then
                        Me.m_objManualResetEvent.Close()
                    End If

                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            Log("[WriteCommandToModem],[" & ex.ToString & "]", True, False)
            Return False
        End Try
    End Function

    Private Function QuerySystemForModemCommand(ByVal CommandString As String) As String
        Try
            ' Reads the Windows modem entries through WMI. CommandString names a property of
            ' Win32_POTSModem, such as "Reset" or "FlowControlHard".
            Using objQueryForModemInfoSearch As New System.Management.ManagementObjectSearcher("Select * From Win32_POTSModem")
            Using objQueryForModemInfoCollection As Management.ManagementObjectCollection = objQueryForModemInfoSearch.Get
            If objQueryForModemInfoCollection.Count <= 0 Then
                Return ("")

            End If
            For Each objModem As Management.ManagementObject In objQueryForModemInfoCollection
                ' AttachedTo must equal the port name exactly, including case. Only the first
                ' matching modem is used, and a null property yields an empty string.
                If String.Compare(m_objSerialComm.PortName, objModem("AttachedTo").ToString) = 0 Then
                    If objModem.Item(CommandString) Is Nothing Then
                        Return ("")
                    Else
                        Return objModem.Item(CommandString).ToString
                    End If
                End If
            Next
            Return ("")
            End Using
            End Using

        Catch ex As Exception
            Log("[QuerySystemForModemCommand],[" & ex.ToString & "]", True, False)
            Return ("")

        End Try


    End Function

    Private Function CreateModemInitiateCommands() As String
        Dim LtsCommands As New List(Of String)
        ' "AT" prefixes only the first piece, and the other four strings are appended directly. If
        ' every query returns empty, the result is plain "AT".
        LtsCommands.Add("AT" & QuerySystemForModemCommand("FlowControlHard"))
        LtsCommands.Add(QuerySystemForModemCommand("ErrorControlOn"))
        LtsCommands.Add(QuerySystemForModemCommand("CompressionOn"))
        LtsCommands.Add(QuerySystemForModemCommand("SpeakerModeDial"))
        LtsCommands.Add(QuerySystemForModemCommand("SpeakerVolumeHigh"))
        Dim returnString As String = ""
        For Each i As String In LtsCommands
            returnString &= i

        Next
        Return returnString

    End Function
    ' Get the next Higher BaudRate from the standard baud rates.
    Private Function GetNextHighBaudRate(ByVal InputBaudRate As Long) As Long

        Dim BaudRate As Long = InputBaudRate
        Dim StandardBaudRates() As Long = {110, 300, 600, 1200, 2400, 4800, 9600, 19200, 38400, 56000, 115200}
        Dim LoopCounter As Long = 0
        ' Any rate of 115200 or above is capped at 115200.
        If InputBaudRate >= 115200 Then
            BaudRate = 115200
            Return BaudRate
        Else
            For LoopCounter = 0 To StandardBaudRates.Length - 1
                ' Keeps the entry after the last standard rate that is below the input. For 9600
                ' the last rate below it is 4800, so 9600 is returned unchanged. For 56001 the
                ' result is 115200. The last index is never passed, because the input is below
                ' 115200 here.
                If InputBaudRate > StandardBaudRates(CInt(LoopCounter)) Then BaudRate = StandardBaudRates(CInt(LoopCounter + 1))
            Next
            Return BaudRate
        End If


    End Function

    Private Sub AdjustPortBaudRateToModemSyncBaudRate()
        Dim LocalStransporterName As String = System.Reflection.MethodInfo.GetCurrentMethod.Name
        Dim CounterForStringStart As Integer = 0
        Dim CounterForStringEnd As Integer = 0
        Dim connectDigits As String = ""

        Dim ConnectBaudRate As Long = 9600
        ' m_strModemResponse holds only the latest chunk, so this method does nothing unless
        ' "CONNECT " arrived in that chunk.
        CounterForStringStart = InStr(m_strModemResponse, "CONNECT ")

        Try
            If CounterForStringStart > 0 Then
                Dim LoopCounter As Integer = 0
                ' Splitting on CR examines each reply line separately. The first line with both
                ' "CONNECT " and "/" decides the rate, and the method then exits.
                Dim Commands() As String = m_strModemResponse.Split(CChar(vbCr))
                For LoopCounter = 0 To Commands.Length - 1
                    CounterForStringStart = InStr(Commands(LoopCounter), "CONNECT ")
                    CounterForStringEnd = InStr(Commands(LoopCounter), "/")
                    If CounterForStringEnd = -1 Then CounterForStringEnd = InStr(Commands(LoopCounter), vbCrLf)

                    If CounterForStringStart > 0 And CounterForStringEnd > 0 Then
                        Dim baudRateNote As String = "Connect Baud rate: "

                        ' Every digit from "CONNECT " up to the "/" is collected.
                        ' Example: "CONNECT 28800/ARQ" yields 28800, which is raised to 38400.
                        For i As Integer = CounterForStringStart To CounterForStringEnd - 1
                            If IsNumeric(Mid(Commands(LoopCounter), i, 1)) Then
                                connectDigits &= Mid(Commands(LoopCounter), i, 1)
                            End If
                        Next

                        baudRateNote &= connectDigits & vbCrLf
                        ' Only the digits collected from the line are converted. If the span
                        ' between the two markers held none, CLng fails and the catch logs it,
                        ' leaving the baud rate unchanged.
                        ConnectBaudRate = GetNextHighBaudRate(CLng(connectDigits))
                        baudRateNote = "Set the Baud Rate to: " & ConnectBaudRate.ToString & vbCrLf
                        ' Changing BaudRate on an open SerialPort applies at once, so the
                        ' data-mode traffic that follows uses the new rate.
                        m_objSerialComm.BaudRate = CInt(ConnectBaudRate)
                        baudRateNote = "Baud rate changed to " & CStr(m_objSerialComm.BaudRate) & vbCrLf
                        ' Connect SJ/62 SJ/V42B
                        Exit Sub
                    End If
                Next
            End If

        Catch ex As Exception
            Log("[AdjustPortBaudRateToModemSyncBaudRate],[" & ex.ToString & "]", True, False)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True for any recognised final reply and sets return_str to a label. An OK reply
    ''' leaves return_str unchanged. The checks run in order, so a buffer with both "OK" and "BUSY"
    ''' counts as OK. Failure replies store an error code and raise the abort flag.
    ''' </summary>
    Private Function ParseModemAnswer(ByVal ModemAnswer As String, ByRef return_str As String) As Boolean

        Dim result As Integer = 0

        result = 0
        ParseModemAnswer = False
        If InStr(ModemAnswer, "OK") > 0 Then

            ParseModemAnswer = True
        ElseIf InStr(ModemAnswer, "ERROR") > 0 Then
            ' When the last command contained ATZ, an ERROR reply matches nothing. It returns
            ' False, so the writer waits out its timeout instead of failing the sync process.
            If Not m_strModemCommand.ToUpper.Contains("ATZ") Then
                return_str = "ERROR"
                m_enumErrorCode = TransporterErrorsCodes.TE_ModemGeneralError
                m_boolAbortModemToModemSyncProcess = True
                ParseModemAnswer = True

            End If

        ElseIf InStr(ModemAnswer, "BUSY") > 0 Then
            return_str = "BUSY"
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemConnectionFailedDueToBusy

            m_boolAbortModemToModemSyncProcess = True
            ParseModemAnswer = True
        ElseIf InStr(ModemAnswer, "NO DIAL") > 0 Then
            return_str = "NO DIAL TONE"
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemConnectionFailedDueToNoDialTone
            m_boolAbortModemToModemSyncProcess = True
            ParseModemAnswer = True

        ElseIf InStr(ModemAnswer, "NO CARRIER") > 0 Then
            return_str = "NO CARRIER"
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemConnectionFailedDueToNoCarriar

            m_boolAbortModemToModemSyncProcess = True

            ParseModemAnswer = True
        ElseIf InStr(ModemAnswer, "NO ANSWER") > 0 Then

            return_str = "NO ANSWER"
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemConnectionFailedDueToNoAnswer
            m_boolAbortModemToModemSyncProcess = True
            ParseModemAnswer = True
        ElseIf InStr(ModemAnswer, "CONNECT") > 0 Then
            return_str = "CONNECT"
            ParseModemAnswer = True

        Else
            ParseModemAnswer = False
        End If

    End Function

    ''' <summary>
    ''' While BreakState is set, ConnectionStateReadyToUse reports False, which blocks Send and
    ''' Receive. Exceptions are swallowed.
    ''' </summary>
    Private Sub BreakConnection()
        Try
            m_objSerialComm.BreakState = True
        Catch ex As Exception


        End Try
    End Sub

#End Region

#Region "Modem_To_Modem Connection State Machine"

    ''' <summary>
    ''' All three conditions are required: no hang-up in progress, status CONNECTED, and no break
    ''' condition on the line.
    ''' </summary>
    Private Function ConnectionStateReadyToUse() As Boolean
        If m_boolHangup Then
            Return False
        ElseIf m_enumModemStatus = Modem_Status.CONNECTED Then
            If m_objSerialComm.BreakState Then
                Return False
            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

    ' check that modem is connected. 
    Private Sub ModemSyncProcessManager()

        Log("[ModemSyncProcessManager],[Check IF modem connected]", False, False)
        ' There are three outcomes. A connection set by PinChanged succeeds, a raised abort flag
        ' fails, and otherwise the time limit is checked again.
        If m_enumModemStatus = Modem_Status.CONNECTED Then
            ModemConnectionSyncProcessSucceed()

        Else
            If Not m_boolAbortModemToModemSyncProcess Then
                ModemConnectionSyncInProcess()

            Else
                ModemConnectionSyncProcessFailed()
            End If
        End If
    End Sub

    Private Sub ModemConnectionSyncProcessSucceed()
        m_boolModemToModemSyncInProcess = False
        Log("[ModemConnectedStateHandler],[modem is connected,remove the handler and raise event]", False, False)
        ' From here on, incoming bytes go into the FIFO instead of being parsed as modem replies.
        RemoveHandler m_objSerialComm.DataReceived, AddressOf DataReceiveForCommandMode
        AddHandler m_objSerialComm.DataReceived, AddressOf DataReceive

        'remove event listener and add connected
        RaiseTransportEvent(0, True, 0, "", Nothing)

    End Sub


    Private Sub ModemConnectionSyncInProcess()
        ' check that connect process did not pass the wait time limit
        If (CurrentTimeInMilisecends() - m_boolConnectionProcessStartTime) < m_intWaitTimeForEstablishConnection Then
            ' The flag is read again because the serial DataReceived handler, which runs on
            ' another thread, can set it after the manager's check.
            If Not m_boolAbortModemToModemSyncProcess Then
                Log("[ModemConnectionSyncInProcess],[m_boolAbortModemToModemSyncProcess = False , restart timer]", False, False)
                m_timerCheckThat2ModemsAreSync.Start()
            Else
                Log("[ModemConnectionSyncInProcess],[Raise event on failure on the connect]", False, False)
                If m_enumErrorCode = TransporterErrorsCodes.TE_None Then m_enumErrorCode = TransporterErrorsCodes.TE_ConnectionAbortedByUser
                RaiseTransportEvent(0, False, 0, "", Nothing)
            End If

        Else
            ' With the default limit of 90000 ms, a dial that has not connected after 90 s ends
            ' here, with error code TE_ModemConnectionFailedDueToTimeout.
            Log("[ModemConnectionSyncInProcess],[Raise event on failure DUE TO TIME OUT!!!!]", False, False)
            m_boolModemToModemSyncInProcess = False
            m_enumErrorCode = TransporterErrorsCodes.TE_ModemConnectionFailedDueToTimeout
            RaiseTransportEvent(0, False, 0, "Timeout", Nothing)

        End If

    End Sub

    Private Sub ModemConnectionSyncProcessFailed()
        ' Failure is raised only once the accumulator holds a parsed reply, such as "BUSY", rather
        ' than being empty or still showing the dial echo. Otherwise polling continues. Example:
        ' the reply "BUSY" after ATDT sets the abort flag and leaves "BUSY" here, so the next tick
        ' raises the failure event.
        If m_strModemResponseForATCommand <> "" And Not m_strModemResponseForATCommand.Contains("ATDT") Then
            m_boolModemToModemSyncInProcess = False

            Log("[ModemSyncProcessManager],[Raise event on failure on the connect]", False, False)
            RaiseTransportEvent(0, False, 0, "", Nothing)
        Else
            m_timerCheckThat2ModemsAreSync.Start()
        End If
    End Sub

    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the thread's message loop, so the state machine runs
    ''' there and not on the serial event thread.
    ''' </summary>
    Private Sub m_timerCheckThat2ModemsAreSync_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_timerCheckThat2ModemsAreSync.Tick
        ' Optional: To stop the timer

        m_timerCheckThat2ModemsAreSync.Stop()
        ModemSyncProcessManager()
    End Sub


#End Region

#Region "Serial Events Handler"


    Private Sub ReadDataFromBufer()

        ' The snapshot of BytesToRead is capped to the buffer size, and Read returns the count
        ' actually copied, which is then enqueued.
        m_BytesToRead = m_objSerialComm.BytesToRead

        If m_BytesToRead <> 0 Then
            If m_BytesToRead > m_tempBuffe.Length Then
                m_BytesToRead = m_tempBuffe.Length

            End If

            m_BytesToRead = m_objSerialComm.Read(m_tempBuffe, 0, m_BytesToRead)
            For i As Integer = 0 To m_BytesToRead - 1
                m_objFifo.Enqueue(m_tempBuffe(i))
            Next

        End If

    End Sub

#End Region

#Region "Access from the user controller"

    'PortName Example = "COM1"
    Public Overrides Function Connect(Optional ByVal _WaitTimeForEstablishConnection As Integer = WAIT_TIME_FOR_CONNECTION_TO_ESTABLISH,
                                      Optional ByVal _PortName As String = "COM1",
                                      Optional ByVal _BaudRate As Integer = 9600,
                                      Optional ByVal _HandShake As System.IO.Ports.Handshake = Handshake.None,
                                      Optional ByVal _PhoneNumber As String = "",
                                      Optional ByVal _IChipSerialNumber As String = "",
                                      Optional ByVal _TCPClientReceiveBufferSize As Integer = 1024,
                                      Optional ByVal _InternetAccountName As String = "",
                                      Optional ByVal _InternetAccountPassword As String = "",
                                      Optional ByVal _ServerURL As String = "",
                                      Optional ByVal _ServerAccessPortNumber As Integer = -1) As Boolean


        Try

            ' Stored for ModemConnectionSyncInProcess, which compares elapsed time since dialling
            ' against it.
            m_intWaitTimeForEstablishConnection = _WaitTimeForEstablishConnection

            StartLog(_PortName, _BaudRate, "", 0, _PhoneNumber)
            ' Cleared so a flag left by an interrupted hang-up does not block the new connection.
            m_boolHangup = False


            Return DialTORemoteModem(_PortName, _BaudRate, _PhoneNumber)
        Catch ex As Exception
            Log("[DialTORemoteModem],[" & ex.ToString & "]", True, False)
            Return False
        End Try

    End Function

    Public Overrides Function Disconnect() As Boolean
        Dim boolHangupResult As Boolean = HangupModem()
        ' Reports the hang-up result through the transport event, passing 1 where the connect path
        ' passes 0.
        RaiseTransportEvent(1, boolHangupResult, 0, "", Nothing)
        Return boolHangupResult
    End Function

    Public Overrides Function Receive(ByRef Data() As Byte, ByVal NumberOfBytesToRead As Integer) As Boolean
        ' A call made while not connected, while hanging up, or during a break returns False
        ' without touching the FIFO.
        If Not ConnectionStateReadyToUse() Then
            Return False
        Else
            Return ReceiveData(Data, NumberOfBytesToRead)
        End If

    End Function

    Public Overrides Function Send(ByVal Data() As Byte) As Boolean
        If Not ConnectionStateReadyToUse() Then
            Return False
        Else
            Return SendData(Data)
        End If

    End Function

    ''' <summary>
    ''' Reports only whether the FIFO already holds MessageSize bytes; no bytes are consumed.
    ''' </summary>
    Public Overrides Function DoneReceiveMessage(ByVal MessageSize As Integer) As Boolean
        Return ReceiveExpectedByteComplete(MessageSize)

    End Function

    ''' <summary>
    ''' Reports FIFO bytes, not driver bytes, and reports 0 while the port is closed.
    ''' </summary>
    Public Overrides Function BytesToRead() As Integer
        If m_objSerialComm.IsOpen = False Then
            Return 0
        ElseIf m_objSerialComm Is Nothing Then
            Return 0
        Else
            Return m_objFifo.Count
        End If

    End Function

    ''' <summary>
    ''' A closed port counts as empty, which lets CleenCommunicationLine finish.
    ''' </summary>
    Public Overrides Function OutputBufferIsEmpty() As Boolean
        If m_objSerialComm.IsOpen = False Then
            Return True
        Else
            If m_objSerialComm.BytesToWrite > 0 Then
                Return False
            Else
                Return True
            End If
        End If

    End Function

    Public Overrides Sub EmptyInputBuffer()
        Try
            If m_objSerialComm.IsOpen = False Then
                Exit Sub
            End If
            If m_objSerialComm Is Nothing Then
                Exit Sub
            End If

            ' Clearing both the FIFO and the driver buffer drops data-mode bytes already queued as
            ' well as unread ones. A closed port is left alone.
            m_objFifo.Clear()
            m_objSerialComm.DiscardInBuffer()
        Catch ex As Exception
            Log("At: EmptyInputBuffer" & vbCrLf & ex.ToString, True, False)
        End Try

    End Sub

    Public Overrides Sub EmptyOutputBuffer()
        Try
            ' No open check is made here, so a call on a closed port throws inside
            ' DiscardOutBuffer and only the log records it.
            m_objSerialComm.DiscardOutBuffer()
        Catch ex As Exception
            Log("At: EmptyOutputBuffer" & vbCrLf & ex.ToString, True, False)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Runs on the serial port's event thread. It reads all available text and appends it to the
    ''' accumulator. It parses when a line feed arrives, or on every chunk during hang-up, and a
    ''' recognised reply releases the waiting WriteCommandToModem.
    ''' </summary>
    Private Sub DataReceiveForCommandMode(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles m_objSerialComm.DataReceived
        Dim strCommandInput As String = ""
        Try

            m_strModemResponse = m_objSerialComm.ReadExisting

            m_strModemResponseForATCommand &= m_strModemResponse
            Log("[DataReceived],[ModemResponse:" & m_strModemResponse & "]", False, False)

            ' Parsing waits for a line feed because modem replies end with CRLF, so a partial
            ' reply such as "BU" is not matched too early.
            If m_strModemResponse.Contains(vbLf) Or m_boolHangup Then
                If ParseModemAnswer(m_strModemResponseForATCommand, m_strModemResponse) Then
                    ' After a match the accumulator holds just the label, or the last chunk for
                    ' OK. ModemConnectionSyncProcessFailed later reads that value.
                    m_strModemResponseForATCommand = m_strModemResponse
                    If m_objManualResetEvent IsNot Nothing Then m_objManualResetEvent.Set()
                End If
            End If

        Catch ex As Exception
            Log("[DataReceived],[Error receive:" & e.EventType.ToString & "]", True, False)
        End Try
    End Sub

    ''' <summary>
    ''' Attached only after the connection succeeds. It does no parsing, so a "NO CARRIER" in data
    ''' mode is queued as bytes.
    ''' </summary>
    Private Sub DataReceive(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs)

        Try
            ReadDataFromBufer()

        Catch ex As Exception
            Log("[DataReceived],[Error receive:" & e.EventType.ToString & "]", True, False)
        End Try
    End Sub

    Private Sub Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_objSerialComm.Disposed
    End Sub

    Private Sub ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) Handles m_objSerialComm.ErrorReceived
        Log("[ErrorReceived],[Error receive:" & e.EventType.ToString & "]", True, False)

    End Sub
    ''' <summary>
    ''' Only carrier-detect changes are acted on; CTS and DSR changes are logged and ignored.
    ''' </summary>
    Private Sub PinChanged(ByVal sender As Object, ByVal e As System.IO.Ports.SerialPinChangedEventArgs) Handles m_objSerialComm.PinChanged
        Log("[PinChanged],[Event receive:" & e.EventType.ToString & "]", False, False)
        Select Case e.EventType
                ' handshake = DSR, DTR, CTS or RTS and it changed to on or off 
            Case SerialPinChange.CDChanged
                If m_objWaitForModemDCDrop IsNot Nothing Then
                    ' Releases whichever wait is active, whether in WaitForModemToHangedUp or
                    ' WaitForConnectionToEstablishedWithRemoteModem, on any carrier change.
                    m_objWaitForModemDCDrop.Set()

                End If
                If Not m_objSerialComm.IsOpen Then
                    m_enumModemStatus = Modem_Status.DISCONNECTED
                Else
                    If m_objSerialComm.IsOpen Then
                        If m_objSerialComm.CDHolding Then
                            Log("[PinChanged],[m_objSerialComm.CDHolding=TRUE]", False, False)
                            m_enumModemStatus = Modem_Status.CONNECTED
                            ' The baud rate is adjusted from the CONNECT reply only if that reply
                            ' is in the most recent command-mode chunk.
                            AdjustPortBaudRateToModemSyncBaudRate()

                            ' Gives the accumulator a non-empty value without "ATDT", alongside
                            ' the CONNECTED status the next timer tick checks first.
                            m_strModemResponseForATCommand = "Connection Succeeded"
                        Else
                            Log("[PinChanged],[m_objSerialComm.CDHolding=FALSE]", False, False)
                            ' Only a CONNECTED status is downgraded, so a carrier drop during
                            ' dialling leaves the status as it was.
                            If m_enumModemStatus = Modem_Status.CONNECTED Then m_enumModemStatus = Modem_Status.DISCONNECTED
                        End If
                    Else
                        Log("[PinChanged],[m_objSerialComm.CDHolding=FALSE]", False, False)
                        If m_enumModemStatus = Modem_Status.CONNECTED Then m_enumModemStatus = Modem_Status.DISCONNECTED
                    End If

                End If

            Case SerialPinChange.CtsChanged

            Case SerialPinChange.DsrChanged

        End Select
    End Sub


    Enum ModemFramework
        DOT_NET
        SAX
    End Enum
    ''' <summary>
    ''' VB numbers these from 0, so ConnectionStatus reports CONNECTED as 0 and DISCONNECTED as 1.
    ''' </summary>
    Enum Modem_Status
        CONNECTED
        DISCONNECTED

    End Enum
End Class
