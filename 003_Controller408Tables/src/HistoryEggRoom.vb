' Stores the egg room's history. The constructor defines the record layout and the database
' columns. CopyData unpacks each received block of binary records from conv_buf into
' m_objRecordsQueue. AddReceivedRecordToDB later takes that queue one record at a time and writes
' it into m_dtObjTableDB, scaling the values and marking missing readings. SetLanguageColumns and
' PrepareGridForDisplay build the localized grid headers, and LoadChart charts a copy of the
' grid's data. The queue is the hand-off between receiving and storing, so CopyData must have
' queued a record before each dequeue.
Imports System.Windows.Forms
Imports DalnoMex
Imports ZalviNo

Public Class HistoryEggRoom
    Inherits SolnoLio.cHistoryTable

    ''' <summary>
    ''' One history record as laid out in the controller data; CopyData reads its fields in exactly
    ''' this declaration order.
    ''' </summary>
    Private Structure EggRoomHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public TemperateAverage As Short
        Public TemperateMinimum As Short
        Public TemperateMaximum As Short
        Public HumidityAverage As Short
        Public HumidityMinimum As Short
        Public HumidityMaximum As Short
    End Structure
    Public Sub New()
        MyBase.New()
        _ShowColumnsHeader = True
        m_objHistoryRecord = New EggRoomHistoryRecordData
        ' This size later becomes m_intRecordSize, the byte length of one record in a received
        ' block.
        struct_size = Utilities.sizeof(m_objHistoryRecord)
        Utilities.DisposeObject(m_objHistoryRecord)

        m_strTableName = "Egg Room"

        ' This order sets the header order built in SetLanguageColumns (minimum, average,
        ' maximum), which differs from the average-first order of the binary record.
        m_strListDBTableColumnsNames.AddRange(New String() {"TemperateMinimum",
                                                          "TemperateAverage",
                                                          "TemperateMaximum",
                                                          "HumidityMinimum",
                                                          "HumidityAverage",
                                                          "HumidityMaximum"})

        CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
        ' Command 167 is also written with any error that PrepareGridForDisplay logs.
        m_intTableCommandID = 167
    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Dim i As Integer = 0
        For ii As Integer = 0 To m_intNofRecordsInBlock - 1

            ' A fresh structure for each record means no field value carries over from the
            ' previous record.
            m_objHistoryRecord = New EggRoomHistoryRecordData   ' this is how we make "defaultt" structure

            ' Every field goes through the same converter and offset i, in the structure's
            ' declaration order, so these calls must match the record layout.
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)

            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.TemperateAverage, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.TemperateMinimum, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.TemperateMaximum, data_direction, i)

            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.HumidityAverage, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.HumidityMinimum, data_direction, i)
            Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.HumidityMaximum, data_direction, i)

            ' A record index of 0 aborts the rest of the block with an exception, and records
            ' already queued from this block stay in the queue.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            If m_intCurrentPCIndex = 0 Then
                Throw New Exception("Incorrect record index received from controller")
            End If

            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            Utilities.DisposeObject(m_objHistoryRecord)
        Next

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            ' Column 0 is the day, and columns 1 onward are the measured values, centered and
            ' titled in header-list order; a grid with fewer columns throws here.
            For i As Integer = 1 To m_strListLanguageColumnsNames.Count - 1
                dg_display.TheDataGrid.Columns.Item(i).HeaderText = CStr(m_strListLanguageColumnsNames.Item(i))
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.Columns.Item(0).HeaderText = CStr(m_strListLanguageColumnsNames.Item(0))
            dg_display.TheDataGrid.ReadOnly = True
            Return True

        Catch ex As Exception
            ' Any failure is logged and reported as False instead of being thrown.
            Utilities.WriteErrorToFile("EggRoomHistory", "PrepareGridForDisplay", m_intControllerID, m_intTableCommandID, ex.ToString)
            Return False
        End Try
    End Function
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        ' Day is always the first header, matching grid column 0.
        m_strListLanguageColumnsNames.Add(Language.Item("PP_Day"))
        For i As Integer = 0 To m_strListDBTableColumnsNames.Count - 1
            If m_strListDBTableColumnsNames.Item(i) <> "GrowthDay" And m_strListDBTableColumnsNames.Item(i) <> "RecordIndex" Then
                m_strListLanguageColumnsNames.Add(Language.Item("EggRoomHistoryColumnsHeader" + m_strListDBTableColumnsNames.Item(i)))
            End If
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        Dim empty_value As String = ""
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        ' Temperatures arrive in hundredths of a degree, so 2350 becomes 23.5 before TempToView. A
        ' minimum of 10000 marks all three temperature columns as not available.
        If m_objQueueRecord.TemperateMinimum = 10000 Then empty_value = Language.Item("PP_na")
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        ' Each stored record index is remembered in m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))
        m_objTableRecordToAdd.Item("TemperateMinimum") = IIf(empty_value <> "", empty_value, TempToView(m_objQueueRecord.TemperateMinimum / 100))
        m_objTableRecordToAdd.Item("TemperateAverage") = IIf(empty_value <> "", empty_value, TempToView(m_objQueueRecord.TemperateAverage / 100))
        m_objTableRecordToAdd.Item("TemperateMaximum") = IIf(empty_value <> "", empty_value, TempToView(m_objQueueRecord.TemperateMaximum / 100))
        ' The reset keeps a missing temperature from also blanking the humidity columns.
        empty_value = ""
        ' Humidity arrives in tenths, so 655 becomes 65.5. A minimum of 1000 marks all three
        ' humidity columns as not available.
        If m_objQueueRecord.HumidityMinimum = 1000 Then empty_value = Language.Item("PP_na")
        m_objTableRecordToAdd.Item("HumidityMinimum") = IIf(empty_value <> "", empty_value, m_objQueueRecord.HumidityMinimum / 10)
        m_objTableRecordToAdd.Item("HumidityAverage") = IIf(empty_value <> "", empty_value, m_objQueueRecord.HumidityAverage / 10)
        m_objTableRecordToAdd.Item("HumidityMaximum") = IIf(empty_value <> "", empty_value, m_objQueueRecord.HumidityMaximum / 10)

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        Utilities.DisposeObject(m_objQueueRecord)
        Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim dt As New DataTable
        Dim height As Integer = 45
        ' The chart gets a copy, so it works on a snapshot that later grid changes do not reach.
        dt = dg_table.GetDataTable.Copy

        m_objChart = New Chart(dt, form_title, file_path, TableCaption, height, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.AxisYInterval = 0.0
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        ' Always returns True; a failure in the chart calls is not caught here.
        Return True
    End Function

End Class
