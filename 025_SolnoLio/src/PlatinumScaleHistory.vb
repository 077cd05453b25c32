' Builds a scale history table from controller buffer records. CopyData reads one scale's values
' from conv_buf for each record, advances offsets to get the growth day, and pulls the other
' scales' values for that day from the related objects. It then computes daily gains and queues
' the record. AddReceivedRecordToDB later turns each queued record into a DataTable row. Mode
' (Sexed or Mixed) decides how many per-scale column groups exist, their header keys, and which
' columns are hidden for display. Index and count changes made through the property setters are
' pushed to every related object so they read the same records.
Imports System.Windows.Forms
Imports DalnoMex
Imports ZalviNo

Public Class PlatinumScaleHistory
    Inherits cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Holds one history record: growth day, record index, and per-scale data and daily gain
    ''' arrays, both indexed by ScalesTypes.
    ''' </summary>
    Private Structure ScaleHistoryRecordData
        Public GrowthDay As Int16
        Public RecordIndex As Int64
        Public DailyGain As Single()
        Public ScalesData() As ScaleControllerData

        ''' <summary>
        ''' ReDim takes an upper bound, so NofScales = 4 gives five slots (indices 0 to 4), one for
        ''' each ScalesTypes value used here.
        ''' </summary>
        Public Sub New(ByVal NofScales As Integer)
            ReDim ScalesData(NofScales)
            ReDim DailyGain(NofScales)
        End Sub

        ''' <summary>
        ''' Value arrives as Object and is converted to the member's own type. CV and Uniformity
        ''' become bytes, NumOfWeights and StandardDev become shorts, and Weight becomes a single. A
        ''' member not listed is ignored.
        ''' </summary>
        Public Sub UpdateData(ByVal Scale As ScalesTypes, ByVal MemberToUpdate As ScaleStructMember, ByVal Value As Object)
            Select Case MemberToUpdate
                Case ScaleStructMember.CV
                    ScalesData(Scale).CV = CByte(Value)
                Case ScaleStructMember.NumOfWeights
                    ScalesData(Scale).NumOfWeights = CShort(Value)
                Case ScaleStructMember.StandardDev
                    ScalesData(Scale).StandardDev = CShort(Value)
                Case ScaleStructMember.Uniformity
                    ScalesData(Scale).Uniformity = CByte(Value)
                Case ScaleStructMember.Weight
                    ScalesData(Scale).Weight = CSng(Value)
            End Select
        End Sub

        Public Function Weight(ByVal Scale As ScalesTypes) As Single
            Return ScalesData(Scale).Weight
        End Function

        ''' <summary>
        ''' Gain is this record's weight minus the weight passed in. For example, a previous 1.200
        ''' and a current 1.250 give 0.050.
        ''' </summary>
        Public Sub CalculateDailyGain(ByVal Scale As ScalesTypes, ByVal PrevDailyGainValue As Single)
            DailyGain(Scale) = ScalesData(Scale).Weight - PrevDailyGainValue
        End Sub
    End Structure

    ''' <summary>
    ''' Last per-scale entry the row loops visit. InitializeTable sets it to Scale2Male1 in Sexed
    ''' mode and Male2 in Mixed mode.
    ''' </summary>
    Private m_enumToScale As ScalesTypes
    Private m_enumScaleIndexer As ScalesTypes
    Private m_listStruct
    Private m_listStrScaleTableColumnsSuffix As New List(Of String) From {"_Weight", "_NumOfWeights", "_StandardDev", "_Uniformity", "_CV", "_DailyGain"}
    ''' <summary>
    ''' Weight of each scale in the previously processed record, indexed by ScalesTypes. It is the
    ''' baseline for the next daily gain.
    ''' </summary>
    Private m_ListSngLastDailyGainValue(4) As Single
    Private m_listStrMultiLanguageFileColumnsKey As New List(Of String) From {"ScaleHistoryColumnsHeader_Sexed", "ScaleHistoryColumnsHeader_Mixed"}
    ''' <summary>
    ''' Column count per mode, indexed by the mode value in the same order as the header keys above:
    ''' Sexed, then Mixed.
    ''' </summary>
    Private m_listIntNOFColumnsPerScaleMode As New List(Of Integer)

    Public Sub New(ByVal CommandID As Integer)
        MyBase.New()

        m_intTableCommandID = CommandID

        ' A temporary record is created only so the size of one scale entry can be measured. That
        ' size becomes the record size used for all offset arithmetic.
        m_objHistoryRecord = New ScaleHistoryRecordData(4)
        struct_size = sizeof(m_objHistoryRecord.ScalesData(0))
        DisposeObject(m_objHistoryRecord)
        m_intRecordSize = struct_size

        m_strTableName = "Scale History"
        _ShowColumnsHeader = True
        select_last_row = True

        ' Six suffixes for three scale groups (Common plus two scales), plus GrowthDay, gives 19
        ' columns for Sexed. The next line gives 6 * 5 + 1 = 31 for Mixed. RecordIndex is not
        ' counted because it is removed before display.
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 3 + 1)
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 5 + 1)

        ' Controller buffer capacity is 80 records.
        m_intControllersHistoryBufferSizeInBytes = 80 * m_intRecordSize
    End Sub

    ''' <summary>
    ''' Setting a null table is ignored. An empty table is stored but gets no daily gain handling,
    ''' because CheckAndAddDailyGainColumns reads the last row.
    ''' </summary>
    Public Overrides Property TableDB() As DataTable
        Set(value As DataTable)
            If value Is Nothing Then Return

            MyBase.TableDB = value
            If value.Rows.Count = 0 Then Return
            CheckAndAddDailyGainColumns()
        End Set
        Get
            Return MyBase.TableDB
        End Get
    End Property

    Public Overrides Property PCTableIndex() As Long
        Set(value As Long)
            ' Turns a 1-based record number into a byte offset of the record's start. With a
            ' record size of 10, record 3 gives offset 20.
            m_intCurrentPCIndex = value * m_intRecordSize - m_intRecordSize
            ' Total records to read is calculated only when none are pending. After that, the
            ' offset and count are copied to every related object.
            If m_intTotalNofRecordsToComplete = 0 Then CalcTotalRecordsToRead()
            UpdateRelatedTable(ScalesObjectPreferences.PCIndex, m_intCurrentPCIndex)
            UpdateRelatedTable(ScalesObjectPreferences.NOFRecordsToRead, m_intTotalNofRecordsToComplete)
        End Set
        Get
            Return MyBase.PCTableIndex
        End Get
    End Property

    Public Overrides Property CurrentControllerTableIndex() As Long
        Set(value As Long)
            MyBase.CurrentControllerTableIndex = value

            ' Related objects get the PC index as a record count (offset divided by record size),
            ' not as a byte offset. This differs from the PCTableIndex setter, which sends the
            ' offset.
            UpdateRelatedTable(ScalesObjectPreferences.PCIndex, m_intCurrentPCIndex / m_intRecordSize)
            UpdateRelatedTable(ScalesObjectPreferences.NOFRecordsToRead, m_intTotalNofRecordsToComplete)
            UpdateRelatedTable(ScalesObjectPreferences.ControllerIndex, value)
            UpdateRelatedTable(ScalesObjectPreferences.GrowthDayAtControllerBufferFirstEntry, m_intCalcGrowthDayAtControllerBufferFirstEntry)
            UpdateRelatedTable(ScalesObjectPreferences.ControllerIndexAtFirstBufferEntry, m_intControllerIndexAtFirstBufferEntry)
        End Set
        Get
            Return MyBase.CurrentControllerTableIndex
        End Get
    End Property

    ''' <summary>
    ''' Moves to the next record. The calculation offset and the controller buffer offset each grow
    ''' by one record size, and the remaining count drops by one.
    ''' </summary>
    Protected Overrides Sub AdvancedOffsetsAndGrowthDay()
        MyBase.m_intCalcIndexA += m_intRecordSize
        m_intTotalNofRecordsToComplete -= 1

        ' Growth day is the record count reached by the calculation offset. If the offset reaches
        ' 5 record sizes, the growth day is 5. The record index is set to the same value.
        m_objHistoryRecord.GrowthDay = (m_intCalcIndexA / m_intRecordSize)
        m_intControllerBufferIndex += m_intRecordSize
        m_objHistoryRecord.RecordIndex = m_objHistoryRecord.GrowthDay

        ' When the last pending record is reached, the growth day of that record is stored as the
        ' current PC index.
        If m_intTotalNofRecordsToComplete = 0 Then m_intCurrentPCIndex = m_objHistoryRecord.GrowthDay
    End Sub

    ''' <summary>
    ''' Applies one value to the chosen property of every related object. The enum selects which
    ''' property. With no related objects, nothing happens.
    ''' </summary>
    Private Sub UpdateRelatedTable(ByVal PreferenceToUpdate As ScalesObjectPreferences, ByVal Value As Object)
        For idx As Integer = 0 To _RelatedObjects.Count - 1
            Select Case PreferenceToUpdate
                Case ScalesObjectPreferences.PCIndex
                    _RelatedObjects.Item(idx).PCIndex = Value
                Case ScalesObjectPreferences.ControllerIndex
                    _RelatedObjects.Item(idx).ControllerIndex = Value
                Case ScalesObjectPreferences.GrowthDayAtControllerBufferFirstEntry
                    _RelatedObjects.Item(idx).CalcGrowthDayAtControllerBufferFirstEntry = Value
                Case ScalesObjectPreferences.CommandID
                    _RelatedObjects.Item(idx).TableCmd = Value
                Case ScalesObjectPreferences.NOFRecordsToRead
                    _RelatedObjects.Item(idx).NOFRecordsToRead = Value
                Case ScalesObjectPreferences.ControllerIndexAtFirstBufferEntry
                    _RelatedObjects.Item(idx).ControllerIndexAtFirstBufferEntry = Value
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Must run after AdvancedOffsetsAndGrowthDay, because each related object is asked for its
    ''' data at the record's current growth day. Each object's data is written into the slot of that
    ''' object's ScaleType.
    ''' </summary>
    Private Sub GetRestScaleData()
        Dim ScaleData As ScaleControllerData

        For idx As Integer = 0 To _RelatedObjects.Count - 1
            ScaleData = _RelatedObjects.Item(idx).ScaleData(m_objHistoryRecord.GrowthDay)
            m_objHistoryRecord.UpdateData(_RelatedObjects.Item(idx).ScaleType, ScaleStructMember.CV, ScaleData.CV)
            m_objHistoryRecord.UpdateData(_RelatedObjects.Item(idx).ScaleType, ScaleStructMember.Uniformity, ScaleData.Uniformity)
            m_objHistoryRecord.UpdateData(_RelatedObjects.Item(idx).ScaleType, ScaleStructMember.NumOfWeights, ScaleData.NumOfWeights)
            m_objHistoryRecord.UpdateData(_RelatedObjects.Item(idx).ScaleType, ScaleStructMember.StandardDev, ScaleData.StandardDev)
            m_objHistoryRecord.UpdateData(_RelatedObjects.Item(idx).ScaleType, ScaleStructMember.Weight, ScaleData.Weight)
        Next
    End Sub

    ''' <summary>
    ''' Takes the oldest queued record and writes it as one new row: identifiers first, then the
    ''' Common group, then each scale up to m_enumToScale.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The record index of each added row is also kept in m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        Dim m_CurrScaleData As ScaleControllerData

        ' Runs once, for Common only, using the same column-writing steps as the per-scale loop
        ' below.
        For m_enumScaleIndexer = ScalesTypes.Common To ScalesTypes.Common
            m_CurrScaleData = m_objQueueRecord.ScalesData(m_enumScaleIndexer)
            m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_CV") = m_CurrScaleData.CV
            m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_Uniformity") = m_CurrScaleData.Uniformity
            m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_NumOfWeights") = m_CurrScaleData.NumOfWeights
            ' StandardDev is divided by 1000 before view conversion, so a raw 250 enters as 0.25.
            ' Weight, StandardDev and daily gain are stored as text with three decimals.
            m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_StandardDev") = String.Format("{0:0.000}", WeightToViewNoFormat(m_CurrScaleData.StandardDev / 1000))
            m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_Weight") = String.Format("{0:0.000}", WeightToViewNoFormat(m_CurrScaleData.Weight))
            m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_DailyGain") = String.Format("{0:0.000}", WeightToViewNoFormat(m_objQueueRecord.DailyGain(m_enumScaleIndexer)))

            ' In Sexed mode, once Scale2Male1 has been written the indexer is set to Male2 before
            ' the loop's own step. This keeps the Female2 and Male2 groups from being written.
            If (m_enumScaleMode = ScaleMode.Sexed) And (m_enumScaleIndexer = ScalesTypes.Scale2Male1) Then m_enumScaleIndexer = ScalesTypes.Male2
        Next

        With Me
            ' The With block lets the loop use the m_enumScaleIndexer field as its counter.
            For .m_enumScaleIndexer = ScalesTypes.Scale1Female1 To .m_enumToScale
                m_CurrScaleData = m_objQueueRecord.ScalesData(m_enumScaleIndexer)
                m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_CV") = m_CurrScaleData.CV
                m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_Uniformity") = m_CurrScaleData.Uniformity
                m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_NumOfWeights") = m_CurrScaleData.NumOfWeights
                m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_StandardDev") = String.Format("{0:0.000}", WeightToViewNoFormat(m_CurrScaleData.StandardDev / 1000))
                m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_Weight") = String.Format("{0:0.000}", WeightToViewNoFormat(m_CurrScaleData.Weight))
                m_objTableRecordToAdd.Item(m_enumScaleIndexer.ToString & "_DailyGain") = String.Format("{0:0.000}", WeightToViewNoFormat(m_objQueueRecord.DailyGain(m_enumScaleIndexer)))

                If (m_enumScaleMode = ScaleMode.Sexed) And (m_enumScaleIndexer = ScalesTypes.Scale2Male1) Then m_enumScaleIndexer = ScalesTypes.Male2
            Next
        End With

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' Reads one scale entry from conv_buf. Index is passed ByRef to every call, so the read order
    ''' CV, Uniformity, NumOfWeights, StandardDev, Weight sets the layout expected in the buffer.
    ''' </summary>
    Private Function GetScaleDataFromBuffer(ByRef Index As Integer) As ScaleControllerData
        Dim t_Data As ScaleControllerData

        ElementConverterA(conv_buf, t_Data.CV, DataDirection.Convertion, Index)
        ElementConverterA(conv_buf, t_Data.Uniformity, DataDirection.Convertion, Index)
        ElementConverterA(conv_buf, t_Data.NumOfWeights, DataDirection.Convertion, Index)
        ElementConverterA(conv_buf, t_Data.StandardDev, DataDirection.Convertion, Index)
        ElementConverterA(conv_buf, t_Data.Weight, DataDirection.Convertion, Index)

        Return t_Data
    End Function

    ''' <summary>
    ''' Rebuilds the translated header list for the current mode. Keys are the mode's header key
    ''' followed by the column number, from 0 to the mode's column count minus 1. For an unknown
    ''' mode both lists are left empty.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumnsNames()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        If m_enumScaleMode = ScaleMode.UN_KNOWN Then Return
        For i As Integer = 0 To m_listIntNOFColumnsPerScaleMode(m_enumScaleMode) - 1
            m_strListLanguageColumnsNames.Add(CStr(Language(m_listStrMultiLanguageFileColumnsKey(m_enumScaleMode) & i)))
        Next
        ' The header list is stored under the table name as its key.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' Works out the gain of every scale in the current record against the weights saved from the
    ''' previous record. It must run before UpdateLastDailyGain overwrites those weights.
    ''' </summary>
    Private Sub CalculateDailyGain()
        For m_enumScaleIndexer As ScalesTypes = ScalesTypes.Scale1Female1 To ScalesTypes.Common
            m_objHistoryRecord.CalculateDailyGain(m_enumScaleIndexer, m_ListSngLastDailyGainValue(m_enumScaleIndexer))
        Next
    End Sub

    ''' <summary>
    ''' Saves this record's weights as the baseline for the next record's gain.
    ''' </summary>
    Private Sub UpdateLastDailyGain()
        For m_enumScaleIndexer As ScalesTypes = ScalesTypes.Scale1Female1 To ScalesTypes.Common
            m_ListSngLastDailyGainValue(m_enumScaleIndexer) = m_objHistoryRecord.Weight(m_enumScaleIndexer)
        Next
    End Sub

    ''' <summary>
    ''' Adds any missing Female2 and Male2 column groups. When a column was added, it sets the five
    ''' value columns of every existing row to 0; the daily gain column is not filled.
    ''' </summary>
    Private Sub CheckAndAddMIXEDColumns()
        Dim SomeColumnsWhereAdded As Boolean = False

        For m_enumScaleIndexer = ScalesTypes.Female2 To ScalesTypes.Male2
            For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                If Not m_dtObjTableDB.Columns.Contains(m_enumScaleIndexer.ToString & m_listStrScaleTableColumnsSuffix(i)) Then
                    SomeColumnsWhereAdded = True
                    m_dtObjTableDB.Columns.Add(m_enumScaleIndexer.ToString & m_listStrScaleTableColumnsSuffix(i))
                End If
            Next
        Next

        If SomeColumnsWhereAdded Then
            For i As Integer = 0 To m_dtObjTableDB.Rows.Count - 1
                For m_enumScaleIndexer As ScalesTypes = ScalesTypes.Female2 To ScalesTypes.Male2
                    m_dtObjTableDB.Rows.Item(i)(m_enumScaleIndexer.ToString & "_CV") = 0
                    m_dtObjTableDB.Rows.Item(i)(m_enumScaleIndexer.ToString & "_Uniformity") = 0
                    m_dtObjTableDB.Rows.Item(i)(m_enumScaleIndexer.ToString & "_NumOfWeights") = 0
                    m_dtObjTableDB.Rows.Item(i)(m_enumScaleIndexer.ToString & "_StandardDev") = 0
                    m_dtObjTableDB.Rows.Item(i)(m_enumScaleIndexer.ToString & "_Weight") = 0
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Requires at least one row, since LastRow is read at once. The TableDB setter checks this
    ''' before calling.
    ''' </summary>
    Private Sub CheckAndAddDailyGainColumns()
        Dim SomeColumnsWhereAdded As Boolean = False
        Dim DailyGainArr(4) As Single
        Dim LastRow As DataRow = m_dtObjTableDB.Rows(m_dtObjTableDB.Rows.Count - 1)
        Dim res As Single

        With Me
            ' For each scale whose gain column is missing, the column is added right after its _CV
            ' column. Where the column already exists, the last row's weight seeds the baseline
            ' for the next incoming record's gain, unless that weight is DBNull.
            For .m_enumScaleIndexer = ScalesTypes.Scale1Female1 To .m_enumToScale
                If Not m_dtObjTableDB.Columns.Contains(.m_enumScaleIndexer.ToString & "_DailyGain") Then
                    SomeColumnsWhereAdded = True
                    m_dtObjTableDB.Columns.Add(.m_enumScaleIndexer.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(.m_enumScaleIndexer.ToString & "_CV") + 1)
                Else
                    If Not LastRow.Item(.m_enumScaleIndexer.ToString & "_Weight") Is System.DBNull.Value Then
                        .m_ListSngLastDailyGainValue(.m_enumScaleIndexer) = LastRow.Item(.m_enumScaleIndexer.ToString & "_Weight")
                    End If
                End If
            Next
        End With

        ' The Common gain column is checked separately because the loop above covers only
        ' Scale1Female1 to m_enumToScale.
        If Not m_dtObjTableDB.Columns.Contains(ScalesTypes.Common.ToString & "_DailyGain") Then
            SomeColumnsWhereAdded = True
            m_dtObjTableDB.Columns.Add(ScalesTypes.Common.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Common.ToString & "_CV") + 1)
        End If

        ' Row 0 keeps an empty gain. Each later row is its weight minus the previous row's weight,
        ' for example 0.500 then 0.560 gives 0.060. Scales without a _Weight column are
        ' skipped.
        If SomeColumnsWhereAdded Then
            ' Row 0's weights are the first baseline. Female2 and Male2 are read only if their
            ' weight columns exist, since Sexed tables may lack them.
            DailyGainArr(ScalesTypes.Scale1Female1) = m_dtObjTableDB.Rows.Item(0).Item(ScalesTypes.Scale1Female1.ToString & "_Weight")
            DailyGainArr(ScalesTypes.Scale2Male1) = m_dtObjTableDB.Rows.Item(0).Item(ScalesTypes.Scale2Male1.ToString & "_Weight")
            If m_dtObjTableDB.Columns.Contains(ScalesTypes.Female2.ToString & "_Weight") Then DailyGainArr(ScalesTypes.Female2) = m_dtObjTableDB.Rows.Item(0).Item(ScalesTypes.Female2.ToString & "_Weight")
            If m_dtObjTableDB.Columns.Contains(ScalesTypes.Male2.ToString & "_Weight") Then DailyGainArr(ScalesTypes.Male2) = m_dtObjTableDB.Rows.Item(0).Item(ScalesTypes.Male2.ToString & "_Weight")
            DailyGainArr(ScalesTypes.Common) = m_dtObjTableDB.Rows.Item(0).Item(ScalesTypes.Common.ToString & "_Weight")

            For r As Integer = 1 To m_dtObjTableDB.Rows.Count - 1
                For c As ScalesTypes = ScalesTypes.Scale1Female1 To ScalesTypes.Common
                    If Not m_dtObjTableDB.Columns.Contains(c.ToString & "_Weight") Then Continue For
                    res = m_dtObjTableDB.Rows.Item(r).Item(c.ToString & "_Weight") - DailyGainArr(c)
                    m_dtObjTableDB.Rows.Item(r).Item(c.ToString & "_DailyGain") = String.Format("{0:0.000}", res)

                    DailyGainArr(c) = m_dtObjTableDB.Rows.Item(r).Item(c.ToString & "_Weight")
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Sets the last scale for the mode and sends the command ID to the related objects. It then
    ''' builds the column name list in a fixed order (GrowthDay, RecordIndex, the Common group, then
    ''' each scale group) before the table and headers are created.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_enumToScale = ScalesTypes.Scale2Male1
        If m_enumScaleMode = ScaleMode.Mixed Then m_enumToScale = ScalesTypes.Male2

        UpdateRelatedTable(ScalesObjectPreferences.CommandID, m_intTableCommandID)

        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.AddRange(New String() {"GrowthDay", "RecordIndex"})

        ' Runs for Common only. Besides adding its columns, it resets Common's daily gain baseline
        ' to 0, so the first record's gain equals its weight.
        For m_enumScaleIndexer = ScalesTypes.Common To ScalesTypes.Common
            m_ListSngLastDailyGainValue(m_enumScaleIndexer) = 0
            For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                m_strListDBTableColumnsNames.Add(m_enumScaleIndexer.ToString & m_listStrScaleTableColumnsSuffix(i))
            Next
        Next

        With Me
            For .m_enumScaleIndexer = ScalesTypes.Scale1Female1 To .m_enumToScale
                .m_ListSngLastDailyGainValue(.m_enumScaleIndexer) = 0
                For i As Integer = 0 To .m_listStrScaleTableColumnsSuffix.Count - 1
                    m_strListDBTableColumnsNames.Add(.m_enumScaleIndexer.ToString & .m_listStrScaleTableColumnsSuffix(i))
                Next
            Next
        End With

        ' Column names must be complete before this call, and the mode must be known before
        ' SetLanguageColumnsNames runs.
        CreateHistoryDBTable()

        SetLanguageColumnsNames()
    End Sub

    ''' <summary>
    ''' Builds one history record for each record in the block and queues it for
    ''' AddReceivedRecordToDB. The data_direction argument is not used here.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' StartOffset is declared once outside the loop and passed ByRef on each read, so each
        ' record continues from where the previous read left off.
        Dim StartOffset As Integer = 1
        Dim m_CurrScaleData As ScaleControllerData

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            Try
                m_objHistoryRecord = New ScaleHistoryRecordData(4)
                m_CurrScaleData = GetScaleDataFromBuffer(StartOffset)
                m_objHistoryRecord.UpdateData(ScalesTypes.Scale1Female1, ScaleStructMember.CV, m_CurrScaleData.CV)
                m_objHistoryRecord.UpdateData(ScalesTypes.Scale1Female1, ScaleStructMember.Uniformity, m_CurrScaleData.Uniformity)
                m_objHistoryRecord.UpdateData(ScalesTypes.Scale1Female1, ScaleStructMember.NumOfWeights, m_CurrScaleData.NumOfWeights)
                m_objHistoryRecord.UpdateData(ScalesTypes.Scale1Female1, ScaleStructMember.StandardDev, m_CurrScaleData.StandardDev)
                m_objHistoryRecord.UpdateData(ScalesTypes.Scale1Female1, ScaleStructMember.Weight, m_CurrScaleData.Weight)

                ' Growth day is set here, between reading this scale's data and asking the related
                ' objects for their data at that day.
                AdvancedOffsetsAndGrowthDay()

                GetRestScaleData()
                CalculateDailyGain()
                UpdateLastDailyGain()

                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                WriteErrorToFile("HistoryScale", "CopyData",
                                 m_intControllerID, m_intTableCommandID, ex.ToString,
                                 0, False, "", False)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Column count comes from the per-mode list, so it leaves out RecordIndex, matching the table
    ''' built for display.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = m_listIntNOFColumnsPerScaleMode(m_enumScaleMode)
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
    End Sub

    ''' <summary>
    ''' Display works on a copy. RecordIndex is removed, and in Sexed mode any Female2 or Male2
    ''' columns, for example from an earlier Mixed table, are removed too.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim TmpDataTable As DataTable = m_dtObjTableDB.Copy

        TmpDataTable.Columns.Remove("RecordIndex")

        If m_enumScaleMode = ScaleMode.Sexed Then
            For m_enumScaleIndexer As ScalesTypes = ScalesTypes.Female2 To ScalesTypes.Male2
                For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                    If TmpDataTable.Columns.Contains(m_enumScaleIndexer.ToString & m_listStrScaleTableColumnsSuffix(i)) Then TmpDataTable.Columns.Remove(m_enumScaleIndexer.ToString & m_listStrScaleTableColumnsSuffix(i))
                Next
            Next
        End If
        dg_table.Copy(TmpDataTable.Copy)
    End Sub

    ''' <summary>
    ''' Centres every column and sets its header from the translated list by position. The first
    ''' column is frozen with a wider divider, and the grid is read-only. Any error, such as fewer
    ''' headers than columns, is shown in a message box and returns False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim j As Integer
        Dim i As Integer = 1

        Try
            For j = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(j) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns.Item(j).HeaderText = m_strListLanguageColumnsNames.Item(j)
            Next

            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True
            dg_display.TheDataGrid.Columns.Item(0).DividerWidth = 3

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Charts a copy of the grid's current table with the given title and file path. It returns
    ''' True once the chart is shown.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, _
                                        ByVal form_title As String) As Boolean
        Dim tmpTable As New DataTable

        tmpTable = dg_table.GetDataTable.Copy

        m_objChart = New Chart(tmpTable, form_title, file_path, TableCaption, 15, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()

        Return True
    End Function

    ''' <summary>
    ''' Chooses which related-object property UpdateRelatedTable sets.
    ''' </summary>
    Private Enum ScalesObjectPreferences
        PCIndex
        ControllerIndex
        GrowthDayAtControllerBufferFirstEntry
        NOFRecordsToRead
        CommandID
        ControllerIndexAtFirstBufferEntry
    End Enum

End Class
