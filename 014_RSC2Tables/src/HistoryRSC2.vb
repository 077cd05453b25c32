' Turns blocks of fixed-layout binary history records into rows of a DataTable and shows them in a
' read-only grid. InitializeTable sizes one record from the structure. CopyData walks the
' conversion buffer record by record and queues each structure. AddReceivedRecordToDB dequeues one
' record per call to build a row, deriving the gain from the weight of the record dequeued before
' it, so rows must be added in arrival order. ConvertDataFromStructureToDataTable hands the grid a
' copy of the table without its RecordIndex column.
Imports System.Data
Imports System.Windows.Forms

Public Class HistoryRSC2

    Inherits SolnoLio.cHistoryTable

    Private Const RECORD As Integer = 64

    ''' <summary>
    ''' Field order and widths define the record layout. CopyDataVer1 reads the fields in this order
    ''' with one running offset, so reordering or resizing a field shifts every later field; the
    ''' fields sum to 12 bytes.
    ''' </summary>
    Structure RSC2_HistoryStruct
        Dim RecordIndex As UInt16
        Dim GrowthDay As Int16
        Dim Weight As UInt16
        Dim Count As UInt16
        Dim SD As Int16
        Dim CV As Byte
        Dim Unif As Byte
    End Structure

    ''' <summary>
    ''' Running state kept between rows, in raw units before the division by 1000. LastWeightValue
    ''' starts at zero, so the first gain equals the first weight. Weights 1500 then 1620 give gains
    ''' 1500 then 120.
    ''' </summary>
    Private LastDailyGainValue As Int16
    Private LastWeightValue As UInt16

    Public Sub New()

        MyBase.New()
        _ShowColumnsHeader = True
        ' The order of these names also fixes the language keys RSC2_His_Col0 to RSC2_His_Col6
        ' built in SetLanguageColumns.
        m_strListDBTableColumnsNames.AddRange(New String() _
        {"GrowthDay",
         "AverageWeights",
         "Uniformity",
         "Gain",
         "SD",
         "CV",
         "NumOfWeight"})

        m_strTableName = "History"
        CreateHistoryDBTable()
        select_last_row = True
        m_intTableCommandID = 25

    End Sub
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objHistoryRecord = New RSC2_HistoryStruct
        ' The record size comes from the structure itself, so it stays in step with the fields
        ' CopyDataVer1 reads.
        struct_size = DalnoMex.Utilities.sizeof(m_objHistoryRecord)
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
        m_intRecordSize = struct_size
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        CopyDataVer1(data_direction)

    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)

        ' k is never reset inside the loop, so each record is read from where the previous one
        ' ended in conv_buf.
        Dim k As Int16 = 0

        Try
            For i As Int16 = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New RSC2_HistoryStruct
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, k, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, k, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Weight, data_direction, k, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Count, data_direction, k, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.SD, data_direction, k, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.CV, data_direction, k, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Unif, data_direction, k, IsBigEndian)

                ' After the loop this holds the index of the last record in the block.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)

                DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)

            Next
        Catch ex As Exception
            ' Records queued before the failure stay in the queue; the exception is rethrown to
            ' the caller.
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer2(dg_display)
    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' With seven names this sets headers and centring for columns 0 to 4 only, leaving the
        ' last two as they are.
        For ColsCounter = 0 To m_strListLanguageColumnsNames.Count - 3
            dg_display.TheDataGrid.Columns(ColsCounter).HeaderText = m_strListLanguageColumnsNames(ColsCounter)
            dg_display.ColumnAlignment(ColsCounter) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True

        Return True

    End Function
    Public Overrides Sub SetRowsAndColsNum()

        ' Seven matches the grid columns once RecordIndex is dropped in
        ' ConvertDataFromStructureToDataTable.
        m_intTableTotalColumns = 7
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' The copy is what gets trimmed, so m_dtObjTableDB keeps RecordIndex.
        Dim historyHelpDatagridTable As DataTable = m_dtObjTableDB.Copy
        historyHelpDatagridTable.Columns.Remove("RecordIndex")

        dg_table.Copy(historyHelpDatagridTable.Copy)

    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As DalnoMex.datagridTable)

        UpdateHelpArray(dg_table)

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        ' Must run after the dequeue, because the gain uses the weight of the record just taken.
        CalculateDailyGain()

        ' Three decimals by default, two when weights are shown in pounds.
        Dim FormatDigitsString As String = "{0:0.000}"
        If weight_unit = DalnoMex.WeightUnits.wuLbs Then
            FormatDigitsString = "{0:0.00}"
        End If

        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay

        ' Raw weight, gain and SD are divided by 1000 before conversion, so 1620 becomes 1.620
        ' before WeightToViewNoFormat.
        m_objTableRecordToAdd("AverageWeights") = String.Format(FormatDigitsString, WeightToViewNoFormat(m_objQueueRecord.Weight / 1000))
        m_objTableRecordToAdd("Uniformity") = m_objQueueRecord.Unif
        m_objTableRecordToAdd("Gain") = String.Format(FormatDigitsString, WeightToViewNoFormat(LastDailyGainValue / 1000))
        m_objTableRecordToAdd("SD") = String.Format(FormatDigitsString, WeightToViewNoFormat(m_objQueueRecord.SD / 1000))
        m_objTableRecordToAdd("CV") = m_objQueueRecord.CV
        m_objTableRecordToAdd("NumOfWeight") = m_objQueueRecord.Count

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumns()

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' The prefix plus the column offset gives keys such as RSC2_His_Col0 for GrowthDay.
        Dim LanguageColumnsKeyPrefix As String = "RSC2_His_Col"

        For sColOffset = 0 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language(LanguageColumnsKeyPrefix & sColOffset).ToString)
        Next

        ' The names are stored under the table name, "History".
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub
    Private Sub CalculateDailyGain()

        LastDailyGainValue = m_objQueueRecord.Weight - LastWeightValue
        LastWeightValue = m_objQueueRecord.Weight

    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

    End Function

End Class
