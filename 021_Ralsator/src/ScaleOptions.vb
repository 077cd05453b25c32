' Three scale data classes that differ only in their scale type, Female_2, Male_2 or Common, and
' each pass 96 to the base.
Imports SolnoLio

Public Class Female2ScaleData
    Inherits ScaleBaseClass
    Public Sub New()
        MyBase.New(ScalesTypes.Female_2, 96)
    End Sub
End Class

Public Class Male2ScaleData
    Inherits ScaleBaseClass
    Public Sub New()
        MyBase.New(ScalesTypes.Male_2, 96)
    End Sub
End Class

Public Class CommonScaleData
    Inherits ScaleBaseClass
    Public Sub New()
        MyBase.New(ScalesTypes.Common, 96)
    End Sub
End Class
