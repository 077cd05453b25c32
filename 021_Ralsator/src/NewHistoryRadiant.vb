' Sets up the radiant heaters history table on the shared heater base, which is constructed here
' with True instead of False. Version 2 doubles the heater count, and each heater gets a Low and a
' High column, so four heaters yield eight columns, all registered before the DB table is created.
Imports SolnoLio
Imports DalnoMex

Public Class NewHistoryRadiant
    Inherits PlatinumHistoryHeaters
    Public Sub New()
        MyBase.New("Radiant Heaters", True)
        m_intTableCommandID = 71
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Table_Version = 2 Then ' V2
            TOTAL_HEATERS *= 2
        End If
        m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)
        ' The measured size is kept whole, not halved as in the heaters table.
        struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData)
        Utilities.DisposeObject(m_objHistoryRecord)
        m_strTableName = "Radiant Heaters"
        For i = 1 To TOTAL_HEATERS
            m_strListDBTableColumnsNames.Add("Low_" & i)
            m_strListDBTableColumnsNames.Add("High_" & i)
        Next
        CreateHistoryDBTable()
        m_intRecordSize = struct_size
        m_intControllersHistoryBufferSizeInBytes = 80L * m_intRecordSize
    End Sub
End Class
