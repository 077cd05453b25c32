''' <summary>
''' Reuses the Controller_403_Tables history view table unchanged; nothing is overridden.
''' </summary>
Public Class HistoryView
    Inherits Controller_403_Tables.HistoryView

End Class
