Imports SolnoLio

''' <summary>
''' Keeps all of the inherited mortality-history behaviour and changes only the table command ID.
''' </summary>
Public Class NewHistoryMortality
    Inherits PlatinumHistoryMortality
    Public Sub New()
        m_intTableCommandID = 88
    End Sub
End Class
