''' <summary>
''' Does the same as the humidity history, but for temperature records: it dequeues one record per
''' call and adds it as a row. It formats values through the base class's TempToView and treats a
''' minimum of exactly 10000 as unavailable.
''' </summary>
Public Class NewHistoryTemperature
	Inherits SolnoLio.SensorHistory

    Public Sub New()

        MyBase.New("Temperature")
        Me.m_intTableCommandID = 83
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue
        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow
        Dim strTempToShow As String = ""

        ' The sentinel here is 10000, not the humidity's 1000, so a minimum of 1000 is shown as an
        ' ordinary reading.
        If Me.m_objQueueRecord.ControllerData.MinimumValue = 10000 Then
            strTempToShow = Me.Language.Item("PP_na")
        End If
        Me.m_objTableRecordToAdd.Item("GrowthDay") = Me.m_objQueueRecord.GrowthDay
        Me.m_objTableRecordToAdd.Item("RecordIndex") = Me.m_objQueueRecord.RecordIndex

        'update last index table
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd.Item("RecordIndex")))

        ' IIf evaluates both branches, so TempToView runs for each value even when the PP_na text
        ' is chosen.
        Me.m_objTableRecordToAdd.Item("AverageValue") = IIf(strTempToShow <> "", strTempToShow, _
                                                            Me.TempToView(Me.m_objQueueRecord.ControllerData.AverageValue))

        Me.m_objTableRecordToAdd.Item("MinimumValue") = IIf(strTempToShow <> "", strTempToShow, _
                                                            Me.TempToView(Me.m_objQueueRecord.ControllerData.MinimumValue))

        Me.m_objTableRecordToAdd.Item("MaximumValue") = IIf(strTempToShow <> "", strTempToShow, _
                                                            Me.TempToView(Me.m_objQueueRecord.ControllerData.MaximumValue))

        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(Me.m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(Me.m_objTableRecordToAdd)
    End Sub
End Class
