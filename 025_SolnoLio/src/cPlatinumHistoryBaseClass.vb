' Reads history records from a controller's circular buffer into a queue, tracking how far the PC
' has already read. Setting PCTableIndex and CurrentControllerTableIndex turns both values into
' byte offsets, checks whether the controller buffer has wrapped, and fixes how many records
' remain to read. AdvancedOffsetsAndGrowthDay then moves a byte cursor one record at a time,
' stamps each record's growth day and queues it. The wrap calculation reads the PC byte offset, so
' it reflects PCTableIndex only when that property was set first. Derived classes supply the
' column names, which InitializeTable requests after base setup.
Imports DalnoMex

Partial Public MustInherit Class cPlatinumHistoryBaseClass : Inherits cHistoryTable

    Public Const MAX_DAY As Int16 = 80

    Protected m_intOffset As Integer = 0
    Private m_boolCalculateOffset As Boolean = True
    Protected m_boolCalculteTotalReords As Boolean = True

    ''' <summary>
    ''' Starts at MAX_DAY bytes and is the wrap length for every offset calculation below, so
    ''' changing it also changes the cap on records read.
    ''' </summary>
    Protected m_intControllersHistoryBufferSizeInBytes As Integer = MAX_DAY

    ''' <summary>
    ''' The base index is set first, then the first buffer entry is derived from it, and then the
    ''' index is converted to bytes, once for each value set. Totals are computed only when none
    ''' are pending.
    ''' </summary>
    Public Overrides Property CurrentControllerTableIndex() As Long
        Get

            Return MyBase.CurrentControllerTableIndex
        End Get
        Set(ByVal value As Long)
            Utilities.WriteLoggerFile("cPlatinumHistoryBaseClass", "CurrentControllerTableIndex", m_intControllerID, m_intTableCommandID, "Controller Index: " & value, 0, True, False, "", False, False)
            MyBase.CurrentControllerTableIndex = value
            CalculateControllerIndexAtFirstBufferEntry()
            ' CalculateControllerIndexAtFirstBufferEntry treats the index as a record count and
            ' multiplies by the record size itself, so it must run before this line turns the
            ' index into bytes.
            m_intCurrentControllerIndex *= m_intRecordSize

            If m_intTotalNofRecordsToComplete <= 0 Then CalcTotalRecordsToRead()
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        ' Emptied after base construction so a new table starts with no added indexes.
        Me.m_intListAddedIndexes.Clear()
    End Sub

    Protected MustOverride Sub SetLanguageColumnsNames()

    Public Overrides Property PCTableIndex() As Long
        Get
            ' While records remain, the byte cursor is reported as a record number, e.g. cursor 20
            ' with record size 4 gives 5. Once the count is zero the stored value is returned
            ' unchanged; after the last record, that value is the growth day
            ' AdvancedOffsetsAndGrowthDay stored there.
            If (m_intTotalNofRecordsToComplete <> 0) Then
                m_intCurrentPCIndex = m_intCalcIndexA / m_intRecordSize
            End If

            Return m_intCurrentPCIndex
        End Get
        Set(ByVal value As Long)
            Utilities.WriteLoggerFile("PlatinumHistoryBaseClass", "PCTableIndex", m_intControllerID, m_intTableCommandID,
                    vbCrLf & vbTab & vbTab & "PC index received from DB: " & value, 0, True, False, "", False, False)
            ' Treats the database value as a 1-based record number and turns it into the byte
            ' offset of the record before it. For example, 5 with record size 4 gives 16, so the
            ' first cursor advance lands on record 5.
            m_intCurrentPCIndex = (value * m_intRecordSize) - m_intRecordSize
            Utilities.WriteLoggerFile("PlatinumHistoryBaseClass", "PCTableIndex", m_intControllerID, m_intTableCommandID,
                    vbCrLf & vbTab & vbTab & "PC index calculated: " & m_intCurrentPCIndex, 0, True, False, "", False, False)
            If (m_intTotalNofRecordsToComplete = 0) Then CalcTotalRecordsToRead()
        End Set
    End Property

    Public Overrides Property TableDB() As System.Data.DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal value As System.Data.DataTable)
            ' A Nothing table is ignored. A table with no columns does not replace the base table;
            ' it only copies a positive first-entry index into the growth day for the first buffer
            ' entry.
            If value IsNot Nothing Then
                If value.Columns.Count > 0 Then
                    MyBase.TableDB = value
                Else
                    If m_intControllerIndexAtFirstBufferEntry <= 0 Then Return
                    m_intCalcGrowthDayAtControllerBufferFirstEntry = m_intControllerIndexAtFirstBufferEntry
                End If
            End If
        End Set
    End Property

    Protected Sub CalculateStartGrowthDayForCollect()

    End Sub

    Protected Overridable Sub CalculateControllerIndexAtFirstBufferEntry()
        ' Integer division counts how many whole buffer lengths the controller index covers. Any
        ' non-zero count is treated as True, so while the controller has not yet filled one buffer
        ' the wrap fields stay untouched.
        Dim intControllerSpin As Int32 = (m_intCurrentControllerIndex * m_intRecordSize) \ m_intControllersHistoryBufferSizeInBytes
        If intControllerSpin Then
            m_boolControllerBufferSpin = True
            Dim intBufferRecords As Int32 = m_intControllersHistoryBufferSizeInBytes \ m_intRecordSize
            ' With record size 1 and buffer 80, index 200 gives spin 2 and 200 Mod 80 + 80 = 120,
            ' which is 200 - 80, one buffer behind the controller.
            m_intControllerIndexAtFirstBufferEntry = m_intCurrentControllerIndex Mod intBufferRecords + intBufferRecords * (intControllerSpin - 1)
            m_intCalcGrowthDayAtControllerBufferFirstEntry = m_intControllerIndexAtFirstBufferEntry

            '
            ' Update records PC buffer pointer according to spin difference.
            '
            m_intControllerBufferIndex = m_intControllersHistoryBufferSizeInBytes - ((m_intCurrentControllerIndex - (m_intCurrentPCIndex / m_intRecordSize)) * m_intRecordSize)

            ' The PC offset is in bytes, so it is divided back to records first. Index 200 with PC
            ' offset 150 and record size 1 gives 80 - 50 = 30. A gap wider than the buffer goes
            ' negative and is clamped to 0.
            If m_intControllerBufferIndex < 0 Then m_intControllerBufferIndex = 0
        End If
    End Sub

    Protected Overrides Sub CalculatedRecords()
        CalculateOffsetAndByteToRead()
    End Sub

    Protected Overridable Sub CalcTotalRecordsToRead()

        ' The controller index is already in bytes, so calling this again gives the same count.
        ' The count is capped at one buffer: a 120-byte gap with an 80-byte buffer and
        ' record size 1 gives 80 records.
        If m_intCurrentControllerIndex - m_intCurrentPCIndex > m_intControllersHistoryBufferSizeInBytes Then
            m_intTotalNofRecordsToComplete = CInt(m_intControllersHistoryBufferSizeInBytes / m_intRecordSize)
        Else
            m_intTotalNofRecordsToComplete = CInt((m_intCurrentControllerIndex - m_intCurrentPCIndex) / m_intRecordSize)
        End If
        ' The cursor starts at the PC byte offset; AdvancedOffsetsAndGrowthDay moves it forward
        ' one record per call.
        m_intCalcIndexA = m_intCurrentPCIndex


        ' Set only while not yet positive, so later calls change just the remaining count.
        If m_intTotalNofRecords <= 0 Then m_intTotalNofRecords = m_intTotalNofRecordsToComplete
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

    End Sub

    Protected Overrides Sub SetLanguageColumns()

    End Sub

    ''' <summary>
    ''' Read cursor in bytes, set by CalcTotalRecordsToRead.
    ''' </summary>
    Protected m_intCalcIndexA As Long
    ''' <summary>
    ''' Controller buffer position in bytes, set by the wrap calculation and advanced with each
    ''' record.
    ''' </summary>
    Protected m_intControllerBufferIndex As Long

    ''' <summary>
    ''' Runs once per received record. It advances the cursor and the buffer position by one record,
    ''' counts the record off, and derives the growth day and record index from the cursor; offset
    ''' 16 with size 4 gives growth day 5 on the first call. On the last record the PC index becomes
    ''' that growth day, a record number rather than bytes.
    ''' </summary>
    Protected Overridable Sub AdvancedOffsetsAndGrowthDay()
        m_intCalcIndexA += m_intRecordSize
        m_intTotalNofRecordsToComplete -= 1
        m_objHistoryRecord.GrowthDay = m_intCalcIndexA / m_intRecordSize

        m_intControllerBufferIndex += m_intRecordSize
        m_objHistoryRecord.RecordIndex = m_objHistoryRecord.GrowthDay

        If m_intTotalNofRecordsToComplete = 0 Then m_intCurrentPCIndex = m_objHistoryRecord.GrowthDay

        m_objRecordsQueue.Enqueue(m_objHistoryRecord)

        Utilities.DisposeObject(m_objHistoryRecord)
    End Sub

    ''' <summary>
    ''' Whole numbers skip rounding and print with padded zeros, so 3 with Fraction 2 gives "3.00".
    ''' Values with a fractional part, on either side of zero, go through RoundNumber. IIf evaluates
    ''' both branches, so RoundNumber runs every time.
    ''' </summary>
    Protected Function RoundNumberForDisplay(ByVal value As Single, ByVal Fraction As Int32) As String
        Dim dblReturnValue As Double
        Dim intValue As Int64 = CLng(Math.Truncate(CDbl(value)))


        If (value < 0) Then
            dblReturnValue = IIf(value < intValue, RoundNumber(value, Fraction), intValue)
        Else
            dblReturnValue = IIf(value > intValue, RoundNumber(value, Fraction), intValue)
        End If

        Return String.Format(FractionFormat(Fraction), dblReturnValue)
    End Function

    ''' <summary>
    ''' Adds one zero per decimal digit: 2 gives "{0:0.00}", while 0 or a negative count gives
    ''' "{0:0}" with no decimal point.
    ''' </summary>
    Private Function FractionFormat(ByVal fraction As Integer) As String
        Dim strFormat As String = "{0:0"
        Dim strTemp As String = ""
        For intIndex As Integer = 0 To fraction - 1
            strTemp &= "0"
        Next

        If fraction > 0 Then strFormat &= "."

        strFormat &= (strTemp & "}")

        Return strFormat
    End Function

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Runs after base initialization so that derived column naming sees the initialized table.
        SetLanguageColumnsNames()
    End Sub

End Class
