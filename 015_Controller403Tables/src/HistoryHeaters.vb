' Turns blocks of received heater history data into rows of a 16-heater history table, and shows
' that table in a grid and a time chart. The constructor measures the record size and defines the
' columns Heater_1 to Heater_16. CopyData converts each record of a block and puts it on the
' shared record queue. AddReceivedRecordToDB then takes one record off that queue per call and
' adds it to the table. SetLanguageColumns builds the header labels that PrepareGridForDisplay
' applies to the grid.
Imports System.Windows.Forms
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class HistoryHeaters
    Inherits SolnoLio.cHistoryTable
    Public Sub New()
        MyBase.New()

        Me._ShowColumnsHeader = True
        ' A record is built here only to measure its size; passing 15 as the upper bound gives 16
        ' heater slots (0 to 15), one for each of the 16 heater columns added below.
        m_objHistoryRecord = New HeatersHistoryRecordData(15)
        struct_size = sizeof(m_objHistoryRecord)
        DisposeObject(m_objHistoryRecord)
        m_strTableName = "Heaters"
        For i As Integer = 1 To 16
            m_strListDBTableColumnsNames.Add("Heater_" & i)
        Next
        CreateHistoryDBTable()

        select_last_row = True
        m_intRecordSize = struct_size
        m_intTableCommandID = 89
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' i is the position handed to ElementConverterA; it is set to zero only here, not at the
        ' start of each record.
        Dim i As Integer = 0
        Dim j As Integer = 0
        For i_record As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New HeatersHistoryRecordData(15)

            ' Fields are converted in buffer order: day, index, then heaters 0 to 15. Changing
            ' this order misaligns every field that follows.
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, i)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, i)

            For j = 0 To 15
                ElementConverterA(conv_buf, m_objHistoryRecord.Heaters(j), data_direction, i)

            Next
            ' After the loop this holds the index of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DisposeObject(m_objHistoryRecord)

        Next i_record
    End Sub
    Private Structure HeatersHistoryRecordData
        Dim GrowthDay As Short
        Dim RecordIndex As UShort
        Dim Heaters() As Integer

        Public Sub New(ByVal NofHeaters As Int32)
            ReDim Heaters(NofHeaters)
        End Sub
    End Structure
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try

            For x As Integer = 0 To m_intTableTotalColumns - 1
                ' Each grid column takes the label at the same position in the language list, so a
                ' shorter list throws here and the catch path returns False.
                dg_display.TheDataGrid.Columns(x).HeaderText = m_strListLanguageColumnsNames(x)
                dg_display.ColumnAlignment(x) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

            Next
            dg_display.TheDataGrid.ReadOnly = True
            ' Freezing column 0 keeps the day visible while scrolling across the heater columns.
            dg_display.TheDataGrid.Columns(0).Frozen = True
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryHeaters::DisplayDataGridVer1")
            Return False
        End Try
    End Function
    Protected Overrides Sub SetLanguageColumns()
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(Language("PP_Day"))
        ' Labels are plain numbers from 1 to the column-name count minus two; for example, a list
        ' of 18 names yields labels 1 to 16.
        For i As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(i.ToString)
        Next
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub
    Protected Overrides Sub AddReceivedRecordToDB()

        ' Records come off the queue in the order CopyData put them on.
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        ' The index is read back from the new row and recorded once for every row added.
        m_intListAddedIndexes.Add(CInt(Val(m_objTableRecordToAdd("RecordIndex"))))

        For i As Integer = 0 To 15
            ' Heater slot i fills column Heater_(i+1), converted by FromNumToTime.
            m_objTableRecordToAdd("Heater_" & (i + 1).ToString) = FromNumToTime(m_objQueueRecord.Heaters(i))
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
        ' own data.
        data_table = dg_table.GetDataTable.Copy
        m_objChart = New ZalviNo.Chart(data_table, form_title, file_path, Me.TableCaption, 10, 0)

        m_objChart.Language = CType(LangCollection, DalnoMex.MyCol)
        ' Y values are treated as times, which matches the FromNumToTime conversion of the heater
        ' cells.
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Time
        m_objChart.AllowUpdateChart = False
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
End Class
