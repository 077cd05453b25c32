''' <summary>
''' Vent level settings: four Byte values, three of them Dim-declared (still Public in a structure),
''' four Short delay and cycle values, then two Single tunnel-exit values.
''' </summary>
Public Structure Sys_VentLevels_Struct
    Dim Max_levels As Byte
    Public First_Tunnel_Level As Byte
    Dim Max_Fan_To_Tunnel As Byte
    Dim Dummy As Byte
    Public High_Level_Delay As Short
    Public Low_Level_Delay As Short
    Public Cycle_Time_Sec As Short
    Public Tunnel_Exit_Delay As Short
    Public Diff_To_Exit_Tunnel As Single
    Dim T_Out_To_Exit_Tunnel As Single
End Structure
