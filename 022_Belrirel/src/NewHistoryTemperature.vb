' Turns each queued temperature history record into a row of the base class's data table. The
' average, minimum and maximum are converted for display, or all three are replaced by the
' localized n/a text.
Imports DalnoMex
Imports SolnoLio

Public Class NewHistoryTemperature
    Inherits SensorHistory

    Public Sub New()
        MyBase.New("Temperature")


        m_intTableCommandID = 83

    End Sub

    Protected Overrides Sub AddReceivedRecordToDB()

        m_objQueueRecord = m_objRecordsQueue.Dequeue
        m_objTableRecordToAdd = m_dtObjTableDB.NewRow

        Dim strNARep As String = ""
        ' The marker is tested on MinimumValue only, yet it switches all three value columns to
        ' n/a.
        If m_objQueueRecord.ControllerData.MinimumValue = &H2710 Then 'NA
            strNARep = Language("PP_na")
        End If

        m_objTableRecordToAdd("GrowthDay") = m_objQueueRecord.GrowthDay
        m_objTableRecordToAdd("RecordIndex") = m_objQueueRecord.RecordIndex

        ' The record index is remembered in m_intListAddedIndexes before the row is added.
        m_intListAddedIndexes.Add(m_objQueueRecord.RecordIndex)

        ' IIf evaluates both branches, so TempToView runs even when the n/a text is chosen.
        m_objTableRecordToAdd("AverageValue") = IIf(strNARep <> "", strNARep, TempToView( _
          CSng(m_objQueueRecord.ControllerData.AverageValue)))

        m_objTableRecordToAdd("MinimumValue") = IIf(strNARep <> "", strNARep, TempToView( _
          CSng(m_objQueueRecord.ControllerData.MinimumValue)))

        m_objTableRecordToAdd("MaximumValue") = IIf(strNARep <> "", strNARep, TempToView( _
         CSng(m_objQueueRecord.ControllerData.MaximumValue)))

        m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)

        Utilities.DisposeObject(m_objQueueRecord)

        Utilities.DisposeObject(m_objTableRecordToAdd)

    End Sub


End Class
