' Reuses the light table unchanged under command ID 38, selecting the no-feed-days caption.
Imports SolnoLio
Imports DalnoMex

Public Class LightForNoFeedDays
    Inherits LightForFeedDays

    Sub New()
        m_intTableCommandID = 38
    End Sub

End Class
