' Scale history reusing the inherited behaviour, passing 96 to the base constructor.
Imports SolnoLio

Public Class NewScaleHistory
    Inherits PlatinumScaleHistory
    Public Sub New()
        MyBase.New(96)
    End Sub
End Class
