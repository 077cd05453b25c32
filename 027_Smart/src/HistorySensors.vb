' Turns blocks of binary history records into rows of a "History" data table and shows them in a
' grid and a chart. CopyData unpacks each record from conv_buf into a History_Struct and adds it
' to m_objRecordsQueue. AddReceivedRecordToDB later dequeues one record per call and formats it
' into a row, so records must have been queued first. SetLanguageColumns builds the captions that
' DisplayDataGridVer1 applies to the grid for table version 1, and LoadChart charts a copy of the
' grid's table.
Imports DalnoMex
Imports SolnoLio
Imports ZalviNo

Public Class HistorySensors
    Inherits cHistoryTable
    Protected m_intOffset As Integer

    ''' <summary>
    ''' One history record. CopyData fills its fields in declaration order, so the field order must
    ''' match the byte order in conv_buf.
    ''' </summary>
    Structure History_Struct
        Public TTime As Short
        Public Growth_Day As Short
        Public Hum As Short
        Public Avg As Short
        Public Target As Short
        Public Max_Temp As Short
        Public Min_Temp As Short
        Public Temp1 As Short
        Public Temp2 As Short
        Public Temp3 As Short
        Public Out_Temp As Short
        Public Water As UShort
        Public Feed As UShort
        Public RecordIndex As UShort
    End Structure

