''' <summary>
''' Curtain setup record. The D markers give the data word each field belongs to.
''' </summary>
Public Class Sys_CurtainsSetup_Struct

    ' D3
    Public Step_Size As Byte 'config -> Dev1.dg2(0, 0) curtain time step size
    ' D4
    Public Curtain_Step As Byte 'curtain a- b- (selection list) [form on command 38 - websrv]
    ' D5
    Public Stage_Delay As Byte 'curtains wait before raise up - D8_percent misra.vb
    ' D6
    Public CurtRelayLock As Byte 'Relay Lock 0/1

    ' D7
    Public Attic_To_Level As Byte
    Public Inlet2_Level As Byte
    Public Inlet2_Calib As Byte
    Public Attic_Stop_Fan As Byte
    ' D8
    Public Power_Up_Calib As Byte
    ''' <summary>
    ''' Holds no named setting and shares D8 with Power_Up_Calib.
    ''' </summary>
    Public dummy As Byte
    'D9-10
    Public Attic_To_Day As Short
    Public Inlet2_Day As Short
    'D11-12
    Public TR_Curt_Stop_Fan As Short
    Public Curt_Stop_Fan As Short
    'D13-16
    ' D13
    Public TemperatureToDisableAttic As Single

End Class

''' <summary>
''' Same fields as Sys_CurtainsSetup_Struct, plus AtticFromTime and AtticToTime (D15, D16) placed
''' before TemperatureToDisableAttic.
''' </summary>
Public Class Sys_CurtainsSetup_Struct_Ver7

    Public Step_Size As Byte 'config -> Dev1.dg2(0, 0) curtain time step size 
    Public Curtain_Step As Byte 'curtain a- b- (selection list) [form on command 38 - websrv] 
    Public Stage_Delay As Byte 'curtains wait before raise up - D8_percent misra.vb 
    Public CurtRelayLock As Byte 'Relay Lock 0/1 
    Public Attic_To_Level As Byte
    Public Inlet2_Level As Byte
    Public Inlet2_Calib As Byte
    Public Attic_Stop_Fan As Byte
    Public Power_Up_Calib As Byte
    Public dummy As Byte
    Public Attic_To_Day As Short
    Public Inlet2_Day As Short
    Public TR_Curt_Stop_Fan As Short
    Public Curt_Stop_Fan As Short
    ' D15
    Public AtticFromTime As Short
    ' D16
    Public AtticToTime As Short
    Public TemperatureToDisableAttic As Single

End Class
