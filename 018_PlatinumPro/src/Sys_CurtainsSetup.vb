' Plain classes of public fields with no behavior; each versioned class adds fields to its parent,
' and ver3 inherits straight from the base class.
Option Strict On
Public Class Sys_CurtainsSetup
''' <summary>
''' Byte fields hold only 0 to 255.
''' </summary>
Public Step_Size As Byte
Public Stage_Delay As Byte
Public Curt_Relay_Lock As Byte
Public Attic_To_Level As Byte
Public Inlet2_Level As Byte
Public Inlet2_Day, TR_Curt_Stop_Fan, Curt_Stop_Fan, Attic_From_Time, Attic_To_Time As Int16
Public Attic_Min_Temp As Single

End Class

Public Class Sys_CurtainsSetup_ver1
    Inherits Sys_CurtainsSetup
    Public Curtain_Step, Inlet2_Calib, Attic_Stop_Fan, Power_Up_Calib As Byte
    Public Max_Temp_For_Attic As Single

End Class

Public Class Sys_CurtainsSetup_ver2
    Inherits Sys_CurtainsSetup_ver1
    Public Attic_Max_Temp As Single
    Public Attic_Stop_Fan_New As Integer

End Class

''' <summary>
''' Adds the same two fields as ver2 but not ver1's, so a ver3 object cannot be used as a ver1 or
''' ver2 object.
''' </summary>
Public Class Sys_CurtainsSetup_ver3
    Inherits Sys_CurtainsSetup
    Public Attic_Max_Temp As Single
    Public Attic_Stop_Fan_New As Integer


End Class
