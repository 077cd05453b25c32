' Keeps one active-feed-bin enum value for a table with command ID 112. CopyData moves that value
' through the shared conversion buffer as a single byte, in either data direction.
Imports DalnoMex.Utilities

''' <summary>
''' Holds the active silo selection.
''' </summary>
Public Class ActiveSilo
    Inherits SolnoLio.cPlatinumTable

    Protected m_enumActiveSilo As DalnoMex.ActiveFeedBin

    Public Sub New()
        Me.m_intTableCommandID = 112
    End Sub

    Public Property ActiveFeedBin As DalnoMex.ActiveFeedBin
        Get
            Return m_enumActiveSilo
        End Get
        Set(value As DalnoMex.ActiveFeedBin)
            m_enumActiveSilo = value
        End Set
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' CByte throws OverflowException if the enum value is above 255.
        Dim bytActiveSilo As Byte = CByte(m_enumActiveSilo)

        ElementConverter(conv_buf, bytActiveSilo, data_direction, 1)
        m_enumActiveSilo = CType(bytActiveSilo, DalnoMex.ActiveFeedBin)
    End Sub

End Class
