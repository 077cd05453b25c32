' Pulls history records out of a controller's ring buffer and keeps them as rows of a DataTable,
' newest day and time first. LoadRelatedTableData sets the columns, record size and ring size from
' the selected history items, then works out how many records are pending.
' CurrentControllerTableIndex and PCTableIndex supply the write and read positions that
' CalcTotalRecordsToRead compares. CopyData decodes each record of a block into a
' HistoryViewRecordData and enqueues it, advancing the shared read cursor m_intCalcIndex.
' AddReceivedRecordToDB then dequeues one record per call into the table. InitializeTable must run
' first, because the other steps use the items definition it finds.
Imports DalnoMex
Imports SolnoLio
Imports System.Windows.Forms

Public Class NewHistoryView
    Inherits cPlatinumHistoryBaseClass

    ''' <summary>
    ''' Found by InitializeTable among the related objects; its selected items give the columns,
    ''' their order and the record size.
    ''' </summary>
    Private m_objHistoryViewItemsDefinition As HistoryViewItemsDefinition

    ''' <summary>
    ''' One decoded record: its computed index plus one item struct per selected item, in the
    ''' definition's order.
    ''' </summary>
    Private Structure HistoryViewRecordData
        Public RecordIndex As UInt32
        Public ListItemsData As List(Of HistoryViewItemsDefinition_Struct)

        ''' <summary>
        ''' Structures cannot declare a parameterless constructor, so this argument exists only to
        ''' get a list created; a default-initialised instance has ListItemsData as Nothing.
        ''' </summary>
        Public Sub New(dummy As Integer)
            ListItemsData = New List(Of HistoryViewItemsDefinition_Struct)
        End Sub

        ''' <summary>
        ''' Takes the given list itself as the item list, so later changes made through either
        ''' reference are seen by both.
        ''' </summary>
        Public Sub SetItemsList(ListOfItems As List(Of HistoryViewItemsDefinition_Struct))
            ListItemsData = ListOfItems
        End Sub

        ''' <summary>
        ''' Returns the Value of the first item of the given type, or an empty string if none
        ''' matches; with no As clause the result is typed Object.
        ''' </summary>
        Public Function GetItemValueFromList(ItemType As HISTORY_VIEW_ITEMS)
            For Each item In ListItemsData
                If item.ItemType = ItemType Then Return item.Value
            Next
            Return ""
        End Function
    End Structure


    Sub New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = 2
        select_last_row = True

        m_intTableCommandID = 82
    End Sub

    Public Overrides ReadOnly Property SaveRelatedTableToDB As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' A new list holding the one table name is built on every read.
    ''' </summary>
    Public Overrides ReadOnly Property RelatedTableDBTableNames As List(Of String)
        Get
            Return New List(Of String) From {"History Setup"}
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the doubled value stored by the setter, so setting 150 reads back as 300.
    ''' </summary>
    Public Overrides Property CurrentControllerTableIndex() As Long
        Get
            Return m_intCurrentControllerIndex
        End Get
        Set(ByVal value As Long)
            m_intCurrentControllerIndex = value * 2
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CurrentControllerTableIndex", CByte(m_intControllerID), , "m_intCurrentControllerIndex = " & m_intCurrentControllerIndex.ToString)

            ' While records are still pending from an earlier calculation, only the stored index
            ' changes; the pending count is recalculated only once it has reached zero.
            If m_intTotalNofRecordsToComplete > 0 Then Exit Property : 'the next row are relevant on loading DB only
            '****************************
            CalcTotalRecordsToRead()
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CurrentControllerTableIndex", CByte(m_intControllerID), , "m_intTotalNofRecordsToComplete = " & m_intTotalNofRecordsToComplete.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Set once a positive PC index arrives and never cleared in this class; CopyData uses it to
    ''' decide whether the final read position is wrapped.
    ''' </summary>
    Private m_boolDBExist As Boolean = False
    Private m_listStrNewAddedRowCriteria As New List(Of String)
    ''' <summary>
    ''' Last known read position: the PCTableIndex setter stores the value given, and
    ''' AddReceivedRecordToDB overwrites it with the index of each row it adds.
    ''' </summary>
    Private m_intLastPCIndexUpdate As Long
    Public Overrides Property PCTableIndex() As Long
        Get
            Return m_intLastPCIndexUpdate
        End Get
        Set(ByVal value As Long)
            m_intCurrentPCIndex = value
            m_intLastPCIndexUpdate = m_intCurrentPCIndex
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "PCTableIndex", CByte(m_intControllerID), , "m_intCurrentPCIndex = " & m_intCurrentPCIndex.ToString)
            If value > 0 Then
                m_boolDBExist = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last result CalcRecordIndex returned past the first ring pass, reused when its modulo comes
    ''' out as zero.
    ''' </summary>
    Dim m_intLastIndex As Long
    ''' <summary>
    ''' Read cursor in bytes: set to the PC index by CalcTotalRecordsToRead, advanced by one record
    ''' size per record in CopyData, and used for the block offset and the record index.
    ''' </summary>
    Dim m_intCalcIndex As Long

    ''' <summary>
    ''' Sets how many records remain to read from the controller write index, taken modulo the ring
    ''' size, and the PC read index. With a 6-byte record and a 19998-byte ring, controller 600 and
    ''' PC 300 give (600-300)/6 = 50. Controller 20010 and PC 19980 wrap, giving 12/6 = 2 from the
    ''' ring start plus (19998-19980)/6 = 3 to its end, 5 in all. Controller 25000 with PC 0 gives
    ''' the whole ring, 3333.
    ''' </summary>
    Protected Overrides Sub CalcTotalRecordsToRead()
        ' A Static local in an instance method is kept per instance, so the first-call logging
        ' runs once for each view.
        Static blnFirstTime As Boolean = True

        ' The record size is set by LoadRelatedTableData; before that, every division below would
        ' be by zero.
        If m_intRecordSize = 0 Then Exit Sub ':in case "struct_size" hasn't been calculated yet
        '###############################
        If blnFirstTime = True Then
            Dim strLog As String = String.Format("m_intRecordSize: {0}, m_intCurrentControllerIndex: {1}, m_intControllersHistoryBufferSizeInBytes: {2}", m_intRecordSize, m_intCurrentControllerIndex, m_intControllersHistoryBufferSizeInBytes)
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , strLog)
        End If
        '####################################
        If m_intCurrentControllerIndex > m_intControllersHistoryBufferSizeInBytes And m_intCurrentPCIndex = 0 Then
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , "CASE: m_intCurrentControllerIndex > m_intControllersHistoryBufferSizeInBytes And m_intCurrentPCIndex = 0")
            m_intTotalNofRecordsToComplete = CInt(m_intControllersHistoryBufferSizeInBytes / m_intRecordSize)
        Else
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , "CASE: m_intCurrentControllerIndex > m_intControllersHistoryBufferSizeInBytes And m_intCurrentPCIndex <> 0")
            If ((m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) - m_intCurrentPCIndex) > m_intControllersHistoryBufferSizeInBytes Then
                Dim strLog As String = String.Format("(m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes): {0}", (m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes))
                DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , "CASE: (m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) - m_intCurrentPCIndex > m_intControllersHistoryBufferSizeInBytes " & "==>" & strLog)
                m_intTotalNofRecordsToComplete = CInt(m_intControllersHistoryBufferSizeInBytes / m_intRecordSize)
                '####################################
            ElseIf ((m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) - m_intCurrentPCIndex) < 0 Then
                Dim strLog As String = String.Format("(m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes)={0}, m_intCurrentPCIndex={1}, THE RESULT: {2}", (m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes), m_intCurrentPCIndex, m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes - m_intCurrentPCIndex)
                m_intTotalNofRecordsToComplete = CInt((m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) / m_intRecordSize)
                strLog += vbNewLine & vbTab & vbTab & String.Format("Number of rows from the start of the buffer to the current position of the controller index: {0}", m_intTotalNofRecordsToComplete)
                ' The tail part, from the PC position to the ring end, is added only when the PC
                ' position lies inside the ring.
                If m_intControllersHistoryBufferSizeInBytes > m_intCurrentPCIndex Then
                    '"END of PC > Start of Controller buffer"
                    m_intTotalNofRecordsToComplete += (m_intControllersHistoryBufferSizeInBytes - m_intCurrentPCIndex) / m_intRecordSize
                    strLog += vbNewLine & vbTab & vbTab & String.Format("Number of rows from the current PC index to the END the controller buffer: {0}", (m_intControllersHistoryBufferSizeInBytes - m_intCurrentPCIndex) / m_intRecordSize)
                End If
                DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , "CASE: (m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) - m_intCurrentPCIndex <  0" & "==> " & strLog)
            Else
                DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , "CASE: (m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) - m_intCurrentPCIndex >=  0" & "==> ")
                m_intTotalNofRecordsToComplete = CInt(((m_intCurrentControllerIndex Mod m_intControllersHistoryBufferSizeInBytes) - m_intCurrentPCIndex) / m_intRecordSize)
            End If
        End If
        '#####################################
        m_intCalcIndex = m_intCurrentPCIndex
        '################################
        If blnFirstTime = True Then
            Dim strLog As String = String.Format("m_intTotalNofRecordsToComplete: {0}", m_intTotalNofRecordsToComplete)
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CalcTotalRecordsToRead", CByte(m_intControllerID), , strLog)
            blnFirstTime = False
        End If

        ' Set from the pending count only while it is still zero, so later recalculations leave an
        ' earlier nonzero total unchanged.
        If m_intTotalNofRecords = 0 Then
            m_intTotalNofRecords = m_intTotalNofRecordsToComplete
        End If

    End Sub

    ''' <summary>
    ''' Runs the base initialisation first so _RelatedObjects is filled, then keeps the object whose
    ''' type name is HistoryViewItemsDefinition. If several match, the last one wins; if none does,
    ''' the field stays Nothing and the methods that use it without a check throw
    ''' NullReferenceException.
    ''' </summary>
    Public Overrides Sub InitializeTable(TablePreferncesSet As Object,
                                             Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "HistoryViewItemsDefinition"
                    m_objHistoryViewItemsDefinition = CType(_RelatedObjects(i), HistoryViewItemsDefinition)
            End Select
        Next

        DalnoMex.Utilities.WriteLoggerFile("HistoryView", "InitializeTable", CByte(m_intControllerID), , "START HISTORY VIEW LOADING",, True, , "History", True, True)

    End Sub


    ''' <summary>
    ''' Decodes m_intNofRecordsInBlock records from conv_buf, one 16-bit value per selected item,
    ''' and enqueues each for AddReceivedRecordToDB. The three convertors are set on the items
    ''' definition on every call, before decoding starts.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        m_objHistoryViewItemsDefinition.TempConvertor = New ValueConvertor(AddressOf TempToView)
        m_objHistoryViewItemsDefinition.FeedConvertor = New ValueConvertor(AddressOf WeightToView)
        m_objHistoryViewItemsDefinition.TimeConvertor = New ValueConvertor(AddressOf DalnoMex.Utilities.FromNumToTime)

        ' Starts at 1 and is not reset between items or records, so any position ElementConverterA
        ' keeps in it runs on through the whole block.
        Dim int_temp_arr_index As Integer = 1
        Dim intTempVariable As Short
        Dim temp_struct As HistoryViewItemsDefinition_Struct

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            Try
                m_objHistoryRecord = New HistoryViewRecordData(0)
                For j = 0 To m_objHistoryViewItemsDefinition.SelectedItemsDefinitionList.Count - 1
                    ElementConverterA(conv_buf, intTempVariable, data_direction, int_temp_arr_index)
                    temp_struct = m_objHistoryViewItemsDefinition(j)
                    ' Each raw Short goes through UnSign_to_Unsign_Int before it becomes the
                    ' item's Value.
                    temp_struct.Value = UnSign_to_Unsign_Int(intTempVariable)

                    m_objHistoryRecord.ListItemsData.Add(temp_struct)
                Next
                ' The cursor moves before CalcRecordIndex runs, so a record's index is the byte
                ' position just past it: with 6-byte records read from 0, the first record gets 6.
                m_intCalcIndex += m_intRecordSize
                m_intTotalNofRecordsToComplete -= 1
                ' On the last pending record the cursor becomes the new PC position. Past the ring
                ' end it is wrapped by modulo only when no PC position has ever been positive:
                ' 20004 becomes 6 on a 19998-byte ring, and otherwise stays 20004.
                If m_intTotalNofRecordsToComplete = 0 Then
                    If m_intCalcIndex > m_intControllersHistoryBufferSizeInBytes Then
                        m_intCurrentPCIndex = CLng(IIf(m_boolDBExist = False, m_intCalcIndex Mod m_intControllersHistoryBufferSizeInBytes, m_intCalcIndex))
                    Else
                        m_intCurrentPCIndex = m_intCalcIndex
                    End If
                End If

                m_objHistoryRecord.RecordIndex = CalcRecordIndex()

                DalnoMex.Utilities.WriteLoggerFile("HistoryView", "CopyDate", CByte(m_intControllerID), , "Record Data:," & "m_intCurrentPCIndex = ," & m_intCurrentPCIndex.ToString & ",m_intCalcIndex = ," & m_intCalcIndex & _
                                                  ", RecordIndex = ," & m_objHistoryRecord.RecordIndex & ", Day:," & m_objHistoryRecord.GetItemValueFromList(HISTORY_VIEW_ITEMS.GROWTH_DAY) & _
                                                  ", Time:," & m_objHistoryRecord.GetItemValueFromList(HISTORY_VIEW_ITEMS.HISTORY_TIME))

                ' The record is enqueued before DisposeObject is called on the field.
                m_objRecordsQueue.Enqueue(m_objHistoryRecord)
                DisposeObject(m_objHistoryRecord)

            Catch ex As Exception
                DisposeObject(m_objHistoryRecord)
                ' The new exception carries the original one's full text, stack trace included, as
                ' its message; the original exception type is not kept.
                Throw New Exception(ex.ToString)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' A block is read from the view's own read index (m_intCalcIndex, which CopyData moves on a
    ''' record at a time), in its ring.
    ''' </summary>
    Protected Overrides Sub CalculateOffsetAndByteToRead()
        MyBase.CalculateOffsetAndByteToRead()
        ' Only the offset is replaced; everything else the base call set stays. A cursor of 20010
        ' on a 19998-byte ring gives offset 12.
        m_intOffset = CInt(m_intCalcIndex Mod m_intControllersHistoryBufferSizeInBytes)
    End Sub

    ''' <summary>
    ''' Turns the read cursor into the stored record index. Up to one ring size it is the cursor
    ''' itself; beyond that it is the distance past the first ring, modulo the ring. With 6-byte
    ''' records on a 19998-byte ring, 20004 gives 6. 39996 gives 0, which is replaced by the
    ''' previous result plus 6, so 19992 becomes 19998.
    ''' </summary>
    Private Function CalcRecordIndex() As Long
        'The method is based on trial and error
        If m_intCalcIndex <= m_intControllersHistoryBufferSizeInBytes Then Return m_intCalcIndex
        Dim result As Long = 0
        result = (m_intCalcIndex - m_intControllersHistoryBufferSizeInBytes) Mod m_intControllersHistoryBufferSizeInBytes

        If result = 0 Then result = m_intLastIndex + m_intRecordSize
        m_intLastIndex = result
        Return result
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1 'the first column is the index
    End Sub

    ''' <summary>
    ''' Column i of the grid gets the i-th translated name. These line up because
    ''' ConvertDataFromStructureToDataTable drops RecordIndex and the remaining columns follow the
    ''' selected items' order. The freezing below needs at least two columns.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As Dalnomex.datagridDisplay) As Boolean
        For i As Integer = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
        Next
        dg_display.TheDataGrid.Columns(0).Frozen = True
        dg_display.TheDataGrid.Columns(1).Frozen = True
        dg_display.TheDataGrid.Columns(1).DividerWidth = 3

        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    ''' <summary>
    ''' Hands over a copy without the RecordIndex column, so m_dtObjTableDB itself keeps that
    ''' column.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim copy_dt = m_dtObjTableDB.Copy()
        copy_dt.Columns.Remove("RecordIndex")
        dg_table.Copy(copy_dt.Copy)
    End Sub

    ''' <summary>
    ''' Moves one queued record into m_dtObjTableDB and re-sorts the table. Dequeue on an empty
    ''' queue throws InvalidOperationException, which the handler below wraps like any other error.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()

        Dim dataview_DB_stamp_ordered = New DataView, strHistoryItemNames() As String
        Try
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", CByte(m_intControllerID), , "m_objRecordsQueue.Count = " & m_objRecordsQueue.Count.ToString)
            m_objQueueRecord = m_objRecordsQueue.Dequeue
            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", CByte(m_intControllerID), , "Save record number =, " & m_objQueueRecord.RecordIndex.ToString)

            strHistoryItemNames = m_objHistoryViewItemsDefinition.SelectedItemsNamseList.ToArray
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", CByte(m_intControllerID), , "Added Index =, " & m_objQueueRecord.RecordIndex.ToString)


            DalnoMex.Utilities.WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", CByte(m_intControllerID), , "Record Data:,Index = ," & m_objQueueRecord.RecordIndex & ", Day:," & m_objQueueRecord.GetItemValueFromList(HISTORY_VIEW_ITEMS.GROWTH_DAY) & _
                                               ", Time:," & m_objQueueRecord.GetItemValueFromList(HISTORY_VIEW_ITEMS.HISTORY_TIME))

            m_listStrNewAddedRowCriteria = New List(Of String)
            ' Names and item values are paired by position, so the record's item list must follow
            ' the names' order and hold at least as many items as there are names.
            For index As Integer = 0 To strHistoryItemNames.Length - 1
                Dim strTemp As String

                If m_objQueueRecord.ListItemsData(index).ItemType = HISTORY_VIEW_ITEMS.GROWTH_DAY Then
                    ' The growth day is stored as a whole number padded to three characters, so 7
                    ' becomes "007" and 42 becomes "042"; values of three or more digits are left
                    ' as they are.
                    strTemp = Int(m_objQueueRecord.ListItemsData(index).Value).ToString
                    Select Case strTemp.Length
                        Case 1
                            strTemp = "00" & strTemp
                        Case 2
                            strTemp = "0" & strTemp
                    End Select

                    m_objTableRecordToAdd(strHistoryItemNames(index)) = strTemp
                    ' The padded day and the record's time value form this row's criteria, which
                    ' are added to m_intListAddedIndexes; a new list is made on each call so rows
                    ' do not share one.
                    m_listStrNewAddedRowCriteria.AddRange(New String() {strTemp, m_objQueueRecord.GetItemValueFromList(HISTORY_VIEW_ITEMS.HISTORY_TIME)})

                    m_intListAddedIndexes.Add(m_listStrNewAddedRowCriteria)

                Else
                    m_objTableRecordToAdd(strHistoryItemNames(index)) =
                       m_objQueueRecord.ListItemsData(index).Value
                End If
            Next

            ' Makes PCTableIndex report the index of the most recently added row.
            m_intLastPCIndexUpdate = CType(m_objTableRecordToAdd("RecordIndex"), Long)
            'add record to DB Table
            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
            dataview_DB_stamp_ordered = New DataView(m_dtObjTableDB)
            ' Sorted by day, then time, both descending, so the newest record comes first; the
            ' sort column names are the enum member names.
            dataview_DB_stamp_ordered.Sort = HISTORY_VIEW_ITEMS.GROWTH_DAY.ToString & " DESC," & HISTORY_VIEW_ITEMS.HISTORY_TIME.ToString & " DESC"

            ' ToTable builds a new table, so after this call m_dtObjTableDB refers to a different
            ' object than before.
            m_dtObjTableDB = dataview_DB_stamp_ordered.ToTable

            DisposeObject(m_objQueueRecord)
            DisposeObject(dataview_DB_stamp_ordered)
            DisposeObject(m_objTableRecordToAdd)
        Catch ex As Exception
            DisposeObject(dataview_DB_stamp_ordered)
            DisposeObject(m_objTableRecordToAdd)
            DisposeObject(m_objQueueRecord)
            Throw New Exception(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the table up from the selected items and must run after InitializeTable: RecordIndex
    ''' comes first, then one column per selected name.
    ''' </summary>
    Public Overrides Sub LoadRelatedTableData()
        m_strListDBTableColumnsNames.Clear()
        m_strListDBTableColumnsNames.Add("RecordIndex")
        m_strListDBTableColumnsNames.AddRange(m_objHistoryViewItemsDefinition.SelectedItemsNamseList)


        CreateHistoryDBTable()
        m_dtObjTableDB.TableName = m_strTableName


        ' Each item is one 16-bit value, two bytes, so 7 items give a 14-byte record.
        struct_size = m_objHistoryViewItemsDefinition.SelectedItemsDefinitionList.Count * 2

        m_intRecordSize = struct_size
        ' The ring is the largest whole number of records within 20000 bytes: 14-byte records give
        ' 14 × Fix(20000/14) = 14 × 1428 = 19992. With no selected items the record size is 0, and
        ' CInt of the resulting NaN throws OverflowException.
        m_intControllersHistoryBufferSizeInBytes = CInt(m_intRecordSize * Fix(20000 / m_intRecordSize))

        SetLanguageColumnsNames()

        ' With the record size now nonzero, the pending count can be worked out.
        CalcTotalRecordsToRead()

    End Sub

    ''' <summary>
    ''' Rebuilds the translated column names, one per selected item, and files them under the table
    ''' name; with no items definition, both collections are left empty.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumnsNames()

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        If m_objHistoryViewItemsDefinition Is Nothing Then Exit Sub
        For index As Integer = 0 To m_objHistoryViewItemsDefinition.SelectedItemsNamseList.Count - 1
            m_strListLanguageColumnsNames.Add(m_objHistoryViewItemsDefinition.SelectedItemsNamseList(True)(index))

        Next index

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub


    ''' <summary>
    ''' Counts cells reading "YES", in any letter case, in the first row of the saved setup table.
    ''' It passes only when that count equals the number of selected items: YES, no, Yes gives 2 and
    ''' matches two selected items. The argument is late bound, and a table with no rows throws on
    ''' Rows(0).
    ''' </summary>
    Public Overrides Function VerifyRelatedTableData(HistorySetupSavedData As Object, Optional RelatedTableSavedData As DataTable = Nothing) As Boolean
        Dim count As Integer = 0
        For i As Integer = 0 To HistorySetupSavedData.Columns.Count - 1
            If HistorySetupSavedData.Rows(0)(i).ToString.ToUpper = "YES" Then count += 1
        Next
        If count = m_objHistoryViewItemsDefinition.SelectedItemsNamseList.Count Then Return True
        Return False
    End Function
End Class
