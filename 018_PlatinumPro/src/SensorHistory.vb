''' <summary>
''' represent the structure of sensor history data
''' </summary>
Public Class SensorHistory
    Inherits cPlatinumProHistoryTable


    ''' <summary>
    ''' Byte layout of one history record. Version1 blocks carry the first five 2-byte fields, 10
    ''' bytes in all, and Version2 blocks add the 2-byte Dummy and the 4-byte DateAndTime, 16 bytes
    ''' in all.
    ''' </summary>
    Private Structure SensorHistoryRecordData
        Public GrowthDay As Short
        Public RecordIndex As UShort
        Public AverageValue As Short
        ''' <summary>
        ''' A MinimumValue of exactly 10000 marks a sensor alarm. AddReceivedRecordToDB then shows
        ''' the not-available text in all three value columns.
        ''' </summary>
        Public MinimumValue As Short
        Public MaximumValue As Short
        Public Dummy As Short
        Public DateAndTime As Integer
    End Structure

    ''' <param name="TableName"></param>
    Public Sub New(TableName As String)
        Me._ShowColumnsHeader = True

        m_objHistoryRecord = New SensorHistoryRecordData()
        ' The size is taken from a full instance of the structure, so it includes Dummy and
        ' DateAndTime even when a Version1 table is later parsed.
        struct_size = DalnoMex.Utilities.sizeof(m_objHistoryRecord)
        ' Value columns are listed Min, Avg, Max, the same order SetLanguageColumns uses for the
        ' headers after Day.
        m_strListDBTableColumnsNames.AddRange(New String() {"MinimumValue", "AverageValue", "MaximumValue"})
        m_strTableName = TableName
        ' The column names and table name are set before this call, so they are already in place
        ' when the history table is created.
        CreateHistoryDBTable()
        select_last_row = True
        m_intRecordSize = struct_size
        DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
    End Sub

    ''' <summary>
    ''' Anything other than Version1, including an unset version, is parsed with the seven-field
    ''' Version2 layout.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Select Case Table_Version

            Case DalnoMex.TableVersion.Version1
                CopyDataVer1(data_direction)
            Case Else
                CopyDataVer2(data_direction)
        End Select
    End Sub


    ''' <summary>
    ''' Parses m_intNofRecordsInBlock records from conv_buf starting at pos 0. The call order fixes
    ''' the wire layout, and in the buffer Average comes before Minimum, unlike the column order.
    ''' </summary>
    Public Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim pos As Integer = 0
        'Day and PC
        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New SensorHistoryRecordData()
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.AverageValue, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.MinimumValue, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.MaximumValue, data_direction, pos)
            ' After the loop, this holds the RecordIndex of the last record in the block.
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            ' Records are queued rather than written to the table. AddReceivedRecordToDB later
            ' takes them out one per call, in the order they were read.
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
        Next i
    End Sub

    ''' <summary>
    ''' add Dummy and Date and time  
    ''' </summary>
    ''' <param name="data_direction"></param>
    Public Sub CopyDataVer2(data_direction As DalnoMex.DataDirection)
        ' Reads the same five fields as Version1 in the same order, then Dummy and DateAndTime.
        Dim pos As Integer = 0
        'Day and PC
        For i As Integer = 0 To m_intNofRecordsInBlock - 1
            m_objHistoryRecord = New SensorHistoryRecordData()
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.GrowthDay, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.AverageValue, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.MinimumValue, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.MaximumValue, data_direction, pos)
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.Dummy, data_direction, pos)
            ' DateAndTime and Dummy are stored in the queued record, but AddReceivedRecordToDB
            ' does not copy either of them into the table.
            DalnoMex.Utilities.ElementConverterA(conv_buf, m_objHistoryRecord.DateAndTime, data_direction, pos)
            m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
            m_objRecordsQueue.Enqueue(m_objHistoryRecord)
            DalnoMex.Utilities.DisposeObject(m_objHistoryRecord)
        Next i
    End Sub


    ''' <summary>
    ''' format the grid view
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Try
            Dim i As Integer
            ' m_intTableTotalColumns is a count, so the loop covers indexes 0 to count-1, taking
            ' each header from m_strListLanguageColumnsNames at the same index.
            Dim NofCols = Me.m_intTableTotalColumns - 1
            For i = 0 To NofCols
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
            Next i
            dg_display.TheDataGrid.ReadOnly = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Sub SetLanguageColumns()
        ' Both lists are cleared first, so a repeated call rebuilds the headers instead of
        ' appending a second set, and the keyed add finds no earlier entry.
        m_strListLanguageColumnsNames.Clear()
        m_strKeyListLanguageColumnsNames.Clear()
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Day")))
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Min")))
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Avg")))
        m_strListLanguageColumnsNames.Add(CStr(Language("PP_Max")))
        m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
    End Sub

    ''' <summary>
    ''' create the requested history chart from a copy of the grid data
    ''' </summary>
    ''' <param name="dg_table">dataGridTable to be converted to datatable for printing</param>
    ''' <param name="file_path">path to store the picture of the chart</param>
    ''' <param name="form_title">Chart string</param>
    ''' <returns></returns>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Dim TheData As New DataTable 'chart datatable

        ' The chart works on a copy, so later edits to the grid's table do not change the chart's
        ' data.
        TheData = dg_table.GetDataTable.Copy()

        m_objChart = New ZalviNo.Chart(TheData, form_title, file_path, Me.TableCaption, 7, 0)
        m_objChart.Language = Me.LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        'create the chart
        m_objChart.InitializeChart()
        'And show it
        m_objChart.ShowChart()
        Return True
    End Function

    ''' <summary>
    ''' Add the next received record to the history datatable 
    ''' this datatable will be loaded to datagrid to show the recorded sensor history  
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()


        Dim strAlarmIndication As String = ""

        ' Each call consumes exactly one queued record, so callers must call it once per record
        ' that CopyData enqueued.
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        ' Only MinimumValue is tested for the 10000 marker. When it matches, Min, Avg and Max all
        ' show the same not-available text.
        If m_objQueueRecord.MinimumValue = 10000 Then
            strAlarmIndication = CStr(Language("PP_na"))
        End If

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        ' Every added record's index is kept in m_intListAddedIndexes, converted through Val from
        ' the row's stored value.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        ' Values are stored raw, with no scaling, whereas HistoryTemperature divides by 100 and
        ' passes them through TempToView.
        m_objTableRecordToAdd("MinimumValue") = IIf(strAlarmIndication <> "", strAlarmIndication, m_objQueueRecord.MinimumValue)
        m_objTableRecordToAdd("AverageValue") = IIf(strAlarmIndication <> "", strAlarmIndication, m_objQueueRecord.AverageValue)
        m_objTableRecordToAdd("MaximumValue") = IIf(strAlarmIndication <> "", strAlarmIndication, m_objQueueRecord.MaximumValue)

        ' The row only joins the table here, after every column has been filled.
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub


End Class
