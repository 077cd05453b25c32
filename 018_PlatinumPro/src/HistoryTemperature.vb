Public Class HistoryTemperature
    Inherits SensorHistory

    Public Sub New()
        MyBase.New("Temperature")
        ' This command id replaces the one set by the base constructor.
        MyBase.m_intTableCommandID = 83
    End Sub

    ''' <summary>
    ''' Add the next received record to the history datatable 
    ''' this datatable will be loaded to datagrid to show the recorded temperature history  
    ''' </summary>
    Protected Overrides Sub AddReceivedRecordToDB()

        Dim strAlarmIndication As String = ""
        ' One queued record is dequeued per call. An empty queue makes Dequeue throw
        ' InvalidOperationException.
        m_objQueueRecord = m_objRecordsQueue.Dequeue()
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()
        ' The alarm check runs on the raw value, before it is scaled by 100.
        If m_objQueueRecord.MinimumValue = 10000 Then    'this is an indication for sensor alarm
            strAlarmIndication = CStr(Language("PP_na"))
        End If
        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd("RecordIndex")))
        ' fill the datatable columns 
        m_objTableRecordToAdd("AverageValue") = IIf(strAlarmIndication <> "", strAlarmIndication, Me.TempToView(m_objQueueRecord.AverageValue / 100, False))
        m_objTableRecordToAdd("MinimumValue") = IIf(strAlarmIndication <> "", strAlarmIndication, Me.TempToView(m_objQueueRecord.MinimumValue / 100, False))
        m_objTableRecordToAdd("MaximumValue") = IIf(strAlarmIndication <> "", strAlarmIndication, Me.TempToView(m_objQueueRecord.MaximumValue / 100, False))
        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)
    End Sub

    ''' <summary>
    ''' create the requested temperature history chart from a copy of the grid data
    ''' </summary>
    ''' <param name="dg_table">dataGridTable to be converted to datatable for printing</param>
    ''' <param name="file_path">path to store the picture of the chart</param>
    ''' <param name="form_title">Chart string</param>
    ''' <returns></returns>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Dim TheData As New DataTable 'chart datatable
        'create chart 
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
End Class
