Imports SolnoLio

''' <summary>
''' The history index tables FarmNet's cControl2_23 reads before a history table (the history
''' read manager's property step). As SolnoLio.HistoryTableIndex lays out, the controller's current
''' index is the first Short of the table the command names: for the alarms and the events their
''' own history tables (87 and 91, NewHistoryAlarm and NewHistoryEvent); the day history tables
''' (temperature, humidity, feed, water, mortality, heaters) keep one record a growth day, so
''' their index is the growth day, read from the growth day table (11, GrowthDay).
''' </summary>
Public Class HistoryAlarmIndex
    Inherits HistoryTableIndex

    Public Sub New()
        m_intTableCommandID = 87
    End Sub

End Class

Public Class HistoryEventsIndex
    Inherits HistoryTableIndex

    Public Sub New()
        m_intTableCommandID = 91
    End Sub

End Class

