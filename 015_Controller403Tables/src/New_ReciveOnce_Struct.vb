''' <summary>
''' Extends the Ver10 receive structure with four byte-wide settings and passes TableVersion.Ver6 to
''' its base; a subclass adds a 16-bit level-control value.
''' </summary>
Public Class NewReciveOnse_Struct
    Inherits Ralsator.ReciveOnse_Struct_Ver10

    Sub New()
        MyBase.New(DalnoMex.TableVersion.Ver6)
    End Sub
    Public FeedCycle As Byte
    Public ScaleMode As Byte
    Public CurveSelector As Byte
    Public MinimumVent As Byte
End Class
Public Class ReceiveOnceLevelControl
    Inherits NewReciveOnse_Struct

    Public LevelControl As Int16
End Class
