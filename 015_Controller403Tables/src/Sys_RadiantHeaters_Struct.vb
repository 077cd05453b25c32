''' <summary>
''' Ignition time Byte, a dummy Byte, and two Single radiant heater differences.
''' </summary>
Public Structure Sys_RadiantHeaters_Struct
    Public Ignition_Rad_Time As Byte
    Dim Dummy As Byte
    Public Rad_Diff As Single
    Public High_Rad_Diff As Single
End Structure
