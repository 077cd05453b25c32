''' <summary>
''' Egg and hatch update tables, differing only in their command IDs.
''' </summary>
Public Class EggUpdate : Inherits BirdsDataUpdate

    Public Sub New()

        m_intTableCommandID = &H4F

    End Sub

End Class
Public Class HatchUpdate : Inherits BirdsDataUpdate

    Public Sub New()

        m_intTableCommandID = &H50

    End Sub

End Class
