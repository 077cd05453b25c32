''' <summary>
''' Sets up the property table for daily history, giving its base class the daily property request
''' command and the "DailyTablesProperty" table name.
''' </summary>
Public Class DailyHistoryPropertyTable
    Inherits SolnoLio.HistoryPropertyBaseTable

    ''' <summary>
    ''' create  property table 
    ''' </summary>
    Public Sub New()
        MyBase.m_intTableCommandID = CInt(Tables_Commands.DAILY_PROP_REQUEST_COMMAND)
        MyBase.m_strTableName = "DailyTablesProperty"
    End Sub

End Class
