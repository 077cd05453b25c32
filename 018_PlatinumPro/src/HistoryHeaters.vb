Imports DalnoMex
Imports DalnoMex.Utilities
Imports DalnoMex.CollectionsGenerics
Imports System.Windows.Forms
Imports System.ComponentModel
Imports DalnoMex.DBGenerics


''' <summary>
''' One history row per growth day: the day, the device record index and one running time per heater
''' output. The heater count comes from the largest "Heat" output group.
''' </summary>
Public Class HistoryHeaters
    Inherits cPlatinumProHistoryTable

    ' table structure
    Private Structure HeatersHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public Heaters() As Integer

        ''' <summary>
        ''' NofHeaters is the upper bound, not the count. ReDim(n) makes n + 1 elements, so callers
        ''' pass TOTAL_HEATERS - 1; with 4 heaters that is ReDim(3), indices 0 to 3.
        ''' </summary>
        Public Sub New(ByVal NofHeaters As Integer)
            ReDim Me.Heaters(NofHeaters)
        End Sub

    End Structure

    ' total heaters
    Dim TOTAL_HEATERS As Integer

    'create class
    Public Sub New()

        MyBase.New()

        ' turn this on if you want the table to show the columns Headers
        _ShowColumnsHeader = True

        ' set table name
        m_strTableName = "Heaters"

        ' select the last line after add  - if you want line selection at all !!!
        select_last_row = True

        ' table command id
        m_intTableCommandID = 89

    End Sub


    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)

        ' TOTAL_HEATERS is set in SetLanguageColumns and sizes the dummy record below. While it is
        ' still 0, New(-1) gives an empty Heaters array.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'dummy history record
        m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)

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
        ' A new record is built on every pass so each queued entry holds its own Heaters array.
        ' Reusing one record would leave all queued entries sharing the same array.
        For i As Integer = 0 To m_intNofRecordsInBlock - 1

            ' create dummy history record
            m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)

            ' move data to structure - create the necceary function tree
            ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, NextMonitoredLineToDisplay)
            ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, NextMonitoredLineToDisplay)
            ' Heaters are converted from index 0 upward, after GrowthDay and RecordIndex. Keep
            ' this order in step with the structure fields the record size is taken from.
            For w As Integer = 0 To TOTAL_HEATERS - 1
                ElementConverterA(conv_buf, m_objHistoryRecord.Heaters(w), data_direction, NextMonitoredLineToDisplay)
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

            ' set it to readonly
            dg_display.TheDataGrid.ReadOnly = True

            ' Keeps the day column in view while the heater columns scroll sideways.
            dg_display.TheDataGrid.Columns(0).Frozen = True

            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "HistoryHeaters::DisplayDataGridVer1")
            Return False
        End Try

    End Function

#End Region

#Region "DB Related"

    Protected Overrides Sub SetLanguageColumns()

        ' clear current list from previous runs -  in case this code is used where more than once init is done

        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()

        ' get nof heaters
        TOTAL_HEATERS = m_objDevicesGroupsManager.MaxDevicesInGroup("Heat", TypeOfIO.Output)

        ' set DB table fields
        For iTempIndex As Integer = 1 To TOTAL_HEATERS
            m_strListDBTableColumnsNames.Add("Heater_" & iTempIndex)
        Next

        ' set up the grid column caption
        ' manual - each column casption is set sequentially

        m_strListLanguageColumnsNames.Add(Language("PP_Day"))

        ' Adds one numbered caption per entry beyond the first two. With 6 entries in the DB
        ' column list, the captions are the day plus 1 to 4.
        For iTempIndex As Integer = 1 To m_strListDBTableColumnsNames.Count - 2
            m_strListLanguageColumnsNames.Add(iTempIndex.ToString())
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
        For i As Integer = 0 To TOTAL_HEATERS - 1
            ' Column names are 1-based and must match the Heater_ names built in
            ' SetLanguageColumns. The array is 0-based, hence i + 1.
            m_objTableRecordToAdd("Heater_" & (i + 1).ToString()) = FromNumToTime(m_objQueueRecord.Heaters(i))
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
        m_objChart = New ZalviNo.Chart(history_data, form_title, file_path, TableCaption, table_index.HistoryHeaters, 0)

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