#Region "Public Methods"
    ''' <summary>
    ''' Sets up the record layout and table identity. A fresh History_Struct is assigned only so its
    ''' size can be measured into struct_size and m_intRecordSize.
    ''' </summary>
    Public Sub New()
        _ShowColumnsHeader = True
        Dim structRecord As New History_Struct
        m_objHistoryRecord = structRecord
        struct_size = DalnoMex.Utilities.sizeof(m_objHistoryRecord)
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
        ' The twelve display column names are filled before CreateHistoryDBTable is called.
        ' SetLanguageColumns later makes one caption per name.
        m_strListDBTableColumnsNames.AddRange(New String() {"Time", "Hum", "Avg Temp", "Target Temp", "Max Temp", "Min Temp", _
                                                            "Temp1", "Temp2", "Temp3", "Out Temp", "Water", "Feed"})
        m_strTableName = "History"
        CreateHistoryDBTable()
        select_last_row = True

        m_intRecordSize = struct_size
        m_intTableCommandID = 15
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object,
                                         Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    ''' <summary>
    ''' Reads m_intNofRecordsInBlock records in sequence. conv_index is one counter shared by every
    ''' ElementConverterA call in the block, so each field picks up at the position where the
    ''' previous one ended.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim conv_index As Short = 0
        Try
            For ctr As Short = 0 To m_intNofRecordsInBlock - 1
                ' A new struct is created for each record, so each queued item starts from default
                ' values.
                Dim structRecord As New History_Struct
                m_objHistoryRecord = structRecord
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.TTime, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Growth_Day, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Hum, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Avg, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Target, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Max_Temp, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Min_Temp, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Temp1, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Temp2, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Temp3, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Out_Temp, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Water, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feed, data_direction, conv_index)
                Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, conv_index)

                ' After the loop, this holds the RecordIndex of the last record in the block.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            ' Any conversion failure releases the partly filled record and rethrows. The records
            ' already enqueued stay in the queue.
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Only table version 1 configures the grid. Any other version returns True and leaves the grid
    ''' unchanged.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If (Table_Version = 1) Then
            Return DisplayDataGridVer1(dg_display)
        End If
        Return True
    End Function


    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        ' Stops at Count - 3, so the last two captions are skipped. With the twelve names set in
        ' the constructor, only columns 0 to 9 get a caption and centred alignment.
        For ctr As Integer = 0 To m_strListLanguageColumnsNames.Count - 3
            dg_display.TheDataGrid.Columns(ctr).HeaderText = m_strListLanguageColumnsNames(ctr)
            dg_display.ColumnAlignment(ctr) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' The column count is fixed at 13, while the row count follows the rows already in the
        ' table.
        m_intTableTotalColumns = 13
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        UpdateHelpArray(dg_table)
    End Sub


    ' Message handlers  
    Protected Overrides Sub AddReceivedRecordToDB()
        ' Takes the oldest queued record. CopyData must have queued at least one record before
        ' this is called.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

        ' GrowthDay and RecordIndex are stored raw. RecordIndex is also recorded in
        ' m_intListAddedIndexes.
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.Growth_Day
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        ' saves the index of the record
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        ' TTime is treated as an hour, so a value of 7 becomes "07:00".
        m_objTableRecordToAdd("Time") = String.Concat(String.Format("{0:00}", m_objQueueRecord.TTime), ":00")
        ' Humidity is stored in tenths. A raw value of -10 gives -1 and shows the not-defined
        ' text, while a raw 450 shows "45".
        m_objTableRecordToAdd("Hum") = IIf(m_objQueueRecord.Hum / 10 = -1, Language("SM_NOT_DEFINE"), String.Format("{0:0}", m_objQueueRecord.Hum / 10))
        ' Temperatures are in hundredths, and a quotient of exactly 100 or 101 marks a not-defined
        ' value. Because "/" is floating division, a raw 10000 is flagged but a raw 10050 (100.5)
        ' is not. Any other value is scaled, for example 2350 becomes 23.5, and passed through
        ' TempToView before being shown with one decimal.
        m_objTableRecordToAdd("Avg Temp") = IIf(m_objQueueRecord.Avg / 100 = 100 Or m_objQueueRecord.Avg / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Avg / 100, Single), False)))

        m_objTableRecordToAdd("Target Temp") = IIf(m_objQueueRecord.Target / 100 = 100 Or m_objQueueRecord.Target / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Target / 100, Single), False)))
        m_objTableRecordToAdd("Max Temp") = IIf(m_objQueueRecord.Max_Temp / 100 = 100 Or m_objQueueRecord.Max_Temp / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Max_Temp / 100, Single), False)))

        m_objTableRecordToAdd("Min Temp") = IIf(m_objQueueRecord.Min_Temp / 100 = 100 Or m_objQueueRecord.Min_Temp / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Min_Temp / 100, Single), False)))
        m_objTableRecordToAdd("Temp1") = IIf(m_objQueueRecord.Temp1 / 100 = 100 Or m_objQueueRecord.Temp1 / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Temp1 / 100, Single), False)))
        m_objTableRecordToAdd("Temp2") = IIf(m_objQueueRecord.Temp2 / 100 = 100 Or m_objQueueRecord.Temp2 / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Temp2 / 100, Single), False)))
        m_objTableRecordToAdd("Temp3") = IIf(m_objQueueRecord.Temp3 / 100 = 100 Or m_objQueueRecord.Temp3 / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", TempToView(CType(m_objQueueRecord.Temp3 / 100, Single), False)))

        ' Out Temp uses the same not-defined rule but is shown without the TempToView conversion.
        m_objTableRecordToAdd("Out Temp") = IIf(m_objQueueRecord.Out_Temp / 100 = 100 Or m_objQueueRecord.Out_Temp / 100 = 101, Language("SM_NOT_DEFINE"), String.Format("{0:0.0}", m_objQueueRecord.Out_Temp / 100))
        ' Water and Feed are copied unscaled.
        m_objTableRecordToAdd("Water") = m_objQueueRecord.Water
        m_objTableRecordToAdd("Feed") = m_objQueueRecord.Feed
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' Rebuilds the captions from the language keys "SM_His_Caption0", "SM_His_Caption1" and so on,
    ''' one per DB column name, then stores the list under the table name.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()
        Dim KeyHeader As String
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        KeyHeader = "SM_His_Caption"
        For ctr As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language(KeyHeader & ctr).ToString)
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dtCopy As New DataTable
        Dim first_column_string As Boolean = False

        ' The chart works on a copy of the grid's table. With AllowUpdateChart set to False, later
        ' changes to the grid do not reach it.
        dtCopy = dg_table.GetDataTable.Copy
        m_objChart = New Chart(dtCopy, form_title, file_path, TableCaption, 44, 0)
        m_objChart.Language = CType(LangCollection, DalnoMex.MyCol)
        ' The chart's X axis is driven by ColsForAxisX = 2. AxisYInterval = 0 is passed unchanged
        ' to the chart.
        m_objChart.ColsForAxisX = 2
        m_objChart.AxisYInterval = 0
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

#End Region ' Public Methods

#Region "Protected"
#End Region ' Protected

End Class
