' Serializes reads from a controller through a late-bound protocol object and turns the protocol's
' byte-count events into progress-bar events on an event manager. Each public read method holds
' one shared lock for its whole run, calls the protocol, logs failures and clears the in-process
' flag before returning; GetCommandSize and ReadHistoryMessage also set that flag while they work
' and skip the request in demo mode. Event-manager events set flags that make later reads stop
' early: an abort request, a disconnect request that persists until ResumeCommunication, and a
' freeze that mutes progress updates until resumed. Block-splitting helpers divide a message into
' protocol-sized blocks of whole records, and the per-block byte counts they store serve as the
' progress reference for incoming bytes.
Imports System.Threading
Imports DalnoMex
Imports VelvonoNetProtocol

Public Class MessageAssembly
    Implements IDisposable

    ''' <summary>
    ''' Largest bytes per protocol block; the constructor stores 256 as 255, and
    ''' CalculateBlockSizeAndByteToRead uses it to bound record length and records per block.
    ''' </summary>
    Private m_intProtocolBlockSize As Integer
    Private m_intCalculatedBlockSize As Integer
    Private m_intNofMessageBlocks As Integer
    Private m_intNofRecordsInBlock As Integer
    Private m_intMessageSize As Integer
    Private m_intRecordLength As Integer
    ''' <summary>
    ''' Expected bytes per block from the last block calculation, or one entry holding the total in
    ''' ReadHistoryMessage; the entry at _CurrentBlock is the reference value for progress in
    ''' ReceiveDataFromProtocol.
    ''' </summary>
    Private m_intArrayBytesToRead() As Integer
    Private _EventsFireIntervals As Integer
    Private _ProtocolObj As Object
    Private _Offset As Integer
    Private _EventManager As clsEventsManager
    Private _AbortTableRead As Boolean = False
    ''' <summary>
    ''' One flag per block, True only for the final block, marking that no further block follows.
    ''' </summary>
    Private _EndOfDataToSendIndicator() As Boolean
    Private _CurrentBlock As Integer = 0
    Private m_intTotalTablesBytes As Integer
    ''' <summary>
    ''' Running byte sums per block, built at the end of CalculateBlockSizeAndByteToRead.
    ''' </summary>
    Private _ReceivedByteAccumulator() As Integer
    Private m_boolRequestToDisconnect As Boolean = False

    '4.2.20    Quest for simultaneous Read/Write
    Private m_boolReadWriteOpInProcess As Boolean = False 'Semaphor for disconnect action
    ''' <summary>
    ''' A WinForms timer, so Tick runs on the UI thread; the constructor leaves it stopped, and
    ''' AbortTableReadDueToDisconnectRequest acts only while it is disabled.
    ''' </summary>
    Private WithEvents m_timerWaitForReadWriteOpProcessToFinish As New System.Windows.Forms.Timer
    Private m_longStartTime As Long
    Private m_boolDemoMode As Boolean
    Private m_objSimulator As New clsCommunicationSimulator
    ''' <summary>
    ''' While True, ReceiveDataFromProtocol drops byte-count events, so no progress is reported; set
    ''' and cleared by event-manager events.
    ''' </summary>
    Private m_boolFreezeRNPBytesReceiveEventHandler As Boolean = False
    '----------------------------------------------------End

    Public Event ReadWritePrecessStoped() 'Rev 2.45 Quest for simultaneos read/write

    ''' <summary>
    ''' Cumulative count across DB reads, declared Long; reset to zero by GetNumberOfRecoredsInBlock
    ''' and sent as the progress value by ReadDBMessage.
    ''' </summary>
    Private m_intDBTableReceivedByte As Long
    ''' <summary>
    ''' When True, ReceiveDataFromProtocol ignores byte events; GetCommandSize and
    ''' ReadHistoryMessage clear it.
    ''' </summary>
    Private m_boolIsReadAlarm As Boolean

    ''' <summary>
    ''' Chooses whether ProgressBarUpdater adds each reported count to m_intBytesReceived or
    ''' replaces it.
    ''' </summary>
    Private m_boolAccumulateByte As Boolean
    Private m_intBytesReceived As Integer
    ''' <summary>
    ''' Holds the protocol status from the last failed ReadMainScreen; a successful read does not
    ''' reset it.
    ''' </summary>
    Private m_enumProtocolError As ProtocolError = ProtocolError.NackNoError
    ''' <summary>
    ''' One list instance is reused for every calculation and returned as is by GetBlocksData, so a
    ''' later calculation clears and refills a list a caller may still hold.
    ''' </summary>
    Private m_listObjBlockAttribute As New List(Of CommunicationBlockAttribute)
    Private m_structBlockAttribute As CommunicationBlockAttribute

    ''' <summary>
    ''' Index sent as the first element of the progress message to pick which bar to update.
    ''' </summary>
    Private Const PROGRESS_BAR_1 As Integer = 0
    Private Const PROGRESS_BAR_2 As Integer = 1

    ''' <summary>
    ''' Milliseconds TimerExpire allows after a disconnect request before it reports expiry.
    ''' </summary>
    Private Const WAIT_TIME_FOR_ABORT As Integer = 5000
    ''' <summary>
    ''' Single lock shared by all read methods and SetReadWriteOpInProcessState; SyncLock is
    ''' reentrant on one thread, so the setter can lock it again while a read method holds it.
    ''' </summary>
    Private m_objSyncLock As New Object

    Private MainScreenCount As Int16

    ''' <summary>
    ''' Leaves the protocol object, event manager and block size unset and attaches no handlers;
    ''' Dispose checks both for Nothing, so disposing such an instance still works.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal ProtocolObj As Object,
                   ByVal ProtocolBlockSize As Integer,
                   ByVal EventManagerObj As clsEventsManager,
               ByVal DemoMode As Boolean)
        Me._ProtocolObj = ProtocolObj
        Me._EventManager = EventManagerObj
        ' A requested size of 256 is stored as 255; any other value is stored unchanged.
        m_intProtocolBlockSize = IIf(ProtocolBlockSize = 256, 255, ProtocolBlockSize)
        Me.m_boolDemoMode = DemoMode
        AddHandler EventManagerObj.AbortControllerTableReading, AddressOf AbortTableRead
        ' The protocol object is typed Object; if the cast or subscription throws, the empty Catch
        ' leaves the instance working without byte-count or error forwarding.
        Try
            AddHandler CType(_ProtocolObj, clsRNP).BytesReceived, AddressOf ReceiveDataFromProtocol
            AddHandler CType(_ProtocolObj, clsRNP).RNPError, AddressOf ReceiveErrorFromProtocol
        Catch ex As Exception

        End Try

        AddHandler EventManagerObj.DisconnectRequestByUser, AddressOf AbortTableReadDueToDisconnectRequest
        AddHandler EventManagerObj.FreezeRNPBytesReceiveEventHandler, AddressOf FreezeRNPBytesReceiveEventHandler
        AddHandler EventManagerObj.ResumeRNPBytesReceiveEventHandler, AddressOf ResumeRNPBytesReceiveEventHandler

        ' Both calls leave the timer off, so a disconnect request arriving right after
        ' construction is handled at once.
        m_timerWaitForReadWriteOpProcessToFinish.Stop()
        m_timerWaitForReadWriteOpProcessToFinish.Enabled = False
    End Sub

    ''' <summary>
    ''' Reference total for DB-read progress; ReadDBMessage and ReadMainScreen cap it at 20000
    ''' before use.
    ''' </summary>
    Public WriteOnly Property TotalTablesBytes() As Integer
        Set(value As Integer)
            m_intTotalTablesBytes = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the value as given, without the constructor's 256-to-255 mapping.
    ''' </summary>
    Public Property ProtocolBlockSize() As Integer
        Get
            Return m_intProtocolBlockSize
        End Get
        Set(ByVal value As Integer)
            m_intProtocolBlockSize = value
        End Set
    End Property

    Public Property EventsFireIntervals() As Integer
        Get
            Return _EventsFireIntervals
        End Get
        Set(ByVal value As Integer)
            _EventsFireIntervals = value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the object does not move the handlers attached in the constructor; Dispose
    ''' detaches from whichever object is current at that time.
    ''' </summary>
    Public Property ProtocolObj() As Object
        Get
            Return _ProtocolObj
        End Get
        Set(ByVal value As Object)
            _ProtocolObj = value
        End Set
    End Property

    Private Sub ResumeRNPBytesReceiveEventHandler()
        m_boolFreezeRNPBytesReceiveEventHandler = False
    End Sub

    Private Sub FreezeRNPBytesReceiveEventHandler()
        m_boolFreezeRNPBytesReceiveEventHandler = True
    End Sub

    ''' <summary>
    ''' Sets the persistent disconnect flag, records the start time for TimerExpire and raises
    ''' ReadWritePrecessStoped. While the flag stays set, every read method skips the protocol call,
    ''' until ResumeCommunication clears it.
    ''' </summary>
    Private Sub AbortTableReadDueToDisconnectRequest()
        If Not m_timerWaitForReadWriteOpProcessToFinish.Enabled Then
            Utilities.WriteLoggerFile("clsFTP", "AbortTableReadDueToDisconnectRequest", 0, 0, "Receive AbortTableReadDueToDisconnectRequest", 0, True, False, "", False, True)
            m_boolRequestToDisconnect = True
            m_longStartTime = CurrentTimeInMiliSecond()
            RaiseEvent ReadWritePrecessStoped() 'Rev 2.45 Quest for simultaneos read/write
        End If
    End Sub

    ''' <summary>
    ''' This function update the Progress bar as data received from multiplexer
    ''' </summary>
    ''' <param name="BytesReceived"></param>
    ''' <remarks></remarks>
    Private Sub ReceiveDataFromProtocol(ByVal BytesReceived As Integer)
        If m_boolIsReadAlarm Then
            Return
        End If
        If m_boolFreezeRNPBytesReceiveEventHandler Then
            Return
        End If
        Dim intOffset As Integer = 0
        Try
            If m_intArrayBytesToRead IsNot Nothing Then
                ProgressBarUpdater(PROGRESS_BAR_1, BytesReceived, m_intArrayBytesToRead(_CurrentBlock))
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsFTP", "ReceiveDataFromProtocol", 0, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub

    Private Sub UpdateProgressBarMaxValue(ByVal MaxValue As Integer)
        _EventManager.Raise_Event(clsEventsManager.Events.UPDATE_PROGRESS_BAR_MAX_VALUE, MaxValue)
    End Sub

    ''' <summary>
    ''' Passes the protocol's error object on unchanged as a PROTOCOL_COMM_ERROR event.
    ''' </summary>
    Private Sub ReceiveErrorFromProtocol(objProtocolError As Object)
        _EventManager.Raise_Event(clsEventsManager.Events.PROTOCOL_COMM_ERROR, objProtocolError)
    End Sub

    ''' <summary>
    ''' Only sets the flag; each read method checks it itself, and GetCommandSize and
    ''' ReadHistoryMessage clear it on entry.
    ''' </summary>
    Private Sub AbortTableRead()
        _AbortTableRead = True
    End Sub

    ''' <summary>
    ''' Splits m_intMessageSize into blocks of whole records that fit m_intProtocolBlockSize and
    ''' fills the per-block arrays and the attribute list. Example with block size 255, record
    ''' length 20 and message 500: 12 records per block, calculated block size 240, three blocks of
    ''' 240, 240 and 20 bytes at offsets 0, 240 and 480, with only the last end flag True.
    ''' </summary>
    Private Sub CalculateBlockSizeAndByteToRead(Optional ByVal CalcRecordPerBlockOnly As Boolean = False)
        Dim intLastBlockSize As Integer
        Dim intMessageTotalSize As Integer = m_intMessageSize
        Try
            m_listObjBlockAttribute.Clear()

            ' A zero record length would divide by zero; the method returns with the attribute
            ' list empty and the arrays from the previous calculation left in place.
            If m_intRecordLength = 0 Then

                Return


            End If

            ' A record longer than a block is cut to one byte under the block size, e.g. 300 with
            ' block size 255 becomes 254, giving one record per block.
            If m_intRecordLength > m_intProtocolBlockSize Then
                m_intRecordLength = m_intProtocolBlockSize - 1
            End If

            ' Fix truncates: 255 / 20 = 12.75 gives 12 records, and 12 * 20 = 240 bytes per full
            ' block.
            m_intNofRecordsInBlock = CInt(Fix(m_intProtocolBlockSize / m_intRecordLength))
            m_intCalculatedBlockSize = m_intNofRecordsInBlock * m_intRecordLength
            ' GetNumberOfRecoredsInBlock asks only for these two values and needs no block arrays.
            If CalcRecordPerBlockOnly Then
                Return
            End If
            ' Ceiling division: 500 / 240 truncates to 2, and since 2 * 240 = 480 is below 500, a
            ' third block is added.
            m_intNofMessageBlocks = CInt(Fix(m_intMessageSize / m_intCalculatedBlockSize))
            If m_intNofMessageBlocks * m_intCalculatedBlockSize < m_intMessageSize Then
                m_intNofMessageBlocks += 1
            End If

            ' More than one block tells the event manager to show its split-block frame.
            If m_intNofMessageBlocks > 1 Then
                _EventManager.Raise_Event(clsEventsManager.Events.SHOW_SPLITBLOCK_FRAME, Nothing)
            End If
            ' Remainder for the final block: 500 - 2 * 240 = 20.
            intLastBlockSize = m_intMessageSize - ((m_intNofMessageBlocks - 1) * m_intCalculatedBlockSize)

            ReDim m_intArrayBytesToRead(m_intNofMessageBlocks - 1)
            ReDim _EndOfDataToSendIndicator(m_intNofMessageBlocks - 1)
            ReDim _ReceivedByteAccumulator(m_intNofMessageBlocks - 1)
            For intCounter As Integer = 0 To m_intNofMessageBlocks - 1

                m_structBlockAttribute = New CommunicationBlockAttribute
                m_structBlockAttribute.BlockNumber = intCounter + 1

                ' While more than the last block's size remains, the rest minus the last block is
                ' shared over the remaining non-final blocks: (500 - 20) / 2 = 240, then (260 -
                ' 20) / 1 = 240, with CInt rounding the Double quotient. Once what remains is no
                ' larger than the last block size, it becomes the final block whole.
                If intMessageTotalSize > intLastBlockSize Then
                    ' (MsgSize-LastBlockSize)-used to make sure the last block will be read last
                    m_intArrayBytesToRead(intCounter) = CInt((intMessageTotalSize - intLastBlockSize) / (m_intNofMessageBlocks - intCounter - 1))

                    _EndOfDataToSendIndicator(intCounter) = False ' next block is needed
                Else

                    m_intArrayBytesToRead(intCounter) = intMessageTotalSize
                    _EndOfDataToSendIndicator(intCounter) = True ' last block is needed
                End If

                m_structBlockAttribute.BlockSize = m_intArrayBytesToRead(intCounter)
                ' Offsets use the full calculated block size, so block n starts at (n - 1) times
                ' that size: 0, 240, 480.
                m_structBlockAttribute.BlockOffset = (m_intCalculatedBlockSize * (intCounter))
                m_listObjBlockAttribute.Add(m_structBlockAttribute)

                ' Shrinking the remaining size drives the branch above; in the example 500 becomes
                ' 260, then 20, which the last iteration takes whole.
                intMessageTotalSize -= m_intArrayBytesToRead(intCounter)

            Next

            ' Entry 0 is zero, and each later entry p adds block p's byte count to entry p - 1;
            ' for blocks 240, 240 and 20 this gives 0, 240, 260.
            _ReceivedByteAccumulator(0) = 0
            For p As Integer = 1 To m_intArrayBytesToRead.Length - 1
                _ReceivedByteAccumulator(p) = _ReceivedByteAccumulator(p - 1) + m_intArrayBytesToRead(p)
            Next
        Catch ex As Exception
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Sends a two-element array, bar index then byte total, with UPDATE_PROGRESS_BAR_VALUE. A
    ''' reference value of 12 or 0 sends nothing and leaves the running total unchanged. In
    ''' accumulate mode, reports of 100 then 50 send 100 then 150; otherwise each call sends the
    ''' value it was given. A total of 0 is stored but not sent.
    ''' </summary>
    Private Sub ProgressBarUpdater(ByVal ProgressBar As Integer, ByVal CalculatedValue As Integer, ByVal ReferenceValue As Integer)
        Dim intRetVal As Integer
        Dim intMessageToSend() As Integer = New Integer(1) {}

        If ReferenceValue = 12 Then
            Exit Sub
        End If

        If ReferenceValue = 0 Then
            Return
        End If

        If m_boolAccumulateByte Then
            m_intBytesReceived += CalculatedValue
        Else
            m_intBytesReceived = CalculatedValue
        End If

        intMessageToSend(0) = ProgressBar ' no need for progress bar 2
        intRetVal = m_intBytesReceived
        If intRetVal = 0 Then
            Exit Sub
        End If
        intMessageToSend(1) = intRetVal
        _EventManager.Raise_Event(clsEventsManager.Events.UPDATE_PROGRESS_BAR_VALUE, intMessageToSend)
    End Sub

    ''' <summary>
    ''' Stops itself first so Tick fires once per start, raises ReadWritePrecessStoped, then blocks
    ''' the UI thread for 200 one-millisecond sleeps.
    ''' </summary>
    Private Sub m_timerWaitForReadWriteOpProcessToFinish_Tick(sender As Object, e As EventArgs) Handles m_timerWaitForReadWriteOpProcessToFinish.Tick
        m_timerWaitForReadWriteOpProcessToFinish.Stop()
        RaiseEvent ReadWritePrecessStoped() 'Rev 2.45 Quest for simultaneos read/write
        For i As Integer = 1 To 200
            Thread.Sleep(1)
        Next
    End Sub

    ''' <summary>
    ''' Milliseconds since local midnight: 01:02:03.456 gives 456 + 3000 + 120000 + 3600000 =
    ''' 3723456. DateTime.Now is read once, so all parts come from the same instant, and the value
    ''' restarts at 0 at midnight.
    ''' </summary>
    Private Function CurrentTimeInMiliSecond() As Long
        Dim CurrTime As Long
        Dim _Now As DateTime = System.DateTime.Now
        CurrTime = _Now.Millisecond
        CurrTime += ((_Now.Second) * 1000)
        CurrTime += ((_Now.Minute) * 60000)
        CurrTime += ((_Now.Hour) * 60 * 60000)
        Return CurrTime
    End Function

    ''' <summary>
    ''' Compares milliseconds since midnight with the start stored by
    ''' AbortTableReadDueToDisconnectRequest: a start of 3723456 and a now of 3726000 differ by
    ''' 2544, under 5000, so False. Across midnight the difference is negative, giving False.
    ''' </summary>
    Private Function TimerExpire() As Boolean
        If (CurrentTimeInMiliSecond() - m_longStartTime) < WAIT_TIME_FOR_ABORT Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Clears only the disconnect flag; the abort flag is cleared separately at the start of
    ''' GetCommandSize and ReadHistoryMessage.
    ''' </summary>
    Public Sub ResumeCommunication()
        m_boolRequestToDisconnect = False
    End Sub

    ''' <summary>
    ''' Takes the same lock as the read methods; because the lock is reentrant, calling this from
    ''' inside those methods does not block.
    ''' </summary>
    Private Sub SetReadWriteOpInProcessState(ByVal NewState As Boolean)
        SyncLock m_objSyncLock
            m_boolReadWriteOpInProcess = NewState
        End SyncLock
    End Sub

    ''' <summary>
    ''' Reads TotalMessageSize bytes from the controller in one request and copies them into
    ''' conv_buf from index 1, so conv_buf must hold at least TotalMessageSize + 1 bytes. Returns
    ''' False on abort, disconnect, protocol failure or exception; in demo mode no request is made
    ''' and the zeros of the fresh buffer are copied.
    ''' </summary>
    Public Function GetCommandSize(ByRef conv_buf() As Byte, _
                                   ByVal ControllerID As Byte, _
                                 ByVal MessageCommand As Int16, _
                                 ByVal TotalMessageSize As UInt16, _
                                 ByVal MessageVersion As Byte) As Boolean


        ' This locks m_objSyncLock like the other read methods, and it sets
        ' m_boolReadWriteOpInProcess without checking it first.
        SyncLock m_objSyncLock
            ' Clearing the abort flag here means the check below mainly sees a pending disconnect
            ' request, or an abort raised in between.
            _AbortTableRead = False
            Dim intCounter As Integer = 0
            Dim bytTemp() As Byte
            Dim boolRetVal As Boolean = True

            m_intMessageSize = TotalMessageSize

            Try

                ' Setting the record length to the message size makes this one request cover the
                ' whole message.
                m_intRecordLength = TotalMessageSize

                SetReadWriteOpInProcessState(True)
                ' Accumulate mode makes byte events during this read add up in m_intBytesReceived,
                ' starting from the zero set next.
                m_boolAccumulateByte = True
                m_intBytesReceived = 0
                _CurrentBlock = intCounter
                If _AbortTableRead Or m_boolRequestToDisconnect Then
                    Utilities.WriteLoggerFile("clsFTP", "ReadMessage", ControllerID, MessageCommand, "STOP SENDING DATA DUE TO DISCONNECT REQUEST " & m_intNofMessageBlocks, 0, True, True, "", False, False)
                    boolRetVal = False
                Else

                    ' ReDim gives an upper bound of TotalMessageSize, so the buffer has one byte
                    ' more than is copied.
                    ReDim bytTemp(TotalMessageSize)

                    If m_boolDemoMode = False Then
                        ' Late-bound call on the Object-typed protocol, resolved at run time; a
                        ' missing member surfaces as an exception handled by the Catch below.
                        If _ProtocolObj.GetCommandSize(bytTemp, _
                            ControllerID, _
                            MessageCommand, _
                            TotalMessageSize, _
                              MessageVersion) = False Then

                            Utilities.WriteErrorToFile("clsFTP", "ReadMessage", ControllerID, MessageCommand, "Failed to get data from controller. [MeesageSize:" & TotalMessageSize & _
                                ", Block: " & (intCounter + 1).ToString & _
                                " Offset:" & ((intCounter) * m_intCalculatedBlockSize).ToString & _
                             " BytesToread:" & TotalMessageSize.ToString & "]", 0, False, "", False)
                            boolRetVal = False

                        End If
                    End If
                    ' Runs even after a failed request, so conv_buf receives whatever the
                    ' temporary buffer holds; the target index is 1 because intCounter stays 0.
                    Array.Copy(bytTemp, 0, conv_buf, intCounter * TotalMessageSize + 1, TotalMessageSize) ' added offset
                End If
                m_boolAccumulateByte = False
                ' Re-enables byte-count handling in ReceiveDataFromProtocol for later reads.
                m_boolIsReadAlarm = False
                SetReadWriteOpInProcessState(False)
                Return boolRetVal
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsFTP", "ReadMessage", ControllerID, _
                                           MessageCommand, "{" & ex.ToString & "}," & _
                                                        "[MeesageSize:" & TotalMessageSize & _
                                                        ", Block: " & (intCounter + 1).ToString & _
                                                        " Offset:" & ((intCounter) * m_intCalculatedBlockSize).ToString & _
                                                     " BytesToread:" & TotalMessageSize.ToString & "]", 0, False, "", False)
                SetReadWriteOpInProcessState(False)

                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Reads one block of MessageBlockSize bytes at MessageOffset and copies it into conv_buf from
    ''' index 1. MessageTotalSize becomes the sole progress reference, so with its default of 0 no
    ''' progress events are sent. Returns False when another operation is marked in progress, on
    ''' abort or disconnect, on protocol failure or on exception.
    ''' </summary>
    Public Function ReadHistoryMessage(ByRef conv_buf() As Byte, _
                                       ByVal ControllerID As Byte, _
                                       ByVal MessageCommand As Int16, _
                                       ByVal MessageBlockSize As UInt16, _
                                       ByVal MessageOffset As UInt16, _
                                       ByVal MessageVersion As Byte, _
                                       Optional ByVal MessageRecordSize As Integer = 0, _
                                       Optional ByVal MessageTotalSize As Integer = 0) As Boolean


        SyncLock m_objSyncLock
            ' The flag is read under the lock; a True value ends the call at once with False and
            ' no state changed.
            If m_boolReadWriteOpInProcess Then
                Return False
            End If
            _AbortTableRead = False
            Dim intCounter As Integer = 0
            Dim bytTemp() As Byte
            Dim boolRetVal As Boolean = True

            m_boolIsReadAlarm = False
            m_boolAccumulateByte = True

            m_intMessageSize = MessageBlockSize

            Try

                m_intBytesReceived = 0
                m_intRecordLength = MessageRecordSize
                ' One record per block, with the block size equal to the record size; the offset
                ' passed to the protocol is then 0 * record size + MessageOffset, i.e.
                ' MessageOffset itself.
                m_intNofRecordsInBlock = 1
                m_intCalculatedBlockSize = MessageRecordSize
                SetReadWriteOpInProcessState(True)
                ' A single entry, so ReceiveDataFromProtocol at _CurrentBlock 0 measures progress
                ' against MessageTotalSize.
                ReDim m_intArrayBytesToRead(0)
                m_intArrayBytesToRead(0) = MessageTotalSize
                _CurrentBlock = intCounter
                Dim intCurBytesToRead As Integer = MessageTotalSize
                If _AbortTableRead Or m_boolRequestToDisconnect Then
                    Utilities.WriteLoggerFile("clsFTP", "ReadMessage", ControllerID, MessageCommand, "STOP SENDING DATA DUE TO DISCONNECT REQUEST " & _
                                              m_intNofMessageBlocks & " MessageRecordSize: " & MessageRecordSize, 0, True, True, "", False, False)
                    boolRetVal = False
                Else

                    ReDim bytTemp(MessageBlockSize)

                    If m_boolDemoMode = False Then
                        If _ProtocolObj.ReadMessage(bytTemp, _
                            ControllerID, _
                            MessageCommand, _
                            MessageBlockSize, _
                            ((intCounter * m_intCalculatedBlockSize) + MessageOffset), _
                              MessageVersion) = False Then

                            Utilities.WriteErrorToFile("clsFTP", "ReadMessage", ControllerID, MessageCommand, "Failed to get data from controller. [MeesageSize:" & MessageBlockSize & _
                                ", Block: " & (intCounter + 1).ToString & _
                                " Offset:" & ((intCounter) * m_intCalculatedBlockSize).ToString & _
                                " BytesToread:" & m_intArrayBytesToRead(intCounter).ToString & "]", 0, False, "", False)
                            boolRetVal = False
                        End If
                    End If

                    ' As in GetCommandSize, the copy runs even after a failed request and needs
                    ' conv_buf to hold MessageBlockSize + 1 bytes.
                    Array.Copy(bytTemp, 0, conv_buf, intCounter * m_intCalculatedBlockSize + 1, MessageBlockSize) ' added offset
                End If

                ' Counted even when the request failed or was skipped.
                m_intDBTableReceivedByte += MessageBlockSize
                SetReadWriteOpInProcessState(False)
                m_boolAccumulateByte = False
                Return boolRetVal
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsFTP", "ReadMessage", ControllerID, MessageCommand, "{" & ex.ToString & "}," & _
                                                        "[MeesageSize:" & MessageBlockSize & _
                                                        ", Block: " & (intCounter + 1).ToString & _
                                                        " Offset:" & ((intCounter) * m_intCalculatedBlockSize).ToString & _
                                                     " BytesToread:" & m_intArrayBytesToRead(intCounter).ToString & "]", 0, False, "", False)
                SetReadWriteOpInProcessState(False)

                Return False
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Reads records straight into conv_buf with no temporary buffer or index shift, then reports
    ''' cumulative progress against the tables total. Unlike the other reads, an abort or disconnect
    ''' returns True without a request, so callers see success. Returns False when another operation
    ''' is marked in progress, on protocol failure or on exception.
    ''' </summary>
    Public Function ReadDBMessage(ByRef conv_buf() As Byte, _
                                  ByVal ControllerID As Byte, _
                                  ByVal MessageCommand As Int16, _
                                  ByVal TotalRecoredsToRead As UInt64, _
                                  ByVal MasterDBIndex As UInt64, _
                                  ByVal MessageVersion As Byte) As Boolean

        SyncLock m_objSyncLock
            If m_boolReadWriteOpInProcess Then
                Return False
            End If
            ' Clears the in-process flag before returning True on abort or disconnect.
            If _AbortTableRead Or m_boolRequestToDisconnect Then
                SetReadWriteOpInProcessState(False)
                Return True
            End If
            Dim boolRetVal As Boolean = True

            ' Caps the reference total at 20000; smaller values stay as they are.
            If m_intTotalTablesBytes < 20000 Then
            Else
                m_intTotalTablesBytes = 20000
            End If

            ' Resets the running total; with the accumulate flag False after a normal finish of
            ' the previous read, ProgressBarUpdater then replaces it with the cumulative count
            ' below.
            m_intBytesReceived = 0

            'Rev 2.45 delete the unused ByteToSkip & BytesToRead parameters
            Try
                If _ProtocolObj.ReadDBMessage(conv_buf, _
                    ControllerID, _
                    MessageCommand, _
                    TotalRecoredsToRead, _
                    MasterDBIndex, _
                    MessageVersion) = False Then

                    Utilities.WriteErrorToFile("clsFTP", "ReadDBMessage", ControllerID, MessageCommand, "Failed to get data from controller. [MeesageSize:" & TotalRecoredsToRead & _
                        ",  MasterDBIndex:" & MasterDBIndex.ToString & "]", 0, False, "", False)
                    boolRetVal = False
                End If
                SetReadWriteOpInProcessState(False)
                ' Adds TotalRecoredsToRead to the cumulative count even when the request failed.
                ' With a total of 1000 and two calls of 240, the bar is sent 240 and then 480.
                m_intDBTableReceivedByte += TotalRecoredsToRead
                ProgressBarUpdater(PROGRESS_BAR_1, m_intDBTableReceivedByte, m_intTotalTablesBytes)

                Return boolRetVal
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsFTP", "ReadDBMessage", ControllerID, MessageCommand, "Failed to get data from controller. [MeesageSize:" & TotalRecoredsToRead & _
                    ",  MasterDBIndex:" & MasterDBIndex.ToString & "]", 0, False, "", False)

                SetReadWriteOpInProcessState(False)
                ' A zero total makes ProgressBarUpdater return early, so DB progress stays silent
                ' until GetNumberOfRecoredsInBlock or TotalTablesBytes sets a new total.
                m_intTotalTablesBytes = 0

                Return False
            End Try
        End SyncLock

    End Function

    ''' <summary>
    ''' Reads BytesToRead bytes at MessageOffset straight into conv_buf. It does not check the
    ''' in-process flag, and like ReadDBMessage it returns True without a request on abort or
    ''' disconnect. On protocol failure the protocol's RequestStatus is kept for GetProtocolError.
    ''' </summary>
    Public Function ReadMainScreen(ByRef conv_buf() As Byte, _
                              ByVal ControllerID As Byte, _
                              ByVal MessageCommand As Int16, _
                              ByVal BytesToRead As UInt16, ByVal MessageOffset As UInt16, _
                              ByVal MessageVersion As Byte) As Boolean
        SyncLock m_objSyncLock 'Rev 2.45 Quest for simultaneos read/write  
            If _AbortTableRead Or m_boolRequestToDisconnect Then
                SetReadWriteOpInProcessState(False)
                Return True
            End If
            Dim boolRetVal As Boolean = True

            If m_intTotalTablesBytes < 20000 Then
            Else
                m_intTotalTablesBytes = 20000
            End If

            m_intBytesReceived = 0

            'Rev 2.45 delete the unused ByteToSkip & BytesToRead parameters
            Try
                If _ProtocolObj.ReadMessage(conv_buf, _
                    ControllerID, _
                    MessageCommand, _
                    BytesToRead, _
                    MessageOffset, _
                    MessageVersion) = False Then

                    Utilities.WriteErrorToFile("clsFTP", "ReadMainScreen", ControllerID, MessageCommand, "Failed to Controller Main Screen Offset:" & MessageOffset.ToString & _
                        " BytesToread:" & BytesToRead.ToString, 0, False, "", False)
                    boolRetVal = False
                    ' RequestStatus is called late-bound and its result converted to
                    ' ProtocolError.
                    m_enumProtocolError = CType(_ProtocolObj.RequestStatus(), ProtocolError)
                End If

                SetReadWriteOpInProcessState(False) 'Rev 2.45 Quest for simultanneos R/W
                Return boolRetVal
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsFTP", "ReadMainScreen", ControllerID, MessageCommand, "Failed to Controller Main Screen:" & vbNewLine & ex.ToString, 0, False, "", False)
                SetReadWriteOpInProcessState(False) 'Rev 2.45 restart option for reading
                ' Same reset as in ReadDBMessage, silencing DB progress until a new total is set.
                m_intTotalTablesBytes = 0
                Return False
            End Try
        End SyncLock
    End Function


    ''' <summary>
    ''' Sets up a record-based DB read: the record size becomes the record length, record size times
    ''' TotalRecord becomes the progress total, and the cumulative count restarts at zero. Returns
    ''' the bytes per block and passes the records per block back through NumerOfRecords; record
    ''' size 20 with block size 255 gives 12 records and 240 bytes. A record size of 0 leaves both
    ''' outputs at their previous values.
    ''' </summary>
    Public Function GetNumberOfRecoredsInBlock(ByVal RecordSize As Long, ByRef NumerOfRecords As Integer, _
                                               ByVal TotalRecord As Integer) As Long
        m_intRecordLength = RecordSize
        m_intTotalTablesBytes = RecordSize * TotalRecord
        m_intDBTableReceivedByte = 0
        CalculateBlockSizeAndByteToRead(True)
        NumerOfRecords = m_intNofRecordsInBlock
        Return m_intCalculatedBlockSize
    End Function

    ''' <summary>
    ''' Treats the whole data as one record, so data no larger than the block size gives a single
    ''' block of that size. Larger data uses records cut to block size minus one: 1000 bytes with
    ''' block size 255 gives blocks of 254, 254, 254 and 238. Any exception returns Nothing; a size
    ''' of 0 returns the cleared, empty list.
    ''' </summary>
    Public Function GetBlocksData(ByVal TotalDataSize As Integer) As List(Of CommunicationBlockAttribute)

        'Public function to calculate how many block is need to be recived from the controler
        Try
            m_intRecordLength = TotalDataSize
            m_intMessageSize = TotalDataSize
            CalculateBlockSizeAndByteToRead(False)
            Return m_listObjBlockAttribute
        Catch ex As Exception
            Return Nothing

        End Try


    End Function

    ''' <summary>
    ''' Returns the status of the last failed ReadMainScreen, or NackNoError if none has failed.
    ''' </summary>
    Public Function GetProtocolError() As ProtocolError
        Return m_enumProtocolError
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose call do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then

            End If
            ' Detaches every handler the constructor attached, so the event manager and protocol
            ' object stop calling into this instance; TryCast skips protocol objects that are not
            ' clsRNP.
            If _EventManager IsNot Nothing Then
                RemoveHandler _EventManager.AbortControllerTableReading, AddressOf AbortTableRead
            End If
            Dim objRNP As clsRNP = TryCast(_ProtocolObj, clsRNP)
            If objRNP IsNot Nothing Then
                RemoveHandler objRNP.BytesReceived, AddressOf ReceiveDataFromProtocol
                RemoveHandler objRNP.RNPError, AddressOf ReceiveErrorFromProtocol
            End If
            If _EventManager IsNot Nothing Then
                RemoveHandler _EventManager.DisconnectRequestByUser, AddressOf AbortTableReadDueToDisconnectRequest
                RemoveHandler _EventManager.FreezeRNPBytesReceiveEventHandler, AddressOf FreezeRNPBytesReceiveEventHandler
                RemoveHandler _EventManager.ResumeRNPBytesReceiveEventHandler, AddressOf ResumeRNPBytesReceiveEventHandler
            End If
            ' Dropping m_intArrayBytesToRead also makes ReceiveDataFromProtocol ignore any late
            ' byte event.
            Utilities.DisposeObject(m_timerWaitForReadWriteOpProcessToFinish)
            _ReceivedByteAccumulator = Nothing
            m_intArrayBytesToRead = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
