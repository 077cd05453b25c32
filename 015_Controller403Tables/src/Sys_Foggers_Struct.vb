''' <summary>
''' Fogger Byte min and max levels with Single temperature and humidity hysteresis.
''' </summary>
Public Structure Sys_Foggers_Struct
    Public FoggMinLevel As Byte
    Public FoggMaxLevel As Byte
    Public Foog_Temp_Hyst As Single
    Public Foog_Hum_Hyst As Single
End Structure
