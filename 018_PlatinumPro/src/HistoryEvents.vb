' Alarm history logic reused for events: command 91, own table name.
#Region " Imports "

#End Region
Public Class HistoryEvents
    Inherits HistoryAlarms
    Sub New()
        MyBase.New
        m_intTableCommandID = 91
        m_strTableName = "Table Of Events"
        m_dtObjTableDB.TableName = m_strTableName
    End Sub

End Class
