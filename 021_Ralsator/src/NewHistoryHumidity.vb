''' <summary>
''' Turns one queued humidity record per call into a row of the base class's table. The record's
''' growth day and index are copied, and the index is also kept in the list of added indexes. The
''' average, minimum and maximum are written as one-decimal text. A minimum of exactly 1000 marks
''' the record unavailable.
''' </summary>
Public Class NewHistoryHumidity
    Inherits SolnoLio.SensorHistory

    Public Sub New()

        MyBase.New("Humidity")
        Me.m_intTableCommandID = 84
    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()
        Me.m_objQueueRecord = Me.m_objRecordsQueue.Dequeue
        Me.m_objTableRecordToAdd = Me.m_dtObjTableDB.NewRow
        Dim strTempToShow As String = ""

        ' When set, the PP_na text replaces all three values, because IIf picks it whenever
        ' strTempToShow is not empty.
        If Me.m_objQueueRecord.ControllerData.MinimumValue = 1000 Then
            strTempToShow = Me.Language.Item("PP_na")
        End If
        Me.m_objTableRecordToAdd.Item("GrowthDay") = Me.m_objQueueRecord.GrowthDay
        Me.m_objTableRecordToAdd.Item("RecordIndex") = Me.m_objQueueRecord.RecordIndex
        'update last index table
        Me.m_intListAddedIndexes.Add(Val(Me.m_objTableRecordToAdd.Item("RecordIndex")))
        ' Example: an average of 62.48 is stored as "62.5".
        Me.m_objTableRecordToAdd.Item("AverageValue") = IIf(strTempToShow <> "", strTempToShow, _
                                                            String.Format("{0:0.0}", Me.m_objQueueRecord.ControllerData.AverageValue))

        Me.m_objTableRecordToAdd.Item("MinimumValue") = IIf(strTempToShow <> "", strTempToShow, _
                                                            String.Format("{0:0.0}", Me.m_objQueueRecord.ControllerData.MinimumValue))

        Me.m_objTableRecordToAdd.Item("MaximumValue") = IIf(strTempToShow <> "", strTempToShow, _
                                                            String.Format("{0:0.0}", Me.m_objQueueRecord.ControllerData.MaximumValue))

        Me.m_dtObjTableDB.Rows.Add(Me.m_objTableRecordToAdd)

        DalnoMex.Utilities.DisposeObject(Me.m_objQueueRecord)
        DalnoMex.Utilities.DisposeObject(Me.m_objTableRecordToAdd)
    End Sub
End Class
