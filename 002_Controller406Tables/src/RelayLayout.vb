''' <summary>
''' Reuses the Controller_405_Tables relay layout table unchanged; nothing is overridden.
''' </summary>
Public Class RelayLayout
    Inherits Controller_405_Tables.RelayLayout

End Class
