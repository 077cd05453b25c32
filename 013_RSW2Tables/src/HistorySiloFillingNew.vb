' Converts blocks of binary silo-filling history records into data-table rows for a read-only
' grid, with the column set depending on the farm type. InitializeTable appends the type's
' columns, sizes one record from FeedFilling_Struct, creates the table and loads headers. CopyData
' unpacks each record of a block into m_objRecordsQueue, and AddReceivedRecordToDB turns one
' queued record into a row with a converted date and two weights. Breeder farms show the two
' weights as Silo1 and Silo2 instead of Filling and Inventory. HistorySilo2FillingNew derives from
' this class for the second silo.
Imports System.Windows.Forms
Imports DalnoMex

Public Class HistorySiloFillingNew
    Inherits cRSWHistoryTable

    Protected m_intOffset As Integer

    ''' <summary>
    ''' Clock is 32 bits and comes first; CopyData reads the fields in this declared order, and the
    ''' measured size of this structure becomes the record size.
    ''' </summary>
    Protected Structure FeedFilling_Struct
        Dim Clock As UInt32
        Dim RecordIndex As UInt16
        Dim GrowthDay As Int16
        Dim Feed As Int16
        Dim Inventory As Int16
    End Structure

    Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_strTableName = "Silo1 Filling"

        select_last_row = True
        m_intTableCommandID = 26
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The names appended here must match the Item keys that AddReceivedRecordToDB writes for
        ' the same farm type; only egg and breeder keep GrowthDay.
        If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_EGG Then
            m_strListDBTableColumnsNames.AddRange(New String() {"Date", "Filling", "Inventory"})
        ElseIf m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_BREEDER Then
            m_strListDBTableColumnsNames.AddRange(New String() {"Date", "Silo1", "Silo2"})
        Else
            m_strListDBTableColumnsNames.Remove("GrowthDay")
            m_strListDBTableColumnsNames.AddRange(New String() {"Date", "Filling", "Inventory"})
        End If

        ' Sized from an empty instance before the table is created, and m_intRecordSize takes the
        ' same value.
        m_objHistoryRecord = New FeedFilling_Struct()
        struct_size = (sizeof(m_objHistoryRecord))
        DisposeObject(m_objHistoryRecord)
        CreateHistoryDBTable()

        m_intRecordSize = struct_size

        SetLanguageColumns()
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        ' Takes one record per call, so the queue must already hold a record filled by CopyData.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        Select Case m_enumRSW2Type
            Case RSW2_TYPES.TYPE_RSW2_EGG
                m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
                ' Clock is converted from DOS time format, keeping both the date and the time
                ' parts.
                m_objTableRecordToAdd.Item("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DATE_AND_TIME)
                ' Feed and Inventory both pass through WeightToViewNoFormat; the same two fields
                ' fill Filling and Inventory here.
                m_objTableRecordToAdd.Item("Filling") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Feed))
                m_objTableRecordToAdd.Item("Inventory") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Inventory))
            Case RSW2_TYPES.TYPE_RSW2_BREEDER
                m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
                m_objTableRecordToAdd.Item("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DATE_AND_TIME)
                ' For breeders the Feed field fills Silo1 and the Inventory field fills Silo2.
                m_objTableRecordToAdd.Item("Silo1") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Feed))
                m_objTableRecordToAdd.Item("Silo2") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Inventory))
            Case Else
                If m_enumRSW2Type = RSW2_TYPES.TYPE_RSW2_EGG Then
                    m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
                End If
                ' Other types have no GrowthDay column, so only the date and the two weights are
                ' written.
                m_objTableRecordToAdd.Item("Date") = FromDosTimeFormatToTime(m_objQueueRecord.Clock, Date_Part.DATE_AND_TIME)
                m_objTableRecordToAdd.Item("Filling") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Feed))
                m_objTableRecordToAdd.Item("Inventory") = String.Format("{0:0}", WeightToViewNoFormat(m_objQueueRecord.Inventory))
        End Select
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Protected Overrides Sub SetLanguageColumns()
        Dim strColPrefix As String
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        ' Egg, breeder and all other types each read their headers from their own key prefix.
        Select Case m_enumRSW2Type
            Case RSW2_TYPES.TYPE_RSW2_EGG
                strColPrefix = "RSW2_His_Filling_Silo_col_New"
            Case RSW2_TYPES.TYPE_RSW2_BREEDER
                strColPrefix = "RSW2_His_Breeder_Silo_col"
            Case Else
                strColPrefix = "RSW2_His_Filling_Silo_col"
        End Select

        ' Position 0 is translated for every type.
        m_strListLanguageColumnsNames.Add(Language(strColPrefix & "0").ToString)
        ' Breeder farms have a language text for Growth Day only: Date, Silo1 and Silo2 keep
        ' their DB names, and the record index's name comes last, as the others' Index does.
        If m_enumRSW2Type <> RSW2_TYPES.TYPE_RSW2_BREEDER Then
            ' Keys follow column positions, and the " 1" suffix tells this silo apart from the "
            ' 2" used by HistorySilo2FillingNew.
            For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 1
                m_strListLanguageColumnsNames.Add(Language(strColPrefix & i).ToString & " 1")
            Next
        Else
            ' Worked trace: with DB names at positions 0 to 4, the header list becomes the
            ' translation of key 0, then names 2, 3 and 4 as they stand, then name 1.
            For i As Integer = 2 To m_strListDBTableColumnsNames.Count - 1
                m_strListLanguageColumnsNames.Add(m_strListDBTableColumnsNames(i))
            Next
            m_strListLanguageColumnsNames.Add(m_strListDBTableColumnsNames(1))
        End If

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' One running offset serves the whole block; records queued before an exception stay queued,
    ''' and the exception is rethrown.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim temp_ind As Int16 = 0

        Try
            For conv_ind As Int16 = 0 To m_intNofRecordsInBlock - 1
                m_objHistoryRecord = New FeedFilling_Struct()
                ElementConverter(conv_buf, m_objHistoryRecord.Clock, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Feed, data_direction, temp_ind, IsBigEndian)
                ElementConverter(conv_buf, m_objHistoryRecord.Inventory, data_direction, temp_ind, IsBigEndian)
                ' After the loop this holds the RecordIndex of the block's last record.
                m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)
            Next
        Catch ex As Exception
            DisposeObject(m_objHistoryRecord)
            Throw
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Headers are set for all names but the last; under the breeder ordering that last one is
        ' DB name 1.
        For z As Integer = 0 To m_strListLanguageColumnsNames.Count - 2
            dg_display.TheDataGrid.Columns.Item(z).HeaderText = m_strListLanguageColumnsNames.Item(z)
            dg_display.ColumnAlignment(z) = DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        ' Egg and breeder both show four columns, GrowthDay and three named ones; other types show
        ' three, having dropped GrowthDay in InitializeTable.
        Select Case m_enumRSW2Type
            Case RSW2_TYPES.TYPE_RSW2_EGG
                m_intTableTotalColumns = 4
            Case RSW2_TYPES.TYPE_RSW2_BREEDER
                m_intTableTotalColumns = 4
            Case Else
                m_intTableTotalColumns = 3
        End Select
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
    End Sub


End Class
