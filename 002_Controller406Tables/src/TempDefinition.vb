''' <summary>
''' Reuses the Controller_405_Tables temperature definition table unchanged; nothing is overridden.
''' </summary>
Public Class TempDefinition
    Inherits Controller_405_Tables.TempDefinition

End Class
