''' <summary>
''' Reuses the Ralsator humidity reading table unchanged; nothing is overridden.
''' </summary>
Public Class HumidityReading
    Inherits Ralsator.HumidityReading

End Class
