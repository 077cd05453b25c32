''' <summary>
''' The 4.03 tables that are the 2.23 ones (Ralsator) under the names FarmNet's 4.0x controller
''' classes and 4.05's tables ask of Controller_403_Tables: same command, layout and grid.
''' </summary>
Public Class HistoryTemperature
    Inherits Ralsator.NewHistoryTemperature
End Class

Public Class HistoryHumidity
    Inherits Ralsator.NewHistoryHumidity
End Class

Public Class HistoryFeed
    Inherits Ralsator.NewHistoryFeed
End Class

Public Class StaticPressure_Standatd
    Inherits Ralsator.StaticPressure_Standatd
End Class

Public Class Sys_FeedInventory
    Inherits Ralsator.Sys_FeedInventory
End Class

''' <summary>
''' CO2 history: minimum, average and maximum a record like the other sensor histories, under the
''' command after feed conversion (147) in the 4.03 history numbering.
''' </summary>
Public Class HistoryCO2
    Inherits SensorHistory

    Public Sub New()
        MyBase.New("CO2")
        m_intTableCommandID = 148
    End Sub
End Class

''' <summary>
''' Temperature and timer settings (command 27) with the set temperature from STD and the vent
''' modes from this part's Setup, both handed in as related tables.
''' </summary>
Public Class TempTimerSettings
    Inherits Ralsator.TempTimerSettings
End Class
