''' <summary>
''' One row pairing Byte min and max levels with a Short From value.
''' </summary>
Structure MinMaxLevelByTime_Struct
    Public min As Byte
    Public max As Byte
    Public From As Short
End Structure
