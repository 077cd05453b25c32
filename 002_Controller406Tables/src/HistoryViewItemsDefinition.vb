''' <summary>
''' Reuses the Controller_403_Tables history setup table unchanged; nothing is overridden.
''' </summary>
Public Class HistoryViewItemsDefinition
    Inherits Controller_403_Tables.HistoryViewItemsDefinition

End Class
