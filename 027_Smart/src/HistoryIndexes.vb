''' <summary>
''' History property table whose constructor only selects table command ID 14.
''' </summary>
Public Class HistoryIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable

    Public Sub New()
        m_intTableCommandID = 14
    End Sub

End Class
