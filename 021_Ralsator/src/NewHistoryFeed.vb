' Reuses the inherited feed history behaviour unchanged, only assigning table command ID 85.
Imports SolnoLio

Public Class NewHistoryFeed
    Inherits PlatinumHistoryFeed
    Public Sub New()
        m_intTableCommandID = 85
    End Sub
End Class
