' Keeps humidity sensor history. The constructor names the sensor and picks the humidity table
' command. AddReceivedRecordToDB takes one queued record and stores it as a table row, with values
' to one decimal or as a localized placeholder.
Imports SolnoLio
Public Class NewHistoryHumidity : Inherits SensorHistory
    Public Sub New()
        MyBase.New("Humidity")
        m_intTableCommandID = TableCommandsIDs.HumidityHistory
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow()


        Dim ipp_text = ""
        ' If the minimum equals the parameter-pointing-problem marker, the average, minimum and
        ' maximum all show the "PP_na" text.
        Dim is_ipp = CBool(m_objQueueRecord.ControllerData.MinimumValue = SensorHistory.SensorHistoryStructType.SensorsParameterPointingProblem)

        If is_ipp Then

            ipp_text = Language("PP_na")

        End If

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex

        ' Val turns the stored RecordIndex back into a number for m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        ' The "{0:0.0}" format keeps one decimal place; for example, 55.27 shows as 55.3.
        m_objTableRecordToAdd.Item("AverageValue") = IIf(ipp_text <> "", ipp_text, String.Format("{0:0.0}", m_objQueueRecord.ControllerData.AverageValue))
        m_objTableRecordToAdd.Item("MinimumValue") = IIf(ipp_text <> "", ipp_text, String.Format("{0:0.0}", m_objQueueRecord.ControllerData.MinimumValue))
        m_objTableRecordToAdd.Item("MaximumValue") = IIf(ipp_text <> "", ipp_text, String.Format("{0:0.0}", m_objQueueRecord.ControllerData.MaximumValue))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub

End Class
