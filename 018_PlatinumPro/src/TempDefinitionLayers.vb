''' <summary>
''' Adds nothing to TempDefinitionBase, so any behavior and state here come entirely from the
''' inherited base.
''' </summary>
Public Class TempDefinitionLayers
    Inherits TempDefinitionBase


End Class
