' Keeps CO2 sensor history. The constructor names the sensor and picks the CO2 table command.
' AddReceivedRecordToDB takes one queued record and stores it as a table row, with values as whole
' numbers or as a localized placeholder.
Imports SolnoLio
Public Class NewHistoryCO2 : Inherits SensorHistory
    Public Sub New()
        MyBase.New("CO2")
        m_intTableCommandID = TableCommandsIDs.CO2History
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue()

        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        Dim ipp_text = ""

        ' If the minimum equals the parameter-pointing-problem marker, all three value columns get
        ' the "PP_na" text instead of numbers.
        Dim is_ipp = CBool(m_objQueueRecord.ControllerData.MinimumValue = SensorHistory.SensorHistoryStructType.SensorsParameterPointingProblem)

        If is_ipp Then

            ipp_text = Language("PP_na")

        End If

        m_objTableRecordToAdd.Item("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex

        ' Val turns the stored RecordIndex back into a number for m_intListAddedIndexes.
        m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))

        ' The "{0:0}" format drops decimals, so CO2 values show as whole numbers.
        m_objTableRecordToAdd.Item("AverageValue") = IIf(ipp_text <> "", ipp_text, String.Format("{0:0}", m_objQueueRecord.ControllerData.AverageValue))
        m_objTableRecordToAdd.Item("MinimumValue") = IIf(ipp_text <> "", ipp_text, String.Format("{0:0}", m_objQueueRecord.ControllerData.MinimumValue))
        m_objTableRecordToAdd.Item("MaximumValue") = IIf(ipp_text <> "", ipp_text, String.Format("{0:0}", m_objQueueRecord.ControllerData.MaximumValue))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub

End Class
