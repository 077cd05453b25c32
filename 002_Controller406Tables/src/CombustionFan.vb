' Reuses the inherited Controller_403_Tables CombustionFan table unchanged, adding no members.
Imports DalnoMex


Public Class CombustionFan
    Inherits Controller_403_Tables.CombustionFan

End Class
