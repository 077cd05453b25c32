''' <summary>
''' Byte min and max, Short Day, then MinAirPerKgCold and MinAirPerKgWarm as Singles.
''' </summary>
Friend Structure MinMaxLevelWeight_Struct
    Public min As Byte
    Public max As Byte
    Public Day As Short
    Public MinAirPerKgCold As Single
    Public MinAirPerKgWarm As Single
End Structure
