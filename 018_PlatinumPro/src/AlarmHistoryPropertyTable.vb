''' <summary>
''' Sets up the property table for alarm history, giving it the alarm property request command and
''' table name.
''' </summary>
Public Class AlarmHistoryPropertyTable
    Inherits SolnoLio.HistoryPropertyBaseTable

    Public Sub New()
        MyBase.m_intTableCommandID = CInt(Tables_Commands.ALARM_PROP_REQUEST_COMMAND)
        MyBase.m_strTableName = "AlarmTableProperty"
    End Sub

End Class
