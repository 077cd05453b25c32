''' <summary>
''' Emergency settings: a Fans_Delay Byte and a dummy Byte, four Short MV_Day on and off values, and
''' two Single backup differences.
''' </summary>
Public Structure Sys_EmergencySet_Struct
    Public Fans_Delay As Byte
    Dim Dummy As Byte
    Public MV_Day_1_On As Short
    Public MV_Day_1_Off As Short
    Public MV_Day_50_On As Short
    Public MV_Day_50_Off As Short
    Public Backup_Low_Diff As Single
    Public Back_High_Diff As Single
End Structure
