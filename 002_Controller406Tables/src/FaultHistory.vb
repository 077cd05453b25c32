''' <summary>
''' Reuses the inherited Controller_403_Tables FaultHistory table unchanged, adding no members.
''' </summary>
Public Class FaultHistory
    Inherits Controller_403_Tables.FaultHistory

End Class
