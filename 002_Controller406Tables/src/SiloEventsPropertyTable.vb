''' <summary>
''' The property table FarmNet's cControl_406 reads before the Silo Events history. As
''' SolnoLio.HistoryTableIndex lays out, the controller's current index is the first Short of the
''' history table the command names, here the silo events table itself (169, SiloEvents).
''' </summary>
Public Class SiloEventsPropertyTable
    Inherits SolnoLio.HistoryTableIndex

    Public Sub New()
        m_intTableCommandID = 169
    End Sub

End Class
