' Reads a single controller table index from conv_buf for the alarm history, with the data size
' set to 2. The event history class inherits the same behaviour and changes only the command ID.
Imports DalnoMex
Imports SolnoLio

Public Class HistoryAlarmIndex
    Inherits HistoryTableIndex

    Public Sub New()

        m_intTableCommandID = 88

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_intTotalTableDataSize = 2

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Always reads, whatever direction is passed in, and a negative index is clamped to 0.
        Utilities.ElementConverter(Me.conv_buf, m_intCurrentControllerTableIndex, DataDirection.GetData, 1)

        If m_intCurrentControllerTableIndex < 0 Then
            m_intCurrentControllerTableIndex = 0
        End If

    End Sub
End Class
Public Class HistoryEventIndex
    Inherits HistoryAlarmIndex


    Public Sub New()

        m_intTableCommandID = 92

    End Sub

End Class
