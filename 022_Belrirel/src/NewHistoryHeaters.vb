''' <summary>
''' Heaters history that passes "Heaters" and True to the base and selects the heaters table
''' command.
''' </summary>
Public Class NewHistoryHeaters : Inherits SolnoLio.PlatinumHistoryHeaters

    Public Sub New()
        MyBase.New("Heaters", True)
        m_intTableCommandID = SolnoLio.TableCommandsIDs.HeatersHistory
    End Sub

End Class
