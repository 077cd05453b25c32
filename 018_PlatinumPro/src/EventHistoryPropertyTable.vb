''' <summary>
''' Sets up the property table for event history, giving it the event property request command and
''' table name.
''' </summary>
Public Class EventHistoryPropertyTable
    Inherits SolnoLio.HistoryPropertyBaseTable

    Public Sub New()
        MyBase.m_intTableCommandID = CInt(Tables_Commands.EVENT_PROP_REQUEST_COMMAND)
        MyBase.m_strTableName = "EventTableProperty"
    End Sub

End Class
