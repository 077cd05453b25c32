Imports DalnoMex
Imports DalnoMex.Utilities
Imports DalnoMex.CollectionsGenerics
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DalnoMex.DBGenerics


''' <summary>
''' Same flow as the heaters history, but each radiant heater has two running times, Low and High.
''' The heater count comes from the largest "RadiantLow" output group and is used for both.
''' </summary>
Public Class HistoryRadiantHeaters
    Inherits cPlatinumProHistoryTable

    ' table structure
    Private Structure RadiantHeatersHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public Low() As Integer
        Public High() As Integer

        ''' <summary>
        ''' NofHeaters is the upper bound for both arrays. ReDim(n) gives n + 1 elements, so 3
        ''' heaters are passed as 2, giving Low and High indices 0 to 2.
        ''' </summary>
        Public Sub New(ByVal NofHeaters As Integer)
            ReDim Me.Low(NofHeaters)
            ReDim Me.High(NofHeaters)
        End Sub

    End Structure

    ' total heaters
    Dim TOTAL_RADIANT_HEATERS As Integer

    'create class
    Public Sub New()

        MyBase.New()

        ' turn this on if you want the table to show the columns Headers
        _ShowColumnsHeader = True

        ' set table name
        m_strTableName = "Radiant Heaters"

        ' select the last line after add  - if you want line selection at all !!!
        select_last_row = True

        ' table command id
        m_intTableCommandID = 71

    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        ' TOTAL_RADIANT_HEATERS is set in SetLanguageColumns and sizes the dummy record below.
        ' While it is still 0, both arrays are empty.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'dummy history record
        m_objHistoryRecord = New RadiantHeatersHistoryRecordData(TOTAL_RADIANT_HEATERS - 1)

        ' compute copy record size & count
        struct_size = [sizeof](m_objHistoryRecord)

        CreateHistoryDBTable()

        ' update record size to the db copy
        m_intRecordSize = struct_size

        'clear dummies
        DisposeObject(m_objHistoryRecord)

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        'start processing received data
        Dim NextMonitoredLineToDisplay As Integer = 0
        ' A new record is built on every pass so each queued entry holds its own Low and High
        ' arrays instead of sharing one pair.
        For i As Integer = 0 To m_intNofRecordsInBlock - 1

            ' create dummy history record in every loop pass
            m_objHistoryRecord = New RadiantHeatersHistoryRecordData(TOTAL_RADIANT_HEATERS - 1)

            ' move data to structure - create the necceary function tree
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, NextMonitoredLineToDisplay)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, NextMonitoredLineToDisplay)
            ' Low and High are interleaved per heater, Low first. Keep this order in step with the
            ' structure fields and with the Low_/High_ column order built in SetLanguageColumns.
            For w As Integer = 0 To TOTAL_RADIANT_HEATERS - 1
                ElementConverterA(conv_buf, m_objHistoryRecord.Low(w), data_direction, NextMonitoredLineToDisplay)
                ElementConverterA(conv_buf, m_objHistoryRecord.high(w), data_direction, NextMonitoredLineToDisplay)
            Next

            ' This is overwritten on every pass, so after the loop it holds the index of the last
            ' record in the block. An empty block leaves it unchanged.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex

            ' put record in queue
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)

            'clear dummies
            DisposeObject(m_objHistoryRecord)

        Next

    End Sub

#Region "Displaying Data"

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        Try
            ' Every column up to m_intTableTotalColumns needs a caption in
            ' m_strListLanguageColumnsNames. A shorter list throws here, and the method then shows
            ' the message and returns False.
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            'replace First column
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")

            ' set it to readonly
            dg_display.TheDataGrid.ReadOnly = True

            ' Keeps the day column in view while the Low/High pairs scroll sideways.
            dg_display.TheDataGrid.Columns(0).Frozen = True

            ' The wider divider marks the edge of the frozen day column.
            dg_display.TheDataGrid.Columns(0).DividerWidth = 3

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryRadiantHeaters::DisplayDataGridVer1")
            Return False
        End Try

    End Function

#End Region

#Region "DB Related"

    Protected Overrides Sub SetLanguageColumns()

        ' clear current list from previous runs -  in case this code is used where more than once init is done

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        Dim iTempLangIndex As Integer

        ' get nof heaters
        TOTAL_RADIANT_HEATERS = m_objDevicesGroupsManager.MaxDevicesInGroup("RadiantLow", TypeOfIO.Output)

        ' set DB table fields
        For iTempIndex As Integer = 1 To TOTAL_RADIANT_HEATERS
            ' Columns are added in pairs per heater, so the list runs Low_1, High_1, Low_2, High_2
            ' and so on.
            m_strListDBTableColumnsNames.Add("Low_" & iTempIndex)
            m_strListDBTableColumnsNames.Add("High_" & iTempIndex)
        Next

        ' set up the grid column caption
        ' manual - each column casption is set sequentially

        ' column index - runs in column language item

        iTempLangIndex = 1

        m_strListLanguageColumnsNames.Add(Language("PP_Day"))

        ' replace the low/high group header - with the item number + low/high
        For iTempIndex As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            ' done only once for each item
            If (iTempIndex Mod 2 <> 0) Then
                ' Only odd loop indices add captions, two at a time. With 6 entries past the first
                ' two, indices 1, 3 and 5 give Low1/High1 to Low3/High3. With 5 entries the same
                ' three indices still give six captions.
                m_strListLanguageColumnsNames.Add(Language("RadHeatersColumnHeaderLow") & iTempLangIndex)
                m_strListLanguageColumnsNames.Add(Language("RadHeatersColumnHeaderHigh") & iTempLangIndex)
                iTempLangIndex += 1
            End If
        Next

        ' add the language items to global dictionary
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

    End Sub

    ' move block to DB
    Protected Overrides Sub AddReceivedRecordToDB()

        ' get the record
        m_objQueueRecord = m_objRecordsQueue.Dequeue

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        ' copy data from the device record fields to the DB table record
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        'RecordIndex field is not part of the table columns - it is created and populated during add to the DB field
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        ' add added row index to added indexes list 
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))

        ' coNVERT VALUES OF time values to stringg
        For i As Integer = 0 To TOTAL_RADIANT_HEATERS - 1
            ' Column names are 1-based and must match the Low_ and High_ names built in
            ' SetLanguageColumns. The arrays are 0-based, hence i + 1.
            m_objTableRecordToAdd("Low_" & (i + 1).ToString()) = FromNumToTime(m_objQueueRecord.Low(i))
            m_objTableRecordToAdd("High_" & (i + 1).ToString()) = FromNumToTime(m_objQueueRecord.high(i))

        Next

        ' add record to tabale
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DisposeObject(m_objQueueRecord)

        DisposeObject(m_objTableRecordToAdd)

    End Sub

#End Region

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        ' The chart gets a copy of the grid's table, so rows added to the grid later do not change
        ' the data the open chart uses.
        Dim history_data As New DataTable()

        ' Export Data Table to Chart on user's request
        history_data = dg_table.GetDataTable.Copy()
        ' Create ChartForm
        m_objChart = New ZalviNo.Chart(history_data, form_title, file_path, TableCaption, table_index.HistoryRadiantHeaters, 0)

        m_objChart.Language = MyBase.LangCollection

        ' set the axis types
        m_objChart.Y_ValueType = Dundas.Charting.WinControl.ChartValueTypes.Time

        m_objChart.AllowUpdateChart = False

        ' create the selected chart series
        m_objChart.InitializeChart()

        '  display the form
        m_objChart.ShowChart()

        Return True

    End Function

End Class
