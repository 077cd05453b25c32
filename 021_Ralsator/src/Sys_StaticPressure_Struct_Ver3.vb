Option Strict Off
Option Explicit On
''' <summary>
''' Same fields as Sys_StaticPressure_Struct, except that AtticAdvanceOpen takes the place of Dummy.
''' </summary>
Public Class Sys_StaticPressure_Struct_Ver3
    ' ---------------------------------------------------------------------------------
    ' Purpose: Holds Static Pressure configuration
    ' Input:
    ' Output:
    ' Called by: DataEntry
    ' Calls:
    ' Last Update: 25/6/07
    ' ----------------------------------------------------------------------------------
    Public SideVent As Byte
    Public Motor As Byte
    Public TR_Start_Fan As Byte
    Public STD_MinTunLevel As Byte
    ' Staic Pressure Parameters
    Public Wind_Gust As Byte
    Public Tunnel_press As Byte
    Public TransitionTunnel As Byte
    Public EmergecyOpen As Byte
    Public Min_Level_Low_Press As Byte  ' Minimum Fan Level allowed in case of Low Pressure
    Public Tunnel_Low_Press As Byte ' Low Pressure Level Temp
    Public Press_Produce_Time As Byte
    ''' <summary>
    ''' Takes the position that Dummy had in the earlier structure.
    ''' </summary>
    Public AtticAdvanceOpen As Byte
    Public PressEmergencyDelay As Short
    Public Pressure_Low_Temp As Single
    Public Pressure_Hi_Temp As Single

End Class
