''' <summary>
''' Scale history classes. Each one passes a scale type and a table command to its base class. All
''' of them use the Scale2Male1History command.
''' </summary>
Public Class NewScaleHistory : Inherits SolnoLio.PlatinumScaleHistory

    Public Sub New()
        MyBase.New(SolnoLio.TableCommandsIDs.Scale2Male1History)
    End Sub

End Class

Public Class Scale2Male1Data : Inherits SolnoLio.ScaleBaseClass

    Public Sub New()
        MyBase.New(SolnoLio.ScalesTypes.Scale2Male1, SolnoLio.TableCommandsIDs.Scale2Male1History)
    End Sub

End Class
''' <summary>
''' Only the scale type differs here; the table command stays Scale2Male1History.
''' </summary>
Public Class Female2ScaleData : Inherits SolnoLio.ScaleBaseClass

    Public Sub New()
        MyBase.New(SolnoLio.ScalesTypes.FemaleScale2, SolnoLio.TableCommandsIDs.Scale2Male1History)
    End Sub

End Class

Public Class Male2ScaleData : Inherits SolnoLio.ScaleBaseClass

    Public Sub New()
        MyBase.New(SolnoLio.ScalesTypes.MaleScale2, SolnoLio.TableCommandsIDs.Scale2Male1History)
    End Sub

End Class

''' <summary>
''' Common scale data, also sent through the Scale2Male1History command.
''' </summary>
Public Class CommonScaleData : Inherits SolnoLio.ScaleBaseClass

    Public Sub New()
        MyBase.New(SolnoLio.ScalesTypes.CommonScale, SolnoLio.TableCommandsIDs.Scale2Male1History)
    End Sub

End Class
