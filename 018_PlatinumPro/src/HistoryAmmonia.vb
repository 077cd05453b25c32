' Turns queued ammonia readings into rows of a history table and opens a chart over a snapshot of
' a grid's data. Each AddReceivedRecordToDB call consumes exactly one queued record and appends
' one row, while LoadChart does not touch the queue.
Imports DalnoMex.Utilities

Public Class HistoryAmmonia
    Inherits SensorHistory

    Public Sub New()
        MyBase.New("Ammonia")
        m_intTableCommandID = 284
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        ' Dequeue throws on an empty queue, so this should run only while records are waiting.
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        Dim P_strData As String = String.Empty

        ' Only the minimum is tested. A minimum of exactly 1000 puts the PP_na language text in
        ' all three value columns, while GrowthDay and RecordIndex are still stored.
        If m_objQueueRecord.MinimumValue = 1000 Then

            P_strData = CStr(Language.Item("PP_na"))

        End If

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        m_objTableRecordToAdd.Item("AverageValue") = IIf(P_strData <> String.Empty, P_strData, m_objQueueRecord.AverageValue)

        m_objTableRecordToAdd.Item("MinimumValue") = IIf(P_strData <> String.Empty, P_strData, m_objQueueRecord.MinimumValue)

        m_objTableRecordToAdd.Item("MaximumValue") = IIf(P_strData <> String.Empty, P_strData, m_objQueueRecord.MaximumValue)

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim P_objTable As New DataTable
        ' Copy detaches the chart's table from the grid, so later grid edits do not alter it.
        P_objTable = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(P_objTable, form_title, file_path, TableCaption, table_index.HistoryAmmonia, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
End Class
