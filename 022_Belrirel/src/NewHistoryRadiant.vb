' Radiant heater history, built on the heaters base as "Radiant Heaters" with its own table
' command.
Imports SolnoLio
Public Class NewHistoryRadiant : Inherits SolnoLio.PlatinumHistoryHeaters

    Public Sub New()
        MyBase.New("Radiant Heaters", True)
        m_intTableCommandID = TableCommandsIDs.RadiantHistory
    End Sub

End Class
