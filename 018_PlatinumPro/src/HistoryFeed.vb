' Keeps the feed history table: unpacks blocks of fixed-layout binary records into a queue, then
' turns each queued record into a database row with "not available" text and scaled weights. It
' also sets the grid headers and builds a chart from the table. InitializeTable must run first,
' because it sets the column names, the record size and the language columns the other methods
' rely on. CopyData fills the queue one block at a time, and each AddReceivedRecordToDB call takes
' one record off it.
Imports DalnoMex
Public Class HistoryFeed
    Inherits cPlatinumProHistoryTable

#Region " Code "

    ''' <summary>
    ''' The field order is the binary layout: seven 16-bit fields, then five 32-bit fields.
    ''' CopyDataVer1 reads them in this order, and the same structure is measured for the record
    ''' size.
    ''' </summary>
    Private Structure FeedHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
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
    ''' <summary>
    ''' The table name also keys the language column list in SetLanguageColumns. The command ID goes
    ''' into error log entries.
    ''' </summary>
    Public Sub New()
        m_strTableName = "Feed"
        _ShowColumnsHeader = True
        select_last_row = True
        m_intTableCommandID = 85
    End Sub
    ''' <summary>
    ''' The column list puts each feeder before its change column, with totals first. The binary
    ''' layout instead groups all change values ahead of all weights.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        Call MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        'define an object for the current history record
        m_objHistoryRecord = New FeedHistoryRecordData
        'add names of record columns names
        'note: columns names in the database tables cannot include any spaces
        Call m_strListDBTableColumnsNames.AddRange(New String() {"FeederTotal", "ChangeTotal", "Feeder_1", "ChangeFeeder_1", "Feeder_2", "ChangeFeeder_2", "Feeder_3", "ChangeFeeder_3", "Feeder_4", "ChangeFeeder_4"})
        'get the size of the history record
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        ' The instance was only needed to measure the record size, so it is released before the
        ' table is created.
        Call Utilities.DisposeObject(m_objHistoryRecord)
        ' Runs after the column names are appended and the size is measured.
        Call CreateHistoryDBTable()
        Call SetLanguageColumns()
        m_intRecordSize = struct_size
    End Sub
    ''' <summary>
    ''' Always uses the version 1 layout.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Call CopyDataVer1(data_direction)
    End Sub
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The offset is never moved here, so each conversion call must advance it. It is not reset
        ' per record, so the records sit back to back in conv_buf.
        Dim offset As Integer = 0

        For record_index As Integer = 0 To m_intNofRecordsInBlock - 1
            'Get new history record of the BlockToRead
            m_objHistoryRecord = New FeedHistoryRecordData

            ' Swapping any two calls would shift every later field and corrupt the rest of the
            ' block.
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, offset)

            ' The weights follow the change values as 32-bit unsigned fields.
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, offset)
            Call Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, offset)

            'set the current needed PCIndex to be requested. if this is the last record the value will be updated when next block is received
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            'add the record to the queue FIFO
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            'finished with the record release its resources
            Call Utilities.DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    ''' <summary>
    ''' Header text comes from language keys indexed by grid column, starting at 0. Any exception,
    ''' such as a column index past the grid's columns, makes the method return False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            For col_index As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(col_index).HeaderText = CStr(Language("FeedHistoryColumnsHeader" & col_index))
                dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing column 0 keeps it visible during horizontal scrolling.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Protected Overrides Sub SetLanguageColumns()
        'clear current lang. columns list
        Call m_strListLanguageColumnsNames.Clear()
        'clear current lang. columns list key
        Call m_strKeyListLanguageColumnsNames.Clear()

        ' The first language column uses the day label rather than a numbered header key.
        Call m_strListLanguageColumnsNames.Add(CStr(Language("PP_Day")))
        ' With the 10 column names added in InitializeTable, the loop runs from 1 to 8, giving
        ' nine language entries including the day label.
        For col_index As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            Call m_strListLanguageColumnsNames.Add(CStr(Language("FeedHistoryColumnsHeader" & col_index)))
        Next

        ' The keyed list was cleared above, so the table name is added only once per call.
        Call m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim NewTable As New Data.DataTable

        'get a copy of the datagridTable
        NewTable = dg_table.GetDataTable.Copy

        ' The chart shows no change column.
        For Each strColumn As String In {"ChangeTotal", "ChangeFeeder_1", "ChangeFeeder_2", "ChangeFeeder_3", "ChangeFeeder_4"}
            ' The work is done on a copy, so the grid's own table keeps these columns. Removing a
            ' column the table lacks throws here, because this method has no handler.
            NewTable.Columns.Remove(strColumn)
        Next

        m_objChart = New ZalviNo.Chart(NewTable, form_title, file_path, Me.TableCaption, 13, 0)
        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0.0# 'Y axis labels interval ,  0 means Auto
        m_objChart.InitializeChart()
        m_objChart.ShowChart() 'show the chart
        Return True
    End Function
    ''' <summary>
    ''' Handles one queued record per call. Any failure, including dequeuing from an empty queue, is
    ''' logged instead of raised.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Try
            m_objQueueRecord = m_objRecordsQueue.Dequeue
            'create a new record
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow
            'add the record to the table
            m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
            ' The index is recorded before the rest of the row is filled.
            Call m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
            ' A value of -1 or 255 is shown as the language "not available" text; any other value
            ' is stored as is. IIf evaluates both branches, so the language lookup runs every
            ' time.
            m_objTableRecordToAdd("ChangeTotal") = IIf(m_objQueueRecord.ChangeTotal = -1 Or m_objQueueRecord.ChangeTotal = 255, Language("PP_na"), m_objQueueRecord.ChangeTotal)
            m_objTableRecordToAdd("ChangeFeeder_1") = IIf(m_objQueueRecord.ChangeFeeder_1 = -1 Or m_objQueueRecord.ChangeFeeder_1 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_1)
            m_objTableRecordToAdd("ChangeFeeder_2") = IIf(m_objQueueRecord.ChangeFeeder_2 = -1 Or m_objQueueRecord.ChangeFeeder_2 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_2)
            m_objTableRecordToAdd("ChangeFeeder_3") = IIf(m_objQueueRecord.ChangeFeeder_3 = -1 Or m_objQueueRecord.ChangeFeeder_3 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_3)
            m_objTableRecordToAdd("ChangeFeeder_4") = IIf(m_objQueueRecord.ChangeFeeder_4 = -1 Or m_objQueueRecord.ChangeFeeder_4 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_4)

            ' The raw weight is divided by 10 before the unit conversion, so a raw 12345 enters as
            ' 1234.5. The result is rounded to zero decimals and then truncated with Fix.
            m_objTableRecordToAdd("FeederTotal") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.FeederTotal / 10), 0))
            m_objTableRecordToAdd("Feeder_1") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_1 / 10), 0))
            m_objTableRecordToAdd("Feeder_2") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_2 / 10), 0))
            m_objTableRecordToAdd("Feeder_3") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_3 / 10), 0))
            m_objTableRecordToAdd("Feeder_4") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_4 / 10), 0))

            'add the new record to the table of the DB
            Call m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Catch ex As Exception
            ' Logs the exception with the controller and command IDs.
            Call Utilities.WriteErrorToFile("HistoryFeed", "AddReceivedRecordToDB", m_intControllerID, m_intTableCommandID, ex.ToString)
        End Try
        'release resources
        Call Utilities.DisposeObject(m_objTableRecordToAdd)
        ' Runs whether or not the row was added, releasing both working objects.
        Call Utilities.DisposeObject(m_objQueueRecord)
    End Sub

#End Region

End Class
