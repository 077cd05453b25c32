' Decodes scale-history records from a controller's byte buffer, works out each scale's daily
' gain, and turns the records into rows of a DataTable whose columns depend on the scale mode.
' CopyData picks a byte layout by MemoryVersion. It reads each record's growth day, record index
' and per-scale statistics through GetScaleData, derives daily gain from the weight last seen for
' that scale, and queues the record. AddReceivedRecordToDB later takes one queued record at a time
' and writes formatted values into a new row. InitializeTable builds the per-mode column names
' before CreateHistoryDBTable and SetLanguageColumns run, and the headers and column counts are
' looked up by ScaleMode value. Assigning a stored table through TableDB adds any missing
' _DailyGain columns and reseeds the shared m_ListSngLastWeightValue from the table's last row.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports ZalviNo
Imports Dundas.Charting.WinControl
Imports System.Math

''' <summary>
''' Every per-scale value is addressed through a ScalesTypes number: arrays are indexed by it, and
''' column names are built from its ToString plus one of the suffixes in
''' m_listStrScaleTableColumnsSuffix, e.g. Common_Weight or Scale2_Male1_DailyGain.
''' </summary>
Public Class HistoryScalesVer23
    Inherits cPlatinumProHistoryTable

    ''' <summary>
    ''' Last ScalesTypes member whose columns InitializeTable adds in the eight-scale modes:
    ''' Scale4_Male2 (3) for sexed, Male4 (7) for mixed; the other modes leave it unset.
    ''' </summary>
    Dim m_enumToScale As ScalesTypes
    ''' <summary>
    ''' Per-scale column suffixes; their order sets the column order inside each scale group.
    ''' _DailyGain must stay last, because CheckAndAddMIXEDColumns stops at Count - 2 to leave it
    ''' out, and CheckAndAddDailyGainColumns puts it right after _CV, which only matches this list
    ''' while _CV sits directly before it.
    ''' </summary>
    Dim m_listStrScaleTableColumnsSuffix As New List(Of String)({"_Weight", "_NumOfWeights", "_StandardDev", "_Uniformity", "_CV", "_DailyGain"})
    ''' <summary>
    ''' Nine slots (upper bound TotalScales - 1 = 8), one per ScalesTypes value from Scale1_Female1
    ''' to Common; InitializeTable zeroes the slots of the scales whose columns it adds.
    ''' </summary>
    Dim m_ListSngLastDailyGainValue(ScalesTypes.TotalScales - 1) As Single
    ''' <summary>
    ''' Previous weight of each scale, kept across CopyData calls so the first record of a block is
    ''' still compared with the last record of the block before. It is set from raw weights in the
    ''' daily-gain methods, and from the table's displayed weight text in
    ''' CheckAndAddDailyGainColumns.
    ''' </summary>
    Dim m_ListSngLastWeightValue(ScalesTypes.TotalScales - 1) As Single
    ''' <summary>
    ''' Header key prefixes indexed by the ScaleMode value, so their order must follow that enum;
    ''' SetLanguageColumns appends the column number to form each key.
    ''' </summary>
    Dim m_listStrMultiLanguageFileColumnsKey As List(Of String) = New List(Of String)({"ScaleHistoryColumnsHeader_SexedNew", _
                                                                                 "ScaleHistoryColumnsHeader_MixedNew", _
                                                                                 "ScaleHistoryColumnsHeader_Female", _
                                                                                  "ScaleHistoryColumnsHeader_Male"})
    ''' <summary>
    ''' Displayed column count per ScaleMode value: six suffixes times the scale groups the mode
    ''' shows, plus one. Mixed shows Common and eight scales, 9 × 6 + 1 = 55; the other modes show
    ''' Common and four scales, 5 × 6 + 1 = 31.
    ''' </summary>
    Dim m_listIntNOFColumnsPerScaleMode As New List(Of Integer)
    ''' <summary>
    ''' True from the moment a stored table with rows is assigned until the end of CopyDataVer2;
    ''' while set, CalculateDailyGainLastRow multiplies the seeded last weight by 1000 before
    ''' subtracting.
    ''' </summary>
    Dim Refresh_Weight_WithoutDB As Boolean
    Sub New()
        MyBase.New()
        Me._ShowColumnsHeader = True
        ' A throwaway record with nine scale slots, created only so its byte size can be measured;
        ' it is disposed at the end of the constructor.
        Me.m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.TotalScales - 1)
        Me.struct_size = Utilities.sizeof(m_objHistoryRecord)
        Me.m_strTableName = "Scale History"
        Me.select_last_row = True
        ' Gives 31, 55, 31 and 31 in ScaleMode order; InitializeTable later replaces these with
        ' the same literal numbers, so both places must change together.
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 5 + 1)
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 9 + 1)
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 5 + 1)
        m_listIntNOFColumnsPerScaleMode.Add(m_listStrScaleTableColumnsSuffix.Count * 5 + 1)
        ' The record size given to the base class is the measured structure size.
        Me.m_intRecordSize = struct_size
        Me.m_intTableCommandID = 96
        Utilities.DisposeObject(m_objHistoryRecord)
    End Sub
    ''' <summary>
    ''' The getter passes straight through; only the setter adds behaviour.
    ''' </summary>
    Public Overrides Property TableDB As DataTable
        Get
            Return MyBase.TableDB
        End Get
        Set(ByVal value As DataTable)
            MyBase.TableDB = value
            ' CheckAndAddDailyGainColumns works on m_dtObjTableDB and reads its last row, so it
            ' runs only after the base assignment, and only when the table is not Nothing and has
            ' rows.
            If Not value Is Nothing Then
                ' A nonzero row count converts to True here.
                If value.Rows.Count Then
                    CheckAndAddDailyGainColumns()
                End If
            End If
        End Set
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Each mode's column list starts with the Common group and continues with the scales it
        ' shows, and this order is the column order of the created table. UnscheduledScaleMode has
        ' no case here and gets no scale columns.
        Select Case m_enumScaleMode
            Case ScaleMode.EightScalesSexed, ScaleMode.EightScalesMixed
                ' Eight-scales-sexed shows scales 0 to 3, and the mixed mode runs up to Male4.
                m_enumToScale = ScalesTypes.Scale4_Male2
                If m_enumScaleMode = ScaleMode.EightScalesMixed Then m_enumToScale = ScalesTypes.Male4
                ' A loop that runs once and adds the Common group first, Common_Weight through
                ' Common_DailyGain.
                For index As ScalesTypes = ScalesTypes.Common To ScalesTypes.Common
                    m_ListSngLastDailyGainValue(index) = 0
                    For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                        m_strListDBTableColumnsNames.Add(index.ToString & m_listStrScaleTableColumnsSuffix(i))
                    Next
                Next
                For index As ScalesTypes = ScalesTypes.Scale1_Female1 To m_enumToScale
                    m_ListSngLastDailyGainValue(index) = 0

                    For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                        m_strListDBTableColumnsNames.Add(index.ToString & m_listStrScaleTableColumnsSuffix(i))
                    Next
                Next
            Case ScaleMode.FourScalesSexed
                For index As ScalesTypes = ScalesTypes.Common To ScalesTypes.Common
                    m_ListSngLastDailyGainValue(index) = 0

                    For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                        m_strListDBTableColumnsNames.Add(index.ToString & m_listStrScaleTableColumnsSuffix(i))
                    Next
                Next
                ' Step 2 from 0 visits Scale1_Female1, Scale3_Female2, Female3 and Female4 (0, 2,
                ' 4, 6).
                For index As ScalesTypes = ScalesTypes.Scale1_Female1 To 6 Step 2
                    m_ListSngLastDailyGainValue(index) = 0

                    For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                        m_strListDBTableColumnsNames.Add(index.ToString & m_listStrScaleTableColumnsSuffix(i))
                    Next
                Next
            Case ScaleMode.OneScaleSexed
                For index As ScalesTypes = ScalesTypes.Common To ScalesTypes.Common
                    m_ListSngLastDailyGainValue(index) = 0

                    For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1

                        m_strListDBTableColumnsNames.Add(index.ToString & m_listStrScaleTableColumnsSuffix(i))
                    Next
                Next
                ' Step 2 from 1 visits Scale2_Male1, Scale4_Male2, Male3 and Male4 (1, 3, 5, 7).
                For index As ScalesTypes = ScalesTypes.Scale2_Male1 To 7 Step 2
                    m_ListSngLastDailyGainValue(index) = 0

                    For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                        m_strListDBTableColumnsNames.Add(index.ToString & m_listStrScaleTableColumnsSuffix(i))
                    Next
                Next
        End Select
        ' Resets the counts to 31, 55, 31 and 31 in ScaleMode order; SetLanguageColumns and
        ' SetRowsAndColsNum index this list by mode.
        m_listIntNOFColumnsPerScaleMode.Clear()
        m_listIntNOFColumnsPerScaleMode.Add(31)
        m_listIntNOFColumnsPerScaleMode.Add(55)
        m_listIntNOFColumnsPerScaleMode.Add(31)
        m_listIntNOFColumnsPerScaleMode.Add(31)

        Me.m_strListOrganiseColumnsToIgnore.AddRange({"GROWTHDAY"})
        ' The column names must be complete before the table is created, and the headers are built
        ' after it from the per-mode count.
        CreateHistoryDBTable()
        Me.SetLanguageColumns()
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Memory version 23 and later is read as nine consecutive scale blocks; older versions use
        ' the layout that has a gap in eight-scales-sexed mode.
        If MyBase.MemoryVersion >= 23 Then
            CopyDataVer2(data_direction)
        Else
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Decoder for the older layout: it reads m_intNofRecordsInBlock records from conv_buf into
    ''' m_objRecordsQueue.
    ''' </summary>
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' Byte offset into conv_buf, advanced by every ElementConverterA and GetScaleData call and
        ' not reset between records, so the records are read back to back.
        Dim index As Integer = 0
        For i As Integer = 0 To Me.m_intNofRecordsInBlock - 1
            Try
                ' A fresh record on each pass, so any scale slot that isn't read keeps a zero
                ' weight and a zero gain.
                m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.TotalScales - 1)
                ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
                ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
                ' Scale blocks are read in ScalesTypes order, 0 through Common (8); that order
                ' must match the controller's record layout.
                For j As ScalesTypes = ScalesTypes.Scale1_Female1 To ScalesTypes.Common
                    GetScaleData(m_objHistoryRecord.ControllerScaleData(j), index)
                    ' With a single record in the block, the last-row variant is used; it skips
                    ' zero weights and honours Refresh_Weight_WithoutDB.
                    If m_intNofRecordsInBlock = 1 Then
                        CalculateDailyGainLastRow(j)
                    Else
                        CalculateDailyGain(j)
                    End If
                    ' In eight-scales-sexed mode the offset jumps over two scale blocks after
                    ' scale 3, and j is set to Male4, so Next moves on to Common. Trace: read 0 to
                    ' 3, skip 2 × the block size, read Common; slots 4 to 7 stay zero.
                    If m_enumScaleMode = ScaleMode.EightScalesSexed And j = ScalesTypes.Scale4_Male2 Then
                        Dim obj_currentindex As Integer = index
                        index = obj_currentindex + Utilities.sizeof(m_objHistoryRecord.ControllerScaleData(j)) * 2
                        j = ScalesTypes.Male4
                    End If
                Next
            Catch ex As Exception
                ' A read failure is logged and that record is not queued.
                WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
                DisposeObject(m_objHistoryRecord)
                ' A failed read leaves the offset where it stopped, and the next record is read
                ' from there.
                Continue For
            End Try
            Try
                ' After the loop this holds the RecordIndex of the last record that reached the
                ' queue.
                Me.m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
                ' A queueing failure ends the whole block: it is logged, then thrown again as a
                ' new exception whose message is the original text.
                Throw New Exception(ex.ToString)
            End Try
            DisposeObject(m_objHistoryRecord)
        Next

    End Sub
    ''' <summary>
    ''' Decoder for version 23: the same flow as CopyDataVer1 but with no gap in any mode, and it
    ''' clears Refresh_Weight_WithoutDB at the end.
    ''' </summary>
    Public Sub CopyDataVer2(ByVal data_direction As DataDirection)
        Dim index As Integer = 0
        For i As Integer = 0 To Me.m_intNofRecordsInBlock - 1
            Try
                m_objHistoryRecord = New ScaleHistoryRecordData(ScalesTypes.TotalScales - 1)
                ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, index)
                ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
                ' All nine scale blocks are read one after another, whatever the mode.
                For j As ScalesTypes = ScalesTypes.Scale1_Female1 To ScalesTypes.Common
                    GetScaleData(m_objHistoryRecord.ControllerScaleData(j), index)
                    If m_intNofRecordsInBlock = 1 Then
                        CalculateDailyGainLastRow(j)
                    Else
                        CalculateDailyGain(j)
                    End If
                Next
            Catch ex As Exception
                WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
                DisposeObject(m_objHistoryRecord)
                Continue For
            End Try
            Try
                Me.m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                WriteErrorToFile("HistoryScale", "CopyData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
                Throw New Exception(ex.ToString)
            End Try
            DisposeObject(m_objHistoryRecord)
        Next
        ' Cleared only after a whole version-23 block, so the ×1000 rescale applies only within
        ' the first such block after a stored table is assigned; CopyDataVer1 never clears it.
        Refresh_Weight_WithoutDB = False

    End Sub
    ''' <summary>
    ''' Field order must match the controller's byte layout. index is ByRef, so the caller's offset
    ''' advances. It always converts from bytes to record, whatever direction CopyData was given,
    ''' and failures are logged and thrown on.
    ''' </summary>
    Private Sub GetScaleData(ByRef OutputRecordData As ControllerScaleHistoryData, ByRef index As Integer)
        Try
            ElementConverterA(conv_buf, OutputRecordData.Type, DataDirection.FromByteArrayToRecord, index)
            ElementConverterA(conv_buf, OutputRecordData.CV, DataDirection.FromByteArrayToRecord, index)
            ElementConverterA(conv_buf, OutputRecordData.Uniformity, DataDirection.FromByteArrayToRecord, index)
            ElementConverterA(conv_buf, OutputRecordData.NumOfWeights, DataDirection.FromByteArrayToRecord, index)
            ElementConverterA(conv_buf, OutputRecordData.StandardDev, DataDirection.FromByteArrayToRecord, index)
            ElementConverterA(conv_buf, OutputRecordData.Weight, DataDirection.FromByteArrayToRecord, index)
        Catch ex As Exception
            WriteErrorToFile("HistoryScale", "GetScaleData", Me.m_intControllerID, Me.m_intTableCommandID, ex.ToString, 0, False, "", False)
            ' Rethrown as it is, so CopyData's Catch logs it a second time and skips the record.
            Throw
        End Try
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        ' Indexed by the ScaleMode value, so the list order must follow that enum; the count
        ' matches the header count built in SetLanguageColumns.
        m_intTableTotalColumns = m_listIntNOFColumnsPerScaleMode(m_enumScaleMode)
        m_intTableTotalRows = Me.m_dtObjTableDB.Rows.Count
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim temp_dt As DataTable = m_dtObjTableDB.Copy
        ' RecordIndex is dropped from a copy only, so m_dtObjTableDB keeps it while the grid
        ' doesn't show it; the other columns reach the grid in table order.
        temp_dt.Columns.Remove("RecordIndex")
        dg_table.Copy(temp_dt.Copy)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_index As Integer
        Dim ret_value As Boolean

        Try
            ' Headers are taken by position from the language list, so it must hold at least
            ' m_intTableTotalColumns entries; any exception here, a missing entry included, is
            ' shown in a message box and the method returns False.
            For col_index = 0 To Me.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(col_index).HeaderText = m_strListLanguageColumnsNames(col_index)
                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True
            ' The first column stays in view while scrolling sideways, with a 3-pixel divider
            ' setting it off.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3
            ret_value = True


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Scale History::DisplayDataGridVer1")
            ret_value = False
        End Try
        Return ret_value
    End Function
    Protected Overrides Sub SetLanguageColumns()
        ' Both lists are cleared first, so a rerun rebuilds them and the keyed Add below doesn't
        ' meet an entry already stored under the table name.
        Me.m_strListLanguageColumnsNames.Clear()
        Me.m_strKeyListLanguageColumnsNames.Clear()
        ' UnscheduledScaleMode leaves both lists empty.
        If Me.m_enumScaleMode = ScaleMode.UnscheduledScaleMode Then Return
        For index As Integer = 0 To m_listIntNOFColumnsPerScaleMode(m_enumScaleMode) - 1
            ' The key is the mode's prefix plus the column number; for ScaleMode value 1 that is
            ' ScaleHistoryColumnsHeader_MixedNew0 through ScaleHistoryColumnsHeader_MixedNew54,
            ' one for each of its 55 columns.
            Me.m_strListLanguageColumnsNames.Add(Language(m_listStrMultiLanguageFileColumnsKey(Me.m_enumScaleMode) & index))

        Next
        Me.m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    ''' <summary>
    ''' Turns the oldest queued record into a table row; every column name it writes must exist, so
    ''' InitializeTable must have run for the current mode.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim j As ScalesTypes
        ' Three decimals by default and two when the unit is Kg; only the _StandardDev, _Weight
        ' and _DailyGain texts use it.
        Dim Format_weight As String = "{0:0.000}"
        If Me.weight_unit = WeightUnits.Kg Then Format_weight = "{0:0.00}"
        ' One queued record is consumed per call.
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' Val parses the stored RecordIndex back into a number for the list of added indexes.
        Me.m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))
        ' CV, Uniformity and NumOfWeights are stored raw. Weight, standard deviation and daily
        ' gain are divided by 1000, passed through WeightToViewNoFormat and stored as formatted
        ' text; VB's / gives a floating result, so 2345 becomes 2.345, not 2.
        Select Case Me.m_enumScaleMode
            Case ScaleMode.EightScalesSexed
                ' This mode reads controller slots 0, 2, 4 and 6 (Scale1_Female1, Scale3_Female2,
                ' Female3, Female4) and writes them into the columns of scales 0 to 3, so slot 2's
                ' data lands in the Scale2_Male1 columns. Each column group's daily gain comes
                ' from the same slot as its weight.
                Dim ScaleHistoryTemp As ControllerScaleHistoryData = m_objQueueRecord.ControllerScaleData(ScalesTypes.Scale1_Female1)
                m_objTableRecordToAdd.Item(ScalesTypes.Scale1_Female1.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Scale1_Female1.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Scale1_Female1.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Scale1_Female1.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale1_Female1.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale1_Female1.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Scale1_Female1) / 1000))

                ScaleHistoryTemp = m_objQueueRecord.ControllerScaleData(ScalesTypes.Scale3_Female2)
                m_objTableRecordToAdd.Item(ScalesTypes.Scale2_Male1.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Scale2_Male1.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Scale2_Male1.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Scale2_Male1.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale2_Male1.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale2_Male1.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Scale3_Female2) / 1000))

                ScaleHistoryTemp = m_objQueueRecord.ControllerScaleData(ScalesTypes.Female3)
                m_objTableRecordToAdd.Item(ScalesTypes.Scale3_Female2.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Scale3_Female2.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Scale3_Female2.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Scale3_Female2.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale3_Female2.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale3_Female2.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Female3) / 1000))

                ScaleHistoryTemp = m_objQueueRecord.ControllerScaleData(ScalesTypes.Female4)
                m_objTableRecordToAdd.Item(ScalesTypes.Scale4_Male2.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Scale4_Male2.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Scale4_Male2.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Scale4_Male2.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale4_Male2.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Scale4_Male2.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Female4) / 1000))

                ' Common (slot 8) goes into its own columns in each of the four modes handled
                ' here.
                ScaleHistoryTemp = m_objQueueRecord.ControllerScaleData(ScalesTypes.Common)
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Common) / 1000))
            Case ScaleMode.EightScalesMixed
                ' Mixed mode copies all nine slots, Common included, into the columns of the same
                ' name.
                For j = ScalesTypes.Scale1_Female1 To ScalesTypes.Common
                    Dim ScaleHistoryTemp As ControllerScaleHistoryData = m_objQueueRecord.ControllerScaleData(j)
                    m_objTableRecordToAdd.Item(j.ToString & "_CV") = ScaleHistoryTemp.CV
                    m_objTableRecordToAdd.Item(j.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                    m_objTableRecordToAdd.Item(j.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                    m_objTableRecordToAdd.Item(j.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                    m_objTableRecordToAdd.Item(j.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                    m_objTableRecordToAdd.Item(j.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(j) / 1000))
                Next
            Case ScaleMode.FourScalesSexed
                Dim ScaleHistoryTemp As ControllerScaleHistoryData = m_objQueueRecord.ControllerScaleData(ScalesTypes.Common)
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Common) / 1000))

                ' The same slots, 0, 2, 4 and 6, as the column list InitializeTable builds for
                ' this mode.
                For j = ScalesTypes.Scale1_Female1 To 6 Step 2
                    ScaleHistoryTemp = m_objQueueRecord.ControllerScaleData(j)
                    m_objTableRecordToAdd.Item(j.ToString & "_CV") = ScaleHistoryTemp.CV
                    m_objTableRecordToAdd.Item(j.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                    m_objTableRecordToAdd.Item(j.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                    m_objTableRecordToAdd.Item(j.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                    m_objTableRecordToAdd.Item(j.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                    m_objTableRecordToAdd.Item(j.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(j) / 1000))
                Next
            Case ScaleMode.OneScaleSexed
                Dim ScaleHistoryTemp As ControllerScaleHistoryData = m_objQueueRecord.ControllerScaleData(ScalesTypes.Common)
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_CV") = ScaleHistoryTemp.CV
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                m_objTableRecordToAdd.Item(ScalesTypes.Common.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(ScalesTypes.Common) / 1000))

                ' Slots 1, 3, 5 and 7, matching InitializeTable for this mode.
                For j = ScalesTypes.Scale2_Male1 To 7 Step 2
                    ScaleHistoryTemp = m_objQueueRecord.ControllerScaleData(j)
                    m_objTableRecordToAdd.Item(j.ToString & "_CV") = ScaleHistoryTemp.CV
                    m_objTableRecordToAdd.Item(j.ToString & "_Uniformity") = ScaleHistoryTemp.Uniformity
                    m_objTableRecordToAdd.Item(j.ToString & "_NumOfWeights") = ScaleHistoryTemp.NumOfWeights
                    m_objTableRecordToAdd.Item(j.ToString & "_StandardDev") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.StandardDev / 1000))
                    m_objTableRecordToAdd.Item(j.ToString & "_Weight") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(ScaleHistoryTemp.Weight / 1000))
                    m_objTableRecordToAdd.Item(j.ToString & "_DailyGain") = String.Format(Format_weight, MyBase.WeightToViewNoFormat(m_objQueueRecord.DailyGain(j) / 1000))
                Next
        End Select


        ' Any column not set above, for example every scale column in UnscheduledScaleMode, is
        ' left at the column's default in the added row.
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' Path used when a block holds more than one record; m_objHistoryRecord must hold the record
    ''' being decoded, with this scale's weight already read.
    ''' </summary>
    Private Sub CalculateDailyGain(ByVal Scale As ScalesTypes)
        ' Record 1 only sets the baseline, so its daily gain stays at the array default of 0.
        If m_objHistoryRecord.RecordIndex = 1 Then
            m_ListSngLastWeightValue(Scale) = m_objHistoryRecord.ControllerScaleData(Scale).Weight

        Else
            ' Gain is the raw difference from the same scale's previous weight. Weight is UShort
            ' but the subtraction is done in Single, so a drop gives a negative gain: 2300 then
            ' 2250 gives −50, and 2300 then 2345 gives 45.
            m_objHistoryRecord.updatedailygain(Scale, m_objHistoryRecord.ControllerScaleData(Scale).Weight - m_ListSngLastWeightValue(Scale))
            ' Here the baseline moves on with every record, zero readings included.
            m_ListSngLastWeightValue(Scale) = m_objHistoryRecord.ControllerScaleData(Scale).Weight

        End If
    End Sub
    Private Sub CalculateDailyGainLastRow(ByVal Scale As ScalesTypes)
        If m_objHistoryRecord.RecordIndex = 1 Then
            m_ListSngLastWeightValue(Scale) = m_objHistoryRecord.ControllerScaleData(Scale).Weight
        Else

            ' A zero weight records no gain and keeps the old baseline, so the next nonzero
            ' reading is compared with the last nonzero one.
            If m_objHistoryRecord.ControllerScaleData(Scale).Weight = 0 Then Return
            ' After a stored table is assigned, the baseline holds the table's weight text, which
            ' was written as raw / 1000, so it is scaled back: 2.3 × 1000 = 2300, and a raw
            ' reading of 2345 then gives a gain of 45.
            If Refresh_Weight_WithoutDB Then
                m_objHistoryRecord.UpdateDailyGain(Scale, m_objHistoryRecord.ControllerScaleData(Scale).Weight - CSng(m_ListSngLastWeightValue(Scale) * 1000))
                ' From here on the baseline is raw again, yet the flag stays set until
                ' CopyDataVer2 finishes.
                m_ListSngLastWeightValue(Scale) = m_objHistoryRecord.ControllerScaleData(Scale).Weight
            Else
                m_objHistoryRecord.UpdateDailyGain(Scale, m_objHistoryRecord.ControllerScaleData(Scale).Weight - m_ListSngLastWeightValue(Scale))

                m_ListSngLastWeightValue(Scale) = m_objHistoryRecord.ControllerScaleData(Scale).Weight
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes 0 into every suffix column of scales Female4 to Male4 (6 and 7) of the row being
    ''' built; m_objTableRecordToAdd must be a live row whose table has all 12 of those columns, or
    ''' the Item lookup throws.
    ''' </summary>
    Private Sub SetValuesToNoneDisplayColumns()
        Dim IndexType As ScalesTypes
        For index As Integer = ScalesTypes.Female4 To ScalesTypes.Male4
            For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 1
                IndexType = index
                m_objTableRecordToAdd.Item(IndexType.ToString & m_listStrScaleTableColumnsSuffix(i)) = 0

            Next
        Next
    End Sub
    ''' <summary>
    ''' Adds the first five suffix columns (all but _DailyGain) for scales 6 and 7 when they are
    ''' missing; DataColumnCollection.Add with only a name creates String columns.
    ''' </summary>
    Private Sub CheckAndAddMIXEDColumns()
        Dim NofChanges As Boolean = False
        Dim IndexType As ScalesTypes
        For index As Integer = ScalesTypes.Female4 To ScalesTypes.Male4
            For i As Integer = 0 To m_listStrScaleTableColumnsSuffix.Count - 2
                IndexType = index
                If Not m_dtObjTableDB.Columns.Contains(IndexType.ToString & m_listStrScaleTableColumnsSuffix(i)) Then
                    NofChanges = True
                    m_dtObjTableDB.Columns.Add(IndexType.ToString & m_listStrScaleTableColumnsSuffix(i))

                End If


            Next
        Next
        ' When any column was added, all five columns of both scales are set to 0 in every row,
        ' including the columns that already existed.
        If NofChanges Then
            For j As Integer = 0 To m_dtObjTableDB.Rows.Count - 1
                For index As Integer = ScalesTypes.Female4 To ScalesTypes.Male4
                    IndexType = index
                    m_dtObjTableDB.Rows(j).Item(IndexType.ToString & "_CV") = 0
                    m_dtObjTableDB.Rows(j).Item(IndexType.ToString & "_Uniformity") = 0
                    m_dtObjTableDB.Rows(j).Item(IndexType.ToString & "_NumOfWeights") = 0
                    m_dtObjTableDB.Rows(j).Item(IndexType.ToString & "_StandardDev") = 0
                    m_dtObjTableDB.Rows(j).Item(IndexType.ToString & "_Weight") = 0

                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Runs only when a table with at least one row is assigned, so the last row always exists. For
    ''' each scale shown in the current mode, it either adds a missing _DailyGain column right after
    ''' that scale's _CV column or seeds the scale's last weight from the last row.
    ''' </summary>
    Private Sub CheckAndAddDailyGainColumns()
        Dim blnNOfChangesInColumnsNumber As Boolean = False
        ' Scratch baselines for the recompute below, kept apart from m_ListSngLastWeightValue.
        Dim listOflastWeightValues(ScalesTypes.TotalScales - 1) As Single
        Dim lastrowindex As DataRow = m_dtObjTableDB.Rows(m_dtObjTableDB.Rows.Count - 1)
        Dim IndexValue As Single
        ' Set before any check, so the next single-record read rescales the baselines seeded
        ' below.
        Refresh_Weight_WithoutDB = True

        Select Case Me.m_enumScaleMode
            Case ScaleMode.EightScalesSexed
                If Not m_dtObjTableDB.Columns.Contains(ScalesTypes.Scale1_Female1.ToString & "_DailyGain") Then
                    blnNOfChangesInColumnsNumber = True
                    ' SetOrdinal(IndexOf(_CV) + 1) puts the new column right after _CV; if _CV
                    ' were missing, IndexOf would return −1 and the column would go first.
                    m_dtObjTableDB.Columns.Add(ScalesTypes.Scale1_Female1.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Scale1_Female1.ToString & "_CV") + 1)
                Else
                    ' When the column exists, the last row's weight text seeds slot 0 through an
                    ' implicit conversion to Single, so text that isn't a number throws. Slots 0
                    ' to 3 here follow the column names Scale1_Female1 to Scale4_Male2.
                    If Not IsDBNull(lastrowindex.Item(ScalesTypes.Scale1_Female1.ToString & "_Weight")) Then m_ListSngLastWeightValue(0) = lastrowindex.Item(ScalesTypes.Scale1_Female1.ToString & "_Weight")
                End If
                If Not m_dtObjTableDB.Columns.Contains(ScalesTypes.Scale2_Male1.ToString & "_DailyGain") Then
                    blnNOfChangesInColumnsNumber = True
                    m_dtObjTableDB.Columns.Add(ScalesTypes.Scale2_Male1.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Scale2_Male1.ToString & "_CV") + 1)
                Else
                    If Not IsDBNull(lastrowindex.Item(ScalesTypes.Scale2_Male1.ToString & "_Weight")) Then m_ListSngLastWeightValue(1) = lastrowindex.Item(ScalesTypes.Scale2_Male1.ToString & "_Weight")
                End If
                If Not m_dtObjTableDB.Columns.Contains(ScalesTypes.Scale3_Female2.ToString & "_DailyGain") Then
                    blnNOfChangesInColumnsNumber = True
                    m_dtObjTableDB.Columns.Add(ScalesTypes.Scale3_Female2.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Scale3_Female2.ToString & "_CV") + 1)
                Else
                    If Not IsDBNull(lastrowindex.Item(ScalesTypes.Scale3_Female2.ToString & "_Weight")) Then m_ListSngLastWeightValue(2) = lastrowindex.Item(ScalesTypes.Scale3_Female2.ToString & "_Weight")
                End If
                If Not m_dtObjTableDB.Columns.Contains(ScalesTypes.Scale4_Male2.ToString & "_DailyGain") Then
                    blnNOfChangesInColumnsNumber = True
                    m_dtObjTableDB.Columns.Add(ScalesTypes.Scale4_Male2.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Scale4_Male2.ToString & "_CV") + 1)
                Else
                    If Not IsDBNull(lastrowindex.Item(ScalesTypes.Scale4_Male2.ToString & "_Weight")) Then m_ListSngLastWeightValue(3) = lastrowindex.Item(ScalesTypes.Scale4_Male2.ToString & "_Weight")
                End If
            Case ScaleMode.EightScalesMixed
                For index As ScalesTypes = ScalesTypes.Scale1_Female1 To ScalesTypes.Common
                    If Not m_dtObjTableDB.Columns.Contains(index.ToString & "_DailyGain") Then
                        blnNOfChangesInColumnsNumber = True
                        m_dtObjTableDB.Columns.Add(index.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(index.ToString & "_CV") + 1)
                    Else
                        ' The loop covers Common as well, so the shared check after the Select
                        ' finds Common_DailyGain present and seeds slot 8 again with the same
                        ' value.
                        If Not IsDBNull(lastrowindex.Item(index.ToString & "_Weight")) Then m_ListSngLastWeightValue(index) = lastrowindex.Item(index.ToString & "_Weight")
                    End If

                Next
            Case ScaleMode.FourScalesSexed
                For index As ScalesTypes = ScalesTypes.Scale1_Female1 To 6 Step 2
                    If Not m_dtObjTableDB.Columns.Contains(index.ToString & "_DailyGain") Then
                        blnNOfChangesInColumnsNumber = True
                        m_dtObjTableDB.Columns.Add(index.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(index.ToString & "_CV") + 1)
                    Else
                        If Not IsDBNull(lastrowindex.Item(index.ToString & "_Weight")) Then m_ListSngLastWeightValue(index) = lastrowindex.Item(index.ToString & "_Weight")
                    End If

                Next
            Case ScaleMode.OneScaleSexed
                For index As ScalesTypes = ScalesTypes.Scale2_Male1 To 7 Step 2
                    If Not m_dtObjTableDB.Columns.Contains(index.ToString & "_DailyGain") Then
                        blnNOfChangesInColumnsNumber = True
                        m_dtObjTableDB.Columns.Add(index.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(index.ToString & "_CV") + 1)
                    Else
                        If Not IsDBNull(lastrowindex.Item(index.ToString & "_Weight")) Then m_ListSngLastWeightValue(index) = lastrowindex.Item(index.ToString & "_Weight")
                    End If

                Next
        End Select
        ' Common is checked after the Select in every mode, including one that no case above
        ' matched.
        If Not m_dtObjTableDB.Columns.Contains(ScalesTypes.Common.ToString & "_DailyGain") Then
            blnNOfChangesInColumnsNumber = True
            m_dtObjTableDB.Columns.Add(ScalesTypes.Common.ToString & "_DailyGain").SetOrdinal(m_dtObjTableDB.Columns.IndexOf(ScalesTypes.Common.ToString & "_CV") + 1)
        Else
            If Not IsDBNull(lastrowindex.Item(ScalesTypes.Common.ToString & "_Weight")) Then m_ListSngLastWeightValue(ScalesTypes.Common) = lastrowindex.Item(ScalesTypes.Common.ToString & "_Weight")
        End If

        ' Daily gain is recomputed only when some _DailyGain column was added. Row 0 is never
        ' written, and the text always has three decimals, whatever the weight unit.
        If blnNOfChangesInColumnsNumber Then
            Try
                ' Every _DailyGain column of the mode is rewritten from the weights, not only the
                ' ones just added, and any values already in them are replaced.
                Select Case Me.m_enumScaleMode
                    Case ScaleMode.EightScalesMixed, ScaleMode.EightScalesSexed
                        ' These are scratch slots: the eight-scale modes use 0, 2, 4 and
                        ' 6, and the other modes use 1, 3, 5 and 7, with 8 for Common in both.
                        ' They are local to this method, so any distinct slots would do.
                        listOflastWeightValues(0) = m_dtObjTableDB.Rows(0).Item(ScalesTypes.Scale1_Female1.ToString & "_Weight")
                        listOflastWeightValues(2) = m_dtObjTableDB.Rows(0).Item(ScalesTypes.Scale2_Male1.ToString & "_Weight")
                        listOflastWeightValues(4) = m_dtObjTableDB.Rows(0).Item(ScalesTypes.Scale3_Female2.ToString & "_Weight")
                        listOflastWeightValues(6) = m_dtObjTableDB.Rows(0).Item(ScalesTypes.Scale4_Male2.ToString & "_Weight")
                        listOflastWeightValues(8) = m_dtObjTableDB.Rows(0).Item(ScalesTypes.Common.ToString & "_Weight")
                        ' Each row's gain is its weight minus the previous row's weight: weights
                        ' 2.300, 2.345 and 2.400 give 0.045 and 0.055.
                        For index As Integer = 1 To m_dtObjTableDB.Rows.Count - 1
                            ' Weight cells hold text, so the subtraction from Item is late-bound;
                            ' a weight that can't be read as a number throws and is rethrown
                            ' below.
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale1_Female1.ToString & "_Weight") - listOflastWeightValues(0))
                            m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale1_Female1.ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(0) = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale1_Female1.ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale2_Male1.ToString & "_Weight") - listOflastWeightValues(2))
                            m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale2_Male1.ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(2) = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale2_Male1.ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale3_Female2.ToString & "_Weight") - listOflastWeightValues(4))
                            m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale3_Female2.ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(4) = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale3_Female2.ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale4_Male2.ToString & "_Weight") - listOflastWeightValues(6))
                            m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale4_Male2.ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(6) = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Scale4_Male2.ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Common.ToString & "_Weight") - listOflastWeightValues(8))
                            m_dtObjTableDB.Rows(index).Item(ScalesTypes.Common.ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(8) = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Common.ToString & "_Weight"))

                        Next
                    Case Else
                        ' Four-scales-sexed shows slots 0, 2, 4 and 6, and one-scale mode shows 1, 3,
                        ' 5 and 7.
                        Dim intFirstSlot As Integer = 1
                        If Me.m_enumScaleMode = ScaleMode.FourScalesSexed Then intFirstSlot = 0
                        ' The scale members are built from intFirstSlot, so the column names come
                        ' from the same members InitializeTable used for this mode.
                        Dim listColumnScales() As ScalesTypes = {CType(intFirstSlot, ScalesTypes), CType(intFirstSlot + 2, ScalesTypes), CType(intFirstSlot + 4, ScalesTypes), CType(intFirstSlot + 6, ScalesTypes)}
                        listOflastWeightValues(1) = m_dtObjTableDB.Rows(0).Item(listColumnScales(0).ToString & "_Weight")
                        listOflastWeightValues(3) = m_dtObjTableDB.Rows(0).Item(listColumnScales(1).ToString & "_Weight")
                        listOflastWeightValues(5) = m_dtObjTableDB.Rows(0).Item(listColumnScales(2).ToString & "_Weight")
                        listOflastWeightValues(7) = m_dtObjTableDB.Rows(0).Item(listColumnScales(3).ToString & "_Weight")
                        listOflastWeightValues(8) = m_dtObjTableDB.Rows(0).Item(ScalesTypes.Common.ToString & "_Weight")
                        For index As Integer = 1 To m_dtObjTableDB.Rows.Count - 1
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(0).ToString & "_Weight") - listOflastWeightValues(1))
                            m_dtObjTableDB.Rows(index).Item(listColumnScales(0).ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(1) = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(0).ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(1).ToString & "_Weight") - listOflastWeightValues(3))
                            m_dtObjTableDB.Rows(index).Item(listColumnScales(1).ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(3) = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(1).ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(2).ToString & "_Weight") - listOflastWeightValues(5))
                            m_dtObjTableDB.Rows(index).Item(listColumnScales(2).ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(5) = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(2).ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(3).ToString & "_Weight") - listOflastWeightValues(7))
                            m_dtObjTableDB.Rows(index).Item(listColumnScales(3).ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(7) = CSng(m_dtObjTableDB.Rows(index).Item(listColumnScales(3).ToString & "_Weight"))
                            IndexValue = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Common.ToString & "_Weight") - listOflastWeightValues(8))
                            m_dtObjTableDB.Rows(index).Item(ScalesTypes.Common.ToString & "_DailyGain") = String.Format("{0:0.000}", IndexValue)
                            listOflastWeightValues(8) = CSng(m_dtObjTableDB.Rows(index).Item(ScalesTypes.Common.ToString & "_Weight"))

                        Next
                End Select
            Catch ex As Exception
                ' Rethrown unchanged, so the exception reaches whoever assigned TableDB, with the
                ' new columns already added to the table.
                Throw
            End Try


        End If

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim temp_dt As New DataTable
        ' The chart gets a copy of the grid's table, so it works on its own data and not the
        ' grid's.
        temp_dt = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(temp_dt, form_title, file_path, Me.TableCaption, 15, 0)
        m_objChart.Language = MyBase.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()

        m_objChart.ShowChart()
        Select Case Me.m_enumScaleMode
            Case ScaleMode.EightScalesSexed
                ' After the chart is shown, the listed series indexes move to the secondary Y
                ' axis; the three modes with four scale groups share one list, and mixed mode adds
                ' four more indexes.
                m_objChart.SetYAxisType(AxisType.Secondary, {1, 3, 6, 8, 11, 13})
            Case ScaleMode.EightScalesMixed
                m_objChart.SetYAxisType(AxisType.Secondary, {1, 3, 6, 8, 11, 13, 16, 18, 21, 23})
            Case ScaleMode.FourScalesSexed
                m_objChart.SetYAxisType(AxisType.Secondary, {1, 3, 6, 8, 11, 13})
            Case ScaleMode.OneScaleSexed
                m_objChart.SetYAxisType(AxisType.Secondary, {1, 3, 6, 8, 11, 13})
        End Select

        ' Always True; any exception above reaches the caller.
        Return True
    End Function

    ''' <summary>
    ''' Member names become column names through ToString, and the numeric values index the
    ''' per-scale arrays and drive the Step 2 loops (even 0, 2, 4, 6; odd 1, 3, 5, 7). Renaming or
    ''' reordering a member changes which columns stored tables are matched against. TotalScales (9)
    ''' is a count, not a scale.
    ''' </summary>
    Private Enum ScalesTypes
        Scale1_Female1 '0
        Scale2_Male1 '1
        Scale3_Female2 '2
        Scale4_Male2 '3
        Female3 '4
        Male3 '5
        Female4 '6
        Male4 '7
        Common '8
        TotalScales '9

    End Enum
    ''' <summary>
    ''' One decoded history record; copying this structure copies only the array references, so
    ''' copies share DailyGain and ControllerScaleData.
    ''' </summary>
    Private Structure ScaleHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public DailyGain() As Single
        Public ControllerScaleData() As ControllerScaleHistoryData
        ''' <summary>
        ''' NofScales is the upper bound, not the count: callers pass TotalScales − 1 = 8, and New
        ''' Single(8) {} has nine elements, 0 to 8.
        ''' </summary>
        Sub New(ByVal NofScales As Integer)
            DailyGain = New Single(NofScales) {}
            ControllerScaleData = New ControllerScaleHistoryData(NofScales) {}
        End Sub
        Public Sub UpdateDailyGain(ByVal Scale As Integer, ByVal DailyGain As Single)
            ' The parameter shadows the field, so Me.DailyGain names the array and DailyGain names
            ' the value.
            Me.DailyGain(Scale) = DailyGain
        End Sub
    End Structure
    ''' <summary>
    ''' Raw values of one scale block, declared in the order GetScaleData reads them. Weight and
    ''' StandardDev are divided by 1000 for display, so the UShort range caps them at 65535, which
    ''' becomes 65.535 before WeightToViewNoFormat.
    ''' </summary>
    Private Structure ControllerScaleHistoryData
        Public Type As UShort
        Public CV As UShort
        Public Uniformity As UShort
        Public NumOfWeights As UShort
        Public StandardDev As UShort
        Public Weight As UShort

    End Structure




End Class
