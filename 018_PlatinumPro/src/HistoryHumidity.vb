' Turns queued humidity readings into history table rows, dividing raw values by ten, and charts a
' snapshot of a grid's data. Each AddReceivedRecordToDB call consumes one queued record and
' appends one row.
Imports DalnoMex.Utilities

Public Class HistoryHumidity
    Inherits SensorHistory

    Public Sub New()
        MyBase.New("Humidity")
        m_intTableCommandID = 84
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        Dim P_strData As String = String.Empty

        ' Both conditions must hold. A minimum of 1000 with a maximum of 0 puts the PP_na language
        ' text in all three value columns, but a minimum of 1000 alone still yields numbers.
        If m_objQueueRecord.MinimumValue = 1000 And m_objQueueRecord.MaximumValue = 0 Then

            P_strData = CStr(Language.Item("PP_na"))

        End If

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        ' Raw values are divided by ten and formatted with no decimals, so 654 becomes 65.4 and is
        ' written as 65. IIf evaluates both branches, so the division runs even when the PP_na
        ' text is used.
        m_objTableRecordToAdd.Item("AverageValue") = IIf(P_strData <> String.Empty, P_strData, String.Format("{0:0}", m_objQueueRecord.AverageValue / 10))

        m_objTableRecordToAdd.Item("MinimumValue") = IIf(P_strData <> String.Empty, P_strData, String.Format("{0:0}", m_objQueueRecord.MinimumValue / 10))

        m_objTableRecordToAdd.Item("MaximumValue") = IIf(P_strData <> String.Empty, P_strData, String.Format("{0:0}", m_objQueueRecord.MaximumValue / 10))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
        DisposeObject(m_objQueueRecord)
        DisposeObject(m_objTableRecordToAdd)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim P_objTable As New DataTable
        ' Copy keeps later grid edits out of the chart.
        P_objTable = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(P_objTable, form_title, file_path, TableCaption, table_index.HistoryHumidity, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = False
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_objChart.ShowChart()
        Return True
    End Function
End Class
