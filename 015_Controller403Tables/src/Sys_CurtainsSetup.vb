''' <summary>
''' Curtain, inlet and attic settings as plain fields: nine Byte values and a dummy Byte, then five
''' Short day, fan and time values, then two Single attic temperatures. The Dim-declared dummy is
''' still Public inside a structure.
''' </summary>
Public Structure Sys_CurtainsSetup
    Public Step_Size As Byte
    Public Curtain_Step As Byte
    Public Stage_Delay As Byte
    Public CurtRelayLock As Byte
    Public Attic_To_Level As Byte
    Public Inlet2_Level As Byte
    Public Inlet2_Calib As Byte
    Public Attic_Stop_Fan As Byte
    Public Power_Up_Calib As Byte
    Dim dummy As Byte
    Public Inlet2_Day As Short
    Public TR_Curt_Stop_Fan As Short
    Public Curt_Stop_Fan As Short
    Public AtticFromTime As Short
    Public AtticToTime As Short
    Public AtticMinTemp As Single
    Public MaxTempForAttic As Single
End Structure
