' Scale data for type Scale_2Male1, passing 96 to the shared base constructor.
Imports SolnoLio

Public Class Scale2Male1Data
    Inherits ScaleBaseClass
    Public Sub New()
        MyBase.New(ScalesTypes.Scale_2Male1, 96)
    End Sub
End Class
