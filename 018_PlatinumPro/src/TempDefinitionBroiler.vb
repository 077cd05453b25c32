''' <summary>
''' Empty subclass of TempDefinitionBase that adds no members, so everything comes from the base
''' class.
''' </summary>
Public Class TempDefinitionBroiler
    Inherits TempDefinitionBase
    
End Class
