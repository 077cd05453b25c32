''' <summary>
''' Reuses the water and feed table logic under table command 216.
''' </summary>
Public Class WaterAndFeedQuantityVer24
    Inherits WaterAndFeedVer24

    Public Sub New()
        ' Runs after the implicit base constructor's 208, so 216 wins.
        m_intTableCommandID = 216
    End Sub

End Class
