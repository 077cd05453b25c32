''' <summary>
''' Sets up the property table for the history view, giving it its property request command and
''' table name.
''' </summary>
Public Class HistoryViewHistoryPropertyTable
    Inherits SolnoLio.HistoryPropertyBaseTable

    Public Sub New()
        MyBase.m_intTableCommandID = CInt(Tables_Commands.HISTORY_VIEW_PROP_REQUEST_COMMAND)
        MyBase.m_strTableName = "HistoryViewTableProperty"
    End Sub
End Class
