''' <summary>
''' Temperature-curve settings: three Byte values and a dummy Byte, then six Single offset,
''' hysteresis and response values.
''' </summary>
Public Structure Sys_TempCurve_Struct
    Public Min_Tun_Fan_On As Byte
    Public Min_Heater As Byte
    Public Temp_Comp_Percent As Byte
    Dim Dummy As Byte
    Public Offset As Single
    Public Reminder As Single
    Public Target_Hyst As Single
    Public Heater_Hyst As Single
    Public Fast_Cool_respond As Single
    Public Non_Brood_diff As Single
End Structure
