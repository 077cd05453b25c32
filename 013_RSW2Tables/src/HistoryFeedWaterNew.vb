' Turns blocks of binary feed-and-water history records into rows of a data table shown in a
' read-only grid. InitializeTable extends the inherited column list by farm type, sizes one record
' from FeedWater_Struct, builds the table and loads translated headers. CopyData then unpacks
' every record of a block from conv_buf into m_objRecordsQueue. Each AddReceivedRecordToDB call
' takes one queued record and writes it as a formatted row. SetRowsAndColsNum and
' PrepareGridForDisplay size and label the grid from the same column lists.
Imports System.Windows.Forms
Imports DalnoMex

Public Class HistoryFeedWaterNew
    Inherits cRSWHistoryTable

    Protected m_intOffset As Integer

    ''' <summary>
    ''' CopyData reads the fields in this declared order, so reordering or resizing a field changes
    ''' both the expected record layout and the size measured in InitializeTable.
    ''' </summary>
    Public Structure FeedWater_Struct
        Dim Ddate As UInt16
        Dim GrowthDay As Int16
        Dim RecordIndex As UInt16
        Dim Water As UInt16
        Dim Feed As UInt16
        Dim Water_Feed As UInt16
    End Structure

    Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_strTableName = "Feed And Water"
        select_last_row = True
        m_intTableCommandID = 62
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Column names must be final here, before CreateHistoryDBTable and SetLanguageColumns run,
        ' because SetLanguageColumns builds one header per name; only the egg type keeps
        ' GrowthDay.
        If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_EGG Then
            m_strListDBTableColumnsNames.AddRange(New String() {"Feed", "Water", "W/F"})
        Else
            m_strListDBTableColumnsNames.Remove("GrowthDay")
            m_strListDBTableColumnsNames.AddRange(New String() {"Feed", "Water", "W/F"})
        End If
        m_objHistoryRecord = New FeedWater_Struct()
        ' The size of one record is measured from an empty instance, and m_intRecordSize later
        ' takes the same value.
        struct_size = (sizeof(m_objHistoryRecord))
        DisposeObject(m_objHistoryRecord)
        CreateHistoryDBTable()

        m_intRecordSize = struct_size

        SetLanguageColumns()
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Declared outside the loop and passed to every conversion, so it is never reset between
        ' the records of one block.
        Dim temp_ind As Int16 = 0

        Try
            ' With zero records in the block the loop does nothing and the queue is unchanged.
            For conv_ind As Int16 = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New FeedWater_Struct()
                ElementConverter(conv_buf, m_objHistoryRecord.Ddate, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Water, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Feed, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Water_Feed, data_direction, temp_ind, IsBigEndian)
                ' After the loop this holds the RecordIndex of the block's last record.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            ' Records queued before the failure stay in the queue, and the exception is rethrown
            ' to the caller.
            DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Return DisplayDataGridVer(dg_display)
    End Function

    Private Function DisplayDataGridVer(ByRef dg_display As datagridDisplay) As Boolean
        ' Stops one short of the list's end, so the last translated name gets no header text or
        ' centring here.
        For z As Integer = 0 To m_strListLanguageColumnsNames.Count - 2
            dg_display.TheDataGrid.Columns.Item(z).HeaderText = m_strListLanguageColumnsNames.Item(z)
            dg_display.ColumnAlignment(z) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Egg shows GrowthDay plus Feed, Water and W/F; other types dropped GrowthDay in
        ' InitializeTable and show three.
        If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_EGG Then
            m_intTableTotalColumns = 4
        Else
            m_intTableTotalColumns = 3
        End If
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
    End Sub


    Private Sub UpdateDataGridVer(ByRef dg_table As datagridTable)
        UpdateHelpArray(dg_table)

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The index is read back from the row through Val, so the list holds the same value the
        ' row stores.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))
        If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_EGG Then
            m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        End If
        ' Feed passes through WeightToViewNoFormat before formatting, whereas Water is written as
        ' received.
        m_objTableRecordToAdd.Item("Feed") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Feed))
        m_objTableRecordToAdd.Item("Water") = String.Format("{0:0}", m_objQueueRecord.Water)
        ' The ratio is stored in hundredths: a raw value of 275 becomes 2.75, and 5 becomes 0.05.
        m_objTableRecordToAdd.Item("W/F") = String.Format("{0:0.00}", m_objQueueRecord.Water_Feed / 100)
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumns()
        Dim col_strarrind As Byte = 0
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        Dim strColPrefix As String = "RSW2_His_Feed_Water_Col"
        If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_TRAF Then
            col_strarrind = 1
        End If
        ' Keys are the prefix plus a position: with five column names, egg and other types read
        ' Col0 to Col4, while TRAF starts at Col1 and yields four headers.
        For i As Integer = col_strarrind To m_strListDBTableColumnsNames.Count - 1
            m_strListLanguageColumnsNames.Add(Language(strColPrefix & i).ToString)
        Next
        ' Both collections were cleared first, so calling this again replaces the headers under
        ' the table name instead of adding a second entry.
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

End Class
