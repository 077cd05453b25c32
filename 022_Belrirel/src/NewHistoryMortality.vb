' Mortality history that only selects the mortality history table command.
Imports SolnoLio
Public Class NewHistoryMortality : Inherits PlatinumHistoryMortality

    Public Sub New()

        m_intTableCommandID = TableCommandsIDs.MortalityHistory
    End Sub

End Class
