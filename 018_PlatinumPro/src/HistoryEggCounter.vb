' Reads blocks of egg-counter history records, queues them, stores them as rows in a history table
' and charts them. InitializeTable sizes one record from the group's counter count and creates the
' DB table. CopyData then unpacks m_intNofRecordsInBlock records from conv_buf into fresh
' structures and enqueues them, and AddReceivedRecordToDB dequeues one per call into a new row.
' Each step asks m_objDevicesGroupsManager for the EggCounter OUTPUT count, so the record size,
' the buffer layout and the counter columns "1" to N all depend on that count staying the same.
Imports System.Windows.Forms
Imports DalnoMex

Public Class HistoryEggCounter
    Inherits cPlatinumProHistoryTable
    Private TOTAL_EGG_COUNTER As Integer

    ''' <summary>
    ''' One history record holds a growth day and a record index, followed by one unsigned counter
    ''' per egg counter.
    ''' </summary>
    Private Structure EggBeltHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort

        Public EggCounter As UInteger() ' array size of Nof EggCounters

        ''' <summary>
        ''' ReDim takes the upper bound, so callers pass count - 1: with 4 counters they pass 3 and
        ''' get indices 0 to 3.
        ''' </summary>
        Public Sub New(ByVal NofEggCounter As Integer)
            ReDim EggCounter(NofEggCounter)
        End Sub
    End Structure

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_strTableName = "Egg Counter"
        select_last_row = True
        m_intTableCommandID = 279
    End Sub

#End Region

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' A record built only to measure struct_size before the DB table is created.
        m_objHistoryRecord = New EggBeltHistoryRecordData(m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", DalnoMex.TypeOfIO.OUTPUT) - 1)
        struct_size = sizeof(m_objHistoryRecord)
        Me.CreateHistoryDBTable()

        m_intRecordSize = struct_size
        DisposeObject(m_objHistoryRecord)
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' The index is not reset between records, so the records in a block are read back to back
        ' from conv_buf.
        Dim conv_buf_index As Integer = 0

        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            ' A new record is built each iteration so its EggCounter array is not shared with the
            ' record enqueued before it.
            m_objHistoryRecord = New EggBeltHistoryRecordData(m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", DalnoMex.TypeOfIO.OUTPUT) - 1)

            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, conv_buf_index)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, conv_buf_index)
            For j As Integer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", DalnoMex.TypeOfIO.OUTPUT) - 1
                ElementConverterA(conv_buf, m_objHistoryRecord.EggCounter(j), data_direction, conv_buf_index)
            Next

            ' After the loop this holds the RecordIndex of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            Dim col_index As Integer

            For col_index = 0 To m_intTableTotalColumns - 1
                ' This throws if the language list has fewer names than m_intTableTotalColumns;
                ' the Catch then shows the message and returns False.
                dg_display.TheDataGrid.Columns(col_index).HeaderText = m_strListLanguageColumnsNames.Item(col_index)
                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
            Next

            dg_display.TheDataGrid.ReadOnly = True
            ' Keeps the Day column in view while scrolling across many counter columns.
            dg_display.TheDataGrid.Columns.Item(0).Frozen = True

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryEggCounter::DisplayDataGridVer1")
            Return False
        End Try

    End Function

    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' Counter columns are named "1" to N, the same keys AddReceivedRecordToDB writes to.
        Dim CounterCount As Integer = m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", DalnoMex.TypeOfIO.OUTPUT)
        For i As Integer = 1 To CounterCount
            m_strListDBTableColumnsNames.Add(CStr(i))
        Next

        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Day")))
        ' Header labels are "Day" followed by the numbers 1 to Count - 2 of the DB column list.
        For ColumnIndex As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(ColumnIndex.ToString())
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        ' Records leave in the order CopyData queued them, and each call adds one row.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' RecordIndex is also kept in m_intListAddedIndexes, read back through Val.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        For iLoopCounter As Integer = 0 To m_objDevicesGroupsManager.MaxDevicesInGroup("EggCounter", DalnoMex.TypeOfIO.OUTPUT) - 1
            ' Counter j goes into column "j+1", so counter 0 lands in column "1".
            m_objTableRecordToAdd((iLoopCounter + 1).ToString()) = m_objQueueRecord.EggCounter(iLoopCounter)
        Next

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim tmp_dt As New DataTable
        ' The chart gets a copy, so the grid's own table is left as it is.
        tmp_dt = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(tmp_dt, form_title, file_path, Me.TableCaption, 29, 0)
        m_objChart.Language = Me.LangCollection
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Double
        m_objChart.AllowUpdateChart = False 'Because we dont work with serial port
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

End Class
