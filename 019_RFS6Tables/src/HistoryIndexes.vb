''' <summary>
''' Property tables of the RFS6 history buffers, read before the history itself (master and table
''' signatures, the controller's current record index; see SolnoLio.HistoryPropertyBaseTable).
''' Feed Consumption and Hoppers Consumption share the feed index, as both read command 24. The
''' command IDs are those of the same tables on the RSW2, the sibling feeding controller.
''' </summary>
Public Class HistoryFeedIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable

    Public Sub New()
        Me.m_intTableCommandID = &H1E
    End Sub
End Class

Public Class HistoryAlarmIndexes
    Inherits SolnoLio.HistoryPropertyBaseTable

    Public Sub New()
        Me.m_intTableCommandID = &H23
    End Sub
End Class
