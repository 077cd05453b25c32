' Turns blocks of feed history records into rows of a feed history table and shows them in a
' read-only grid. The constructor sets the column names, builds the table and sets the record size
' and command ID. CopyData unpacks every record of a block from conv_buf into a structure and
' queues it. AddReceivedRecordToDB takes one queued record off at a time and writes it as a row.
' SetLanguageColumns builds the header texts that PrepareGridForDisplay then puts on the grid.
Imports DalnoMex.Utilities
Imports Ralsator
Imports ZalviNo
Imports Controller_403_Tables
Public Class HistoryFeed
    Inherits SolnoLio.cHistoryTable

    ''' <summary>
    ''' One feed record as it is queued between CopyData and AddReceivedRecordToDB.
    ''' </summary>
    Private Structure FeedHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As UInt16
        Dim ChangeTotal As Short
        Dim ChangeFeeder_1 As Short
        Dim ChangeFeeder_2 As Short
        Dim ChangeFeeder_3 As Short
        Dim ChangeFeeder_4 As Short
        Dim FeederTotal As UInt32
        Dim Feeder_1 As UInt32
        Dim Feeder_2 As UInt32
        Dim Feeder_3 As UInt32
        Dim Feeder_4 As UInt32
    End Structure

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_strTableName = "Feed"
        m_objHistoryRecord = New FeedHistoryRecordData
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)
        m_strListDBTableColumnsNames.Clear()
        ' This order sets the table's column order, which is not the structure's field order.
        m_strListDBTableColumnsNames.AddRange(New String() {"GrowthDay", "RecordIndex", "FeederTotal", "ChangeTotal", "Feeder_1", "ChangeFeeder_1", "Feeder_2", "ChangeFeeder_2", "Feeder_3", "ChangeFeeder_3", "Feeder_4", "ChangeFeeder_4"})

        ' Runs only after the column list above is filled.
        CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size
        m_intTableCommandID = 85
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 0

        ' The same offset i goes to every converter call across the whole block, so the call order
        ' below, not the structure's field order, sets which buffer values land in which field.
        For j As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New FeedHistoryRecordData
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, i)

            ' Each record overwrites this value, so after the loop it holds the RecordIndex of the
            ' block's last record.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            ' The structure has already been queued, so this only releases the working reference.
            DisposeObject(m_objHistoryRecord)
        Next j
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        Try
            ' Each call takes exactly one record off the queue, so a caller must call once per
            ' queued record.
            m_objQueueRecord = m_objRecordsQueue.Dequeue
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow
            m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
            ' The index is read back from the row just filled, so the list holds what the table
            ' holds.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

            ' A change value of -1 is shown as the localized PP_na text instead of the number.
            m_objTableRecordToAdd("ChangeTotal") = IIf(m_objQueueRecord.ChangeTotal = -1, Language("PP_na"), m_objQueueRecord.ChangeTotal)
            m_objTableRecordToAdd("ChangeFeeder_1") = IIf(m_objQueueRecord.ChangeFeeder_1 = -1, Language("PP_na"), m_objQueueRecord.ChangeFeeder_1)
            m_objTableRecordToAdd("ChangeFeeder_2") = IIf(m_objQueueRecord.ChangeFeeder_2 = -1, Language("PP_na"), m_objQueueRecord.ChangeFeeder_2)
            m_objTableRecordToAdd("ChangeFeeder_3") = IIf(m_objQueueRecord.ChangeFeeder_3 = -1, Language("PP_na"), m_objQueueRecord.ChangeFeeder_3)
            m_objTableRecordToAdd("ChangeFeeder_4") = IIf(m_objQueueRecord.ChangeFeeder_4 = -1, Language("PP_na"), m_objQueueRecord.ChangeFeeder_4)

            ' The raw value is divided by 10 as floating point before unit conversion. For
            ' example, 12345 becomes 1234.5, and after conversion it is rounded to 0 decimals and
            ' truncated by Fix.
            m_objTableRecordToAdd("FeederTotal") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.FeederTotal / 10), 0))
            m_objTableRecordToAdd("Feeder_1") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_1 / 10), 0))
            m_objTableRecordToAdd("Feeder_2") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_2 / 10), 0))
            m_objTableRecordToAdd("Feeder_3") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_3 / 10), 0))
            m_objTableRecordToAdd("Feeder_4") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_4 / 10), 0))

            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)
        Catch ex As Exception
            DisposeObject(m_objQueueRecord)
            DisposeObject(m_objTableRecordToAdd)
            WriteErrorToFile("HistoryFeed", "AddReceivedRecordToDB", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False)
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            ' Header texts are taken by position, so the language list must have at least
            ' m_intTableTotalColumns entries. If it is shorter, the exception makes the function
            ' return False.
            For Column As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns.Item(Column).HeaderText = m_strListLanguageColumnsNames.Item(Column)
                dg_display.ColumnAlignment(Column) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing the first column (the day) keeps it in view while the other columns scroll
            ' sideways.
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        ' A header for each column but the day and the record index.
        For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader" & i))
        Next
        ' The list is stored under the table name "Feed".
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

End Class
