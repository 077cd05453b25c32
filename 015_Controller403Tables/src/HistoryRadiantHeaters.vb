' Turns blocks of received radiant heater history data into table rows that hold a Low and a High
' value for each of 16 heaters, and shows them in a grid and a time chart. The constructor
' measures the record size and defines interleaved columns Low_n and High_n. CopyData converts
' each record of a block onto the shared record queue. AddReceivedRecordToDB takes one record per
' call off that queue and writes it as a row. SetLanguageColumns builds paired header labels,
' which PrepareGridForDisplay applies to the grid.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities
Public Class HistoryRadiantHeaters
    Inherits SolnoLio.cHistoryTable

    Public Sub New()
        MyBase.New()

        Me._ShowColumnsHeader = True
        ' Passing 15 as the upper bound gives 16 slots in each of Low and High, one per heater.
        m_objHistoryRecord = New RadiantHeatersHistoryRecordData(15)
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)
        m_strTableName = "Radiant Heaters"
        For i As Integer = 1 To 16
            ' Columns are added in pairs, Low_1, High_1 through Low_16, High_16, giving 32 value
            ' columns in this order.
            m_strListDBTableColumnsNames.Add("Low_" & i)
            m_strListDBTableColumnsNames.Add("High_" & i)
        Next
        CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size
        m_intTableCommandID = 71
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' i is the position handed to ElementConverterA; it is set to zero only here, not for each
        ' record.
        Dim i As Integer = 0
        Dim j As Integer = 0
        For i_record As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New RadiantHeatersHistoryRecordData(15)

            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)

            ' For each heater, Low is converted before High; this interleaving has to match the
            ' buffer layout, or every later value shifts.
            For j = 0 To 15
                ElementConverterA(conv_buf, m_objHistoryRecord.Low(j), data_direction, i)
                ElementConverterA(conv_buf, m_objHistoryRecord.High(j), data_direction, i)
            Next
            ' After the loop this holds the index of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)

        Next i_record
    End Sub


    Private Structure RadiantHeatersHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim Low() As Integer
        Dim High() As Integer
        Public Sub New(ByVal NofHeaters As Int32)
            ReDim Low(NofHeaters)
            ReDim High(NofHeaters)
        End Sub
    End Structure

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try

            For x As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(x).HeaderText = m_strListLanguageColumnsNames(x)
                dg_display.ColumnAlignment(x) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Next
            ' Column 0's header is set again after the loop, so it shows the day label whatever
            ' the language list holds at position 0.
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
            dg_display.TheDataGrid.ReadOnly = True
            dg_display.TheDataGrid.Columns(0).Frozen = True
            ' The wider divider visually separates the frozen day column from the heater pairs.
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryRadiantHeaters::DisplayDataGridVer1")
            Return False
        End Try
    End Function
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        Dim rad_index As Integer = 1
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        ' Only odd i adds labels, and each such pass adds two. For example, with 34 names i runs 1
        ' to 32, and the 16 odd values give Low 1/High 1 through Low 16/High 16, with rad_index
        ' ending at 17.
        For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            If (i Mod 2) <> 0 Then
                m_strListLanguageColumnsNames.Add(Language("RadHeatersColumnHeaderLow") & rad_index)
                m_strListLanguageColumnsNames.Add(Language("RadHeatersColumnHeaderHigh") & rad_index)
                rad_index += 1
            End If
        Next

        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)


    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()
        ' Records come off the queue in the order CopyData put them on.
        m_objQueueRecord = Me.m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The index is read back from the new row and recorded once for every row added.
        m_intListAddedIndexes.Add(CInt(Val(m_objTableRecordToAdd("RecordIndex"))))

        For i As Integer = 0 To 15
            ' Slot i fills Low_(i+1) and High_(i+1), each value converted by FromNumToTime.
            m_objTableRecordToAdd("Low_" & (i + 1).ToString) = FromNumToTime(m_objQueueRecord.Low(i))
            m_objTableRecordToAdd("High_" & (i + 1).ToString) = FromNumToTime(m_objQueueRecord.high(i))
        Next
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable _
                                     , ByVal file_path As String _
            , ByVal form_title As String) As Boolean

        Dim data_table As New DataTable
        ' The chart gets a copy of the grid's table, so nothing the chart does changes the grid's
        ' data.
        data_table = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(data_table, form_title, file_path, Me.TableCaption, 11, 0)

        m_objChart.Language = CType(LangCollection, DalnoMex.MyCol)
        ' Y values are treated as times, which matches the FromNumToTime conversion of the Low and
        ' High cells.
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Time
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
End Class
