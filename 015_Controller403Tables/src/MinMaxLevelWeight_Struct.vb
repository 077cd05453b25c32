''' <summary>
''' Byte min and max levels, a Short Day, and two Single MinAirPerKg values for the cold and warm
''' cases.
''' </summary>
Structure MinMaxLevelWeight_Struct
    Public min As Byte
    Public max As Byte
    Public Day As Short
    Public MinAirPerKgCold As Single
    Public MinAirPerKgWarm As Single
End Structure
