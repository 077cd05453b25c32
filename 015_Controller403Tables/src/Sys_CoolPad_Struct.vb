''' <summary>
''' Cool pad settings: two Byte values, a Short flush time, then three Single hysteresis and
''' difference values.
''' </summary>
Public Structure Sys_CoolPad_Struct
    Public Cool_Flush_Duration As Byte
    Public Cool_Min_Level As Byte
    Public Cool_Flush_Time As Short
    Public Cool_Temp_Hyst As Single
    Public Cool_Hum_Hyst As Single
    Public Cool_PadDiff As Single
End Structure
