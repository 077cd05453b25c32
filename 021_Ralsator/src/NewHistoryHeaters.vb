' Sets up the heaters history table on top of the base initialisation. Version 2 doubles the
' heater count, a throwaway record is measured for its size, and one Low column per heater is
' registered before the DB table is created from that list.
Imports SolnoLio
Imports DalnoMex

Public Class NewHistoryHeaters
    Inherits PlatinumHistoryHeaters
    Public Sub New()
        MyBase.New("Heaters", False)
        m_intTableCommandID = 89
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If Table_Version = 2 Then ' V2
            TOTAL_HEATERS *= 2
        End If
        m_objHistoryRecord = New HeatersHistoryRecordData(TOTAL_HEATERS - 1)
        ' Half of the measured size is used here, unlike the radiant table, which keeps the full
        ' size.
        struct_size = Utilities.sizeof(m_objHistoryRecord.ControllerData) / 2
        Utilities.DisposeObject(m_objHistoryRecord)
        m_strTableName = "Heaters"
        For i = 1 To TOTAL_HEATERS
            m_strListDBTableColumnsNames.Add("Low_" & i)
        Next
        CreateHistoryDBTable()
        m_intRecordSize = struct_size
        ' The buffer holds 80 records; a record size of 12 gives 960 bytes.
        m_intControllersHistoryBufferSizeInBytes = 80L * m_intRecordSize
        SetLanguageColumnsNames()
    End Sub
End Class
