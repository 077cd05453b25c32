' Turns blocks of binary history records into rows of a History table for two weighing channels,
' and adds a daily gain for each channel. CopyData decodes each record from conv_buf in field
' order, works out its two gains into lists and queues it. AddReceivedRecordToDB later dequeues
' records one at a time and takes the matching gain from the head of each list, so both sides must
' stay in step. InitializeTable sizes a record from RSC2_HistoryStruct and empties the gain lists
' before a read. The grid shows a copy of the table without its RecordIndex column, with headers
' taken from language keys.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.ComponentModel
Imports SolnoLio
Imports DalnoMex

Public Class HistoryRSC2Bre
    Inherits cHistoryTable
    Private Const RECORD As Integer = 64


    ''' <summary>
    ''' Gains waiting for AddReceivedRecordToDB, one entry per decoded record, consumed from index
    ''' 0.
    ''' </summary>
    Private LastDailyGainValue1 As New List(Of Short)
    Private LastDailyGainValue2 As New List(Of Short)
    ''' <summary>
    ''' Weight of the previously decoded record for each channel; InitializeTable does not reset it,
    ''' so it carries over from one block and one read to the next.
    ''' </summary>
    Private LastWeightValue1 As Short
    Private LastWeightValue2 As Short
    ''' <summary>
    ''' Field order here is the order CopyData reads from the buffer; the fields add up to 20 bytes.
    ''' </summary>
    Structure RSC2_HistoryStruct
        Public RecordIndex As UInt16
        Public GrowthDay As Int16
        Public Weight1 As UInt16
        Public Count1 As UInt16
        Public SD1 As Short
        Public CV1 As Byte
        Public Unif1 As Byte
        Public Weight2 As UInt16
        Public Count2 As UInt16
        Public SD2 As Short
        Public CV2 As Byte
        Public Unif2 As Byte
    End Structure

    Public Sub New()
        MyBase.New
        _ShowColumnsHeader = True
        ' Thirteen visible columns, matching the count in SetRowsAndColsNum and the thirteen
        ' language keys built in SetLanguageColumns.
        m_strListDBTableColumnsNames.AddRange(New String() {"GrowthDay", "AverageWeights1", "Uniformity1", "Gain1", "SD1", "CV1", "NumOfWeight1", "AverageWeights2", "Uniformity2", "Gain2", "SD2", "CV2", "NumOfWeight2"})
        m_strTableName = "History"
        CreateHistoryDBTable()
        select_last_row = True
        m_intTableCommandID = 26
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objHistoryRecord = New RSC2_HistoryStruct
        ' Gain lists restart empty so their entries line up with the queued records of the
        ' next read.
        LastDailyGainValue1.Clear()
        LastDailyGainValue2.Clear()
        ' Record size comes from the structure, so changing its fields changes how many bytes each
        ' record is expected to take.
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        Utilities.DisposeObject(m_objHistoryRecord)
        m_intRecordSize = struct_size
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim buf_ptr As Short
        ' One offset serves the whole block and every conversion call shares it, so records are
        ' read back to back with no gap between them.
        buf_ptr = 0
        Try
            For i As Short = 0 To m_intNofRecordsInBlock - 1
                ' A fresh structure for each record keeps each queued item separate from the next.
                m_objHistoryRecord = New RSC2_HistoryStruct
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Weight1, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Count1, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.SD1, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.CV1, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Unif1, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Weight2, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Count2, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.SD2, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.CV2, data_direction, buf_ptr, IsBigEndian)
                Utilities.ElementConverter(conv_buf, m_objHistoryRecord.Unif2, data_direction, buf_ptr, IsBigEndian)
                ' Called only after both weights are converted, because the gain calculators read
                ' them from m_objHistoryRecord.
                CalculateDailyGain1(m_objHistoryRecord.GrowthDay)
                CalculateDailyGain2(m_objHistoryRecord.GrowthDay)
                ' Once the loop ends, this is left at the index of the last record in the block.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                Utilities.DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            ' Records queued before the failing one stay queued, along with their gains.
            Utilities.DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayDataGridVer1(dg_display)
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        ' Runs to Count - 3, so the last two columns keep their existing headers and alignment;
        ' with 13 names this covers columns 0 to 10.
        For i As Integer = 0 To m_strListLanguageColumnsNames.Count - 3
            With dg_display
                .TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                .ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            End With
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Counts the grid's columns, which do not include RecordIndex.
        m_intTableTotalColumns = 13
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        ' Works on a copy, so the stored table keeps its RecordIndex column.
        Dim dt_temp As DataTable = m_dtObjTableDB.Copy
        dt_temp.Columns.Remove("RecordIndex")
        dg_table.Copy(dt_temp.Copy)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        UpdateHelpArray(dg_table)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        ' Three decimals by default and two for lb. For example, a Weight1 of 1450 is divided to
        ' 1.45 before WeightToViewNoFormat, and a result of 1.45 shows as 1.450, or as 1.45 in lb.
        Dim record_format As String = "{0:0.000}"
        If weight_unit = WeightUnits.lb Then
            record_format = "{0:0.00}"
        End If
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' Val turns the stored value back into a number for m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("AverageWeights1") = String.Format(record_format, WeightToViewNoFormat(m_objQueueRecord.Weight1 / 1000))
        m_objTableRecordToAdd("Uniformity1") = m_objQueueRecord.Unif1
        ' Taken in queue order, one entry per record; see CalculateDailyGain1.
        m_objTableRecordToAdd("Gain1") = String.Format(record_format, WeightToViewNoFormat(LastDailyGainValue1(0) / 1000))
        ' Removing the head points the next call at the next record's gain; if the list is empty,
        ' reading index 0 throws an ArgumentOutOfRangeException.
        LastDailyGainValue1.RemoveAt(0)
        m_objTableRecordToAdd("SD1") = String.Format(record_format, WeightToViewNoFormat(m_objQueueRecord.SD1 / 1000))
        m_objTableRecordToAdd("CV1") = m_objQueueRecord.CV1
        m_objTableRecordToAdd("NumOfWeight1") = m_objQueueRecord.Count1
        m_objTableRecordToAdd("AverageWeights2") = String.Format(record_format, WeightToViewNoFormat(m_objQueueRecord.Weight2 / 1000))
        m_objTableRecordToAdd("Uniformity2") = m_objQueueRecord.Unif2
        ' Channel 2 gains are consumed the same way, in step with channel 1.
        m_objTableRecordToAdd("Gain2") = String.Format(record_format, WeightToViewNoFormat(LastDailyGainValue2(0) / 1000))
        LastDailyGainValue2.RemoveAt(0)
        m_objTableRecordToAdd("SD2") = String.Format(record_format, WeightToViewNoFormat(m_objQueueRecord.SD2 / 1000))
        m_objTableRecordToAdd("CV2") = m_objQueueRecord.CV2
        m_objTableRecordToAdd("NumOfWeight2") = m_objQueueRecord.Count2
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        ' Keys are this prefix plus the column position, 0 to 12, in the order of
        ' m_strListDBTableColumnsNames.
        Dim _short_coulmum_name As String = "RSC2_His_Col_Bre"
        Dim i As Integer
        For i = 0 To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language((_short_coulmum_name & i)).ToString)
        Next
        ' The translated names are stored under the table name, History.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' Appends exactly one entry per record, so AddReceivedRecordToDB takes the gains in the
    ''' same order as it dequeues the records. For example, 1450 then
    ''' 1520 on the next day gives a gain of 70, shown as 0.070.
    ''' </summary>
    Private Sub CalculateDailyGain1(ByRef GrothDay As Short)
        ' A day-0 record gets a gain of 0 instead of a difference from the previous record.
        If GrothDay = 0 Then
            LastDailyGainValue1.Add(0)
        Else
            LastDailyGainValue1.Add(m_objHistoryRecord.Weight1 - LastWeightValue1)
        End If
        ' Stored after the gain is added, so the next record is compared against this one.
        LastWeightValue1 = m_objHistoryRecord.Weight1
    End Sub
    ''' <summary>
    ''' Same as CalculateDailyGain1, but uses Weight2, LastWeightValue2 and the second gain list.
    ''' </summary>
    Private Sub CalculateDailyGain2(ByRef GrothDay As Short)
        If GrothDay = 0 Then
            LastDailyGainValue2.Add(0)
        Else
            LastDailyGainValue2.Add(m_objHistoryRecord.Weight2 - LastWeightValue2)
        End If
        LastWeightValue2 = m_objHistoryRecord.Weight2
    End Sub


    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        ' Nothing converts to False as a Boolean, so this always reports that no chart was loaded.
        Return Nothing
    End Function

End Class
