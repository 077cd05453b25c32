''' <summary>
''' Command numbers of the Platinum 2.82 history tables. In 2.82 the index of a history table is read
''' with the same command as the table (see Belrirel.HistoryAlarmIndex, 88). Mortality (89), feed
''' (86) and scale (97) are the numbers the older 2.82 classes use; humidity, heaters and radiant
''' follow the 2.23 numbers plus one, as those do; water, CO2 and digital counters have no number in
''' the code and take free ones of the same range.
''' </summary>
Public Enum TableCommandsIDs As Short
    HistoryView = 82
    WaterHistory = 84
    HumidityHistory = 85
    FeedHistory = 86
    CO2History = 87
    MortalityHistory = 89
    HeatersHistory = 90
    DigitalCountersHistory = 81
    RadiantHistory = 72
    Scale2Male1History = 97
End Enum
