' Reads feed history records from binary blocks, turns each record into a row of a data table, and
' shows the table as a grid or a chart. InitializeTable sets up the column list, record size and
' table that the other methods use, choosing them by Table_Version. CopyData decodes a block from
' conv_buf into FeedHistoryRecordDataBreeder values and queues them. AddReceivedRecordToDB then
' takes one queued record at a time, scales and formats its values and adds the row. Version 3 and
' later add a PerBird value, which moves the grid and header layout by one column.
Imports DalnoMex

Public Class HistoryFeedBreeder

    Inherits cPlatinumProHistoryTable

    ''' <summary>
    ''' Sets the table's name and command ID and asks for column headers and for the last row to be
    ''' selected. The name "Feed" is also the key under which SetLanguageColumns stores the header
    ''' list.
    ''' </summary>
    Sub New()
        MyBase.New()
        m_strTableName = "Feed"
        _ShowColumnsHeader = True
        select_last_row = True
        m_intTableCommandID = 85
    End Sub

    ''' <summary>
    ''' The record size starts as the size of the whole structure, and versions 1 and 2 subtract
    ''' PerBird because their records lack it. The fields' own widths add up to 74 bytes, or 70
    ''' without PerBird's 4-byte Single. The column names must be in the list before
    ''' SetLanguageColumns runs, because its header loop runs off the list's count.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_objHistoryRecord = New FeedHistoryRecordDataBreeder
        struct_size = Utilities.sizeof(m_objHistoryRecord)

        ' Version 3 lists PerBird ahead of the totals, so its grid columns are shifted by one
        ' against versions 1 and 2.
        Select Case Table_Version
            Case 1, 2
                m_strListDBTableColumnsNames.AddRange({"FeederTotal", "ChangeTotal", "Feeder_1", "ChangeFeeder_1", "Feeder_2", "ChangeFeeder_2", "Feeder_3", "ChangeFeeder_3", "Feeder_4", "ChangeFeeder_4", _
                                       "Feeder_5", "ChangeFeeder_5", "Feeder_6", "ChangeFeeder_6", "Feeder_7", "ChangeFeeder_7", "Feeder_8", "ChangeFeeder_8", "Feeder_9", "ChangeFeeder_9", "Feeder_10", "ChangeFeeder_10"})
                struct_size -= Utilities.sizeof(m_objHistoryRecord.PerBird)
            Case Else
                m_strListDBTableColumnsNames.AddRange({"PerBird", "FeederTotal", "ChangeTotal", "Feeder_1", "ChangeFeeder_1", "Feeder_2", "ChangeFeeder_2", "Feeder_3", "ChangeFeeder_3", "Feeder_4", "ChangeFeeder_4", _
                                         "Feeder_5", "ChangeFeeder_5", "Feeder_6", "ChangeFeeder_6", "Feeder_7", "ChangeFeeder_7", "Feeder_8", "ChangeFeeder_8", "Feeder_9", "ChangeFeeder_9", "Feeder_10", "ChangeFeeder_10"})
        End Select

        Utilities.DisposeObject(m_objHistoryRecord)
        CreateHistoryDBTable()
        SetLanguageColumns()
        ' m_intRecordSize takes the version-adjusted size, so a version 2 record is counted
        ' without PerBird's 4 bytes.
        m_intRecordSize = struct_size
    End Sub

    ''' <summary>
    ''' Picks the decoder by Table_Version. Both decoders read the same fields in the same order,
    ''' and version 3 also reads PerBird last.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1, 2
                CopyDataVer2(data_direction)
            Case Else
                CopyDataVer3(data_direction)
        End Select
    End Sub
    ''' <summary>
    ''' Decodes m_intNofRecordsInBlock records from conv_buf into new structures and queues each one
    ''' for AddReceivedRecordToDB. The block order is GrowthDay, RecordIndex, the change values,
    ''' then the weights, which differs from the DB column order. The calls must keep this order to
    ''' match the block layout.
    ''' </summary>
    Sub CopyDataVer2(ByVal data_direction As DataDirection)
        ' ptr is set once per block, not per record, so each record continues where
        ' ElementConverterA left the previous one.
        Dim ptr As Integer = 0

        For i = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New FeedHistoryRecordDataBreeder
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_5, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_6, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_7, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_8, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_9, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_10, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_5, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_6, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_7, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_8, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_9, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_10, data_direction, ptr)
            ' After the loop this holds the index of the block's last record.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Utilities.DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    ''' <summary>
    ''' Reads the same layout as CopyDataVer2, with the PerBird Single read after Feeder_10, so each
    ''' record is 4 bytes longer.
    ''' </summary>
    Sub CopyDataVer3(ByVal data_direction As DataDirection)
        Dim ptr As Integer = 0
        For i = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New FeedHistoryRecordDataBreeder
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeTotal, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_1, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_2, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_3, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_4, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_5, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_6, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_7, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_8, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_9, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.ChangeFeeder_10, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.FeederTotal, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_1, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_2, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_3, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_4, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_5, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_6, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_7, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_8, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_9, data_direction, ptr)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Feeder_10, data_direction, ptr)
            ' PerBird comes last in the block even though it is the first version 3 column in the
            ' DB list.
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.PerBird, data_direction, ptr)

            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Utilities.DisposeObject(m_objHistoryRecord)
        Next
    End Sub
    ''' <summary>
    ''' Sets header text and centred alignment per column from language keys, then makes the grid
    ''' read-only with column 0 frozen. Any exception, such as the grid having fewer columns than
    ''' m_intTableTotalColumns, makes it return False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            Dim i As Integer
            Select Case Table_Version
                Case 1, 2

                    ' In versions 1 and 2, column i uses key FeedHistoryColumnsHeader followed by
                    ' i, column 0 included.
                    For i = 0 To m_intTableTotalColumns - 1
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("FeedHistoryColumnsHeader" & i)
                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                    Next
                Case Else

                    ' Column 0 keeps its existing header and column 1 gets PerBird's key 23. Each
                    ' later column i uses key i - 1, so column 2 gets key 1, the same key that
                    ' column 1 has in version 2.
                    dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language("FeedHistoryColumnsHeader23")
                    dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
                    For i = 2 To m_intTableTotalColumns - 1
                        dg_display.TheDataGrid.Columns(i).HeaderText = Language("FeedHistoryColumnsHeader" & i - 1)
                        dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                    Next


            End Select
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            Return True

        Catch ex As Exception

            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rebuilds the header list from scratch, with the day first, and stores it under the table
    ''' name. Both lists are cleared first, so repeated calls leave no stale names and no duplicate
    ''' key.
    ''' </summary>
    Protected Overrides Sub SetLanguageColumns()


        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        Dim i As Integer
        Select Case Table_Version
            Case 1, 2

                ' The loop stops two short of the DB column count. Version 3 mirrors it with key
                ' 23 for PerBird and the keys shifted down by one, as in PrepareGridForDisplay.
                For i = 1 To m_strListDBTableColumnsNames.Count - 2
                    m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader" & i))
                Next
            Case Else
                m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader23"))
                For i = 2 To m_strListDBTableColumnsNames.Count - 2
                    m_strListLanguageColumnsNames.Add(Language("FeedHistoryColumnsHeader" & i - 1))
                Next


        End Select


        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' Charts a copy of the grid's table, so removing columns leaves the displayed data untouched
    ''' and the change counts stay out of the chart. Nothing here catches exceptions, and the
    ''' function always returns True once the chart is shown.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        dt = dg_table.GetDataTable.Copy
        ' The change columns are removed by name, as their places differ with the PerBird column
        ' of version 3 on.
        For Each strColumn As String In {"ChangeTotal", "ChangeFeeder_1", "ChangeFeeder_2", "ChangeFeeder_3", "ChangeFeeder_4", "ChangeFeeder_5", _
                                         "ChangeFeeder_6", "ChangeFeeder_7", "ChangeFeeder_8", "ChangeFeeder_9", "ChangeFeeder_10"}
            ' Remove throws if a name is missing, so every listed column must exist in the table.
            dt.Columns.Remove(strColumn)
        Next
        m_objChart = New ZalviNo.Chart(dt, form_title, file_path, TableCaption, 13, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False

        m_objChart.AxisYInterval = 0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function

    ''' <summary>
    ''' Takes one record off the queue filled by CopyData and adds it as a row, scaling the weights
    ''' and marking missing change values. If the dequeue or any step throws, the error is written
    ''' to the error file with the controller and command IDs and the row is not added. The row and
    ''' the record are disposed either way.
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()
        Try
            m_objQueueRecord = m_objRecordsQueue.Dequeue
            m_objTableRecordToAdd = m_dtObjTableDB.NewRow

            m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
            m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
            ' The index is also kept in m_intListAddedIndexes, read back from the row through Val.
            m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
            If Table_Version >= 3 Then
                ' PerBird is divided by 10 before WeightToViewNoFormat and shown with three
                ' decimals; for example, a stored 125 enters the conversion as 12.5.
                m_objTableRecordToAdd("PerBird") = String.Format("{0:0.000}", WeightToViewNoFormat(m_objQueueRecord.PerBird / 10))

            End If
            ' A change value of -1 or 255 means no data and is shown as the language's PP_na text.
            ' IIf evaluates both branches, so the Language call runs for every change column.
            m_objTableRecordToAdd("ChangeTotal") = IIf(m_objQueueRecord.ChangeTotal = -1 Or m_objQueueRecord.ChangeTotal = 255, Language("PP_na"), m_objQueueRecord.ChangeTotal)
            m_objTableRecordToAdd("ChangeFeeder_1") = IIf(m_objQueueRecord.ChangeFeeder_1 = -1 Or m_objQueueRecord.ChangeFeeder_1 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_1)

            m_objTableRecordToAdd("ChangeFeeder_2") = IIf(m_objQueueRecord.ChangeFeeder_2 = -1 Or m_objQueueRecord.ChangeFeeder_2 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_2)
            m_objTableRecordToAdd("ChangeFeeder_3") = IIf(m_objQueueRecord.ChangeFeeder_3 = -1 Or m_objQueueRecord.ChangeFeeder_3 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_3)
            m_objTableRecordToAdd("ChangeFeeder_4") = IIf(m_objQueueRecord.ChangeFeeder_4 = -1 Or m_objQueueRecord.ChangeFeeder_4 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_4)
            m_objTableRecordToAdd("ChangeFeeder_5") = IIf(m_objQueueRecord.ChangeFeeder_5 = -1 Or m_objQueueRecord.ChangeFeeder_5 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_5)
            m_objTableRecordToAdd("ChangeFeeder_6") = IIf(m_objQueueRecord.ChangeFeeder_6 = -1 Or m_objQueueRecord.ChangeFeeder_6 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_6)
            m_objTableRecordToAdd("ChangeFeeder_7") = IIf(m_objQueueRecord.ChangeFeeder_7 = -1 Or m_objQueueRecord.ChangeFeeder_7 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_7)
            m_objTableRecordToAdd("ChangeFeeder_8") = IIf(m_objQueueRecord.ChangeFeeder_8 = -1 Or m_objQueueRecord.ChangeFeeder_8 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_8)
            m_objTableRecordToAdd("ChangeFeeder_9") = IIf(m_objQueueRecord.ChangeFeeder_9 = -1 Or m_objQueueRecord.ChangeFeeder_9 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_9)
            m_objTableRecordToAdd("ChangeFeeder_10") = IIf(m_objQueueRecord.ChangeFeeder_10 = -1 Or m_objQueueRecord.ChangeFeeder_10 = 255, Language("PP_na"), m_objQueueRecord.ChangeFeeder_10)
            ' Each weight is divided by 10, passed through WeightToViewNoFormat and rounded to no
            ' decimals, and Fix drops any fraction left. For example, a raw 12345 enters the
            ' conversion as 1234.5.
            m_objTableRecordToAdd("FeederTotal") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.FeederTotal / 10), 0))
            m_objTableRecordToAdd("Feeder_1") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_1 / 10), 0))
            m_objTableRecordToAdd("Feeder_2") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_2 / 10), 0))
            m_objTableRecordToAdd("Feeder_3") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_3 / 10), 0))
            m_objTableRecordToAdd("Feeder_4") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_4 / 10), 0))
            m_objTableRecordToAdd("Feeder_5") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_5 / 10), 0))
            m_objTableRecordToAdd("Feeder_6") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_6 / 10), 0))
            m_objTableRecordToAdd("Feeder_7") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_7 / 10), 0))
            m_objTableRecordToAdd("Feeder_8") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_8 / 10), 0))
            m_objTableRecordToAdd("Feeder_9") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_9 / 10), 0))
            m_objTableRecordToAdd("Feeder_10") = Fix(RoundNumber(WeightToViewNoFormat(m_objQueueRecord.Feeder_10 / 10), 0))

            m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Catch ex As Exception
            Utilities.WriteErrorToFile("HistoryFeed Breeder", "AddReceivedRecordToDB", m_intControllerID, m_intTableCommandID, ex.ToString)


        End Try

        Utilities.DisposeObject(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
    End Sub


    ''' <summary>
    ''' Holds one decoded record, with its fields in the order the block is read, not the DB column
    ''' order. Change values are signed 16-bit, so -1 fits, while the weights are unsigned 32-bit
    ''' and are divided by 10 when stored. PerBird is read only from version 3 on.
    ''' </summary>
    Private Structure FeedHistoryRecordDataBreeder
        Dim GrowthDay As Int16
        Dim RecordIndex As UInt16
        Dim ChangeTotal As Int16
        Dim ChangeFeeder_1 As Int16
        Dim ChangeFeeder_2 As Int16
        Dim ChangeFeeder_3 As Int16
        Dim ChangeFeeder_4 As Int16
        Dim ChangeFeeder_5 As Int16
        Dim ChangeFeeder_6 As Int16
        Dim ChangeFeeder_7 As Int16
        Dim ChangeFeeder_8 As Int16
        Dim ChangeFeeder_9 As Int16
        Dim ChangeFeeder_10 As Int16
        Dim FeederTotal As UInt32
        Dim Feeder_1 As UInt32
        Dim Feeder_2 As UInt32
        Dim Feeder_3 As UInt32
        Dim Feeder_4 As UInt32
        Dim Feeder_5 As UInt32
        Dim Feeder_6 As UInt32
        Dim Feeder_7 As UInt32
        Dim Feeder_8 As UInt32
        Dim Feeder_9 As UInt32
        Dim Feeder_10 As UInt32
        Dim PerBird As Single
    End Structure
End Class
