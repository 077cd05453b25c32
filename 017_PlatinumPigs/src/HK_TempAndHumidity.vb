''' <summary>
''' Reuses the Controller_406_Tables temperature and humidity hot key table unchanged; nothing is overridden.
''' </summary>
Public Class HK_TempAndHumidity
    Inherits Controller_406_Tables.HK_TempAndHumidity

End Class
