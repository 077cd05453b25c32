''' <summary>
''' Reuses the alarm decoding under another command ID and name, so messages come from event keys.
''' </summary>
Public Class HistoryEvents
    Inherits HistoryAlarms

    Public sub New()
        MyBase.New()

        Me.m_intTableCommandID = &H5BS
        Me.m_strTableName = "Table Of Events"
        Me.m_dtObjTableDB.TableName = Me.m_strTableName
    End Sub
End Class
