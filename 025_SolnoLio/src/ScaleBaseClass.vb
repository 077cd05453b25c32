' Reads scale history for one scale type from a region of the controller's history buffer and
' stores the decoded records in a SortedList keyed by growth day. The constructor places each
' scale type's region at its type ordinal times 80 records. Callers set the write-only PC index,
' controller index, growth-day and first-entry properties before calling ReadData, which sizes the
' read and fetches bytes into conv_buf. CopyData then decodes those bytes into the list, and the
' default ScaleData property reads from it.
Imports DalnoMex
Public Class ScaleBaseClass
    Inherits cEmptyTable
    Protected m_enumScaleType As ScalesTypes
    Protected m_intScaleBufferOffset As Integer
    Protected m_listStructScaleData As New SortedList(Of Integer, ScaleControllerData)
    Private m_structScaleHistoryData As ScaleControllerData
    Protected m_intOffset As Integer
    ''' <summary>
    ''' Upper limit, in bytes, on one read of scale data.
    ''' </summary>
    Private m_intScaleDataBuffer As Integer = 800
    Private m_intCurrentPCIndex As Integer
    Private m_intCurrentControllerIndex As Integer
    Private m_intNOFRecordsToRead As Integer
    Private m_intCalcGrowthDayAtControllerBufferFirstEntry As Integer
    Private m_intControllerIndexAtFirstBufferEntry As Integer
    Protected Sub New(ByVal ScaleType As ScalesTypes, ByVal CommandID As Integer)
        MyBase.New()
        m_intTableCommandID = CShort(CommandID)
        m_enumScaleType = ScaleType
        MyBase.struct_size = sizeof(m_structScaleHistoryData)
        MyBase.m_intRecordSize = MyBase.struct_size
        ' Region start in bytes: with a 20-byte record and a type ordinal of 2, this gives 2 * 20
        ' * 80 = 3200.
        m_intScaleBufferOffset = CInt(CInt(m_enumScaleType) * MyBase.m_intRecordSize * 80)
        m_intOffset = m_intScaleBufferOffset
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
    Default Public ReadOnly Property ScaleData(ByVal GrowthDay As Integer) As ScaleControllerData
        Get
            Try
                ' SortedList.Item throws KeyNotFoundException for a growth day that is not stored,
                ' and the Catch rethrows it unchanged.
                Return m_listStructScaleData.Item(key:=GrowthDay)
            Catch ex As Exception
                Throw
            End Try
        End Get
    End Property
    Public ReadOnly Property ScaleType() As ScalesTypes
        Get
            Return m_enumScaleType
        End Get
    End Property
    Public WriteOnly Property PCIndex() As Integer
        Set(ByVal Value As Integer)
            m_intCurrentPCIndex = Value
        End Set
    End Property
    Public WriteOnly Property CalcGrowthDayAtControllerBufferFirstEntry() As Integer
        Set(ByVal Value As Integer)
            m_intCalcGrowthDayAtControllerBufferFirstEntry = Value
        End Set
    End Property
    Public WriteOnly Property ControllerIndexAtFirstBufferEntry() As Integer
        Set(ByVal Value As Integer)
            m_intControllerIndexAtFirstBufferEntry = Value
        End Set
    End Property
    Public WriteOnly Property ControllerIndex() As Integer
        Set(ByVal Value As Integer)
            m_intCurrentControllerIndex = Value
        End Set
    End Property
    Public WriteOnly Property NOFRecordsToRead As Integer
        Set(Value As Integer)
            m_intNOFRecordsToRead = Value
        End Set
    End Property
    Protected Function CalculateOffsetAndByteToRead(ByVal CurrentControllerRecordsIndex As Integer, ByVal NumberOfRecordsInDB As Integer, ByVal Optional DeviceDBSize As Integer = 0) As Integer
        Dim _diff As Integer = 0
        Debug.WriteLine("index at buffer start is {0}", m_intControllerIndexAtFirstBufferEntry)
        ' In ReadData, NumberOfRecordsInDB receives the PC index. With a PC index of 45 and 40 at
        ' the first buffer entry, the offset is 5 records.
        Dim offset As Integer = NumberOfRecordsInDB - m_intControllerIndexAtFirstBufferEntry
        ' A PC index before the buffer start, or one past the controller index, restarts from
        ' offset 0. For example, a PC index of 30 with 40 at the first entry gives -10, so reading
        ' begins at the buffer start with DeviceDBSize bytes.
        If offset < 0 Or NumberOfRecordsInDB > CurrentControllerRecordsIndex Then
            offset = 0
            _BytesToRead = CUShort(DeviceDBSize)
            If m_intControllerIndexAtFirstBufferEntry = 0 Then _BytesToRead = CUShort(CurrentControllerRecordsIndex * struct_size)
        Else
            _BytesToRead = CUShort(CurrentControllerRecordsIndex - offset)
            If m_intControllerIndexAtFirstBufferEntry > 0 Then
                ' With controller index 50, PC index 45 and a 10-byte struct, this gives 5 * 10 =
                ' 50 bytes. A zero result is raised to one struct so at least one record is
                ' requested.
                _BytesToRead = CUShort((CurrentControllerRecordsIndex - NumberOfRecordsInDB) * struct_size)
                If _BytesToRead = 0 Then _BytesToRead = CUShort(struct_size)
            End If
        End If
        WriteLoggerFile("CommNsense - History", "Efficiency_CalculateOffset", CByte(m_intControllerID), m_intTableCommandID, vbTab + "CurrentControllerRecordsIndex = " + CurrentControllerRecordsIndex.ToString + vbCrLf + vbTab + "Me.NumberOfRecordsInDB = " + NumberOfRecordsInDB.ToString + vbCrLf + vbTab + "offset = " + offset.ToString + vbCrLf + vbTab + "Me._bytesToRead = " + _BytesToRead.ToString)
        ' The offset is returned in bytes; CUShort in the caller throws if it exceeds 65535.
        Return CInt(offset * m_intRecordSize)
    End Function
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Until a caller sets ControllerIndex, the controller index defaults to the growth day
        ' from the base table.
        m_intCurrentControllerIndex = m_intGrowthDay
    End Sub
    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' When the pending records exceed the buffer, the count is the buffer size divided by the
        ' record size, rounded down. Otherwise it is the gap between controller and PC indexes, or
        ' the controller index when the PC is ahead, so the read restarts from the buffer start.
        Dim pending As Integer = m_intCurrentControllerIndex - m_intCurrentPCIndex
        If pending < 0 Then pending = m_intCurrentControllerIndex
        If (pending * m_intRecordSize) > m_intScaleDataBuffer Then
            ' For example, 60 pending records of 16 bytes make 960 bytes, which exceeds 800, so
            ' 800 \ 16 = 50 records are read.
            m_intNOFRecordsToRead = m_intScaleDataBuffer \ m_intRecordSize
        Else
            m_intNOFRecordsToRead = pending
        End If
        ' The computed value replaces the offset argument the caller passed in.
        offset = CUShort(CalculateOffsetAndByteToRead(m_intCurrentControllerIndex, m_intCurrentPCIndex, m_intScaleDataBuffer))
        ' m_intOffset is this scale's region start plus the computed offset.
        m_intOffset = m_intScaleBufferOffset + offset
        ' The read length comes from the record count computed above.
        If Not MyBase.ReadData(conv_buf, Primary, CByte(m_intTableCommandID), CUShort(m_intRecordSize * m_intNOFRecordsToRead), CUShort(m_intOffset), CType(MyBase.Table_Version, DalnoMex.TableVersion)) Then Return False
        Return True
    End Function
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim TempGrowthDay As Integer
        Dim offset As Integer = 1
        If Me.m_intCurrentPCIndex = 0 Then
            ' With no PC index yet, keys start from the growth day computed for the buffer's first
            ' entry.
            TempGrowthDay = Me.m_intCalcGrowthDayAtControllerBufferFirstEntry
        Else
            TempGrowthDay = m_intCurrentPCIndex
        End If
        Try
            m_listStructScaleData.Clear()
            For x = 0 To m_intNOFRecordsToRead - 1
                ' Resetting to Nothing clears every field, so no value leaks from the previous
                ' record.
                m_structScaleHistoryData = Nothing
                ' The day is incremented before use, so the first record is keyed start + 1; a
                ' start of 10 keys records 11, 12, and so on.
                TempGrowthDay += 1
                ' Fields are decoded in this fixed order through one shared offset, so the order
                ' must match the buffer layout.
                ElementConverterA(conv_buf, m_structScaleHistoryData.CV, data_direction, offset)
                ElementConverterA(conv_buf, m_structScaleHistoryData.Uniformity, data_direction, offset)
                ElementConverterA(conv_buf, m_structScaleHistoryData.NumOfWeights, data_direction, offset)
                ElementConverterA(conv_buf, m_structScaleHistoryData.StandardDev, data_direction, offset)
                ElementConverterA(conv_buf, m_structScaleHistoryData.Weight, data_direction, offset)
                ' A growth day already in the list makes Add throw, which ends the loop through
                ' the Catch and keeps the records added so far.
                m_listStructScaleData.Add(TempGrowthDay, m_structScaleHistoryData)
                ' VB evaluates the For limit once, so this decrement does not shorten the loop;
                ' the field reaches zero after a full pass and holds the unread count after an
                ' exception.
                m_intNOFRecordsToRead -= 1
            Next
        Catch ex As Exception
            WriteErrorToFile("HistoryScale", "GetScaleData", CByte(m_intControllerID), m_intTableCommandID, ex.ToString)
        End Try
    End Sub
End Class
