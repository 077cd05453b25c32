''' <summary>
''' Byte min and max, followed by a Short From value.
''' </summary>
Friend Structure MinMaxLevelByTime_Struct
    Public min As Byte
    Public max As Byte
    Public From As Short
End Structure
