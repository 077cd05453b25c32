' Feed history that only selects the feed history table command.
Imports SolnoLio
Public Class NewHistoryFeed : Inherits PlatinumHistoryFeed

    Public Sub New()
        m_intTableCommandID = TableCommandsIDs.FeedHistory
    End Sub

End Class
