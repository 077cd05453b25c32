Option Strict Off
Option Explicit On
''' <summary>
''' Same fields as Ver3, plus SecondPressureFan placed after AtticAdvanceOpen.
''' </summary>
Public Class Sys_StaticPressure_Struct_Ver5
	' System parameters, Degradation Parameters and IO Test start this code
    ' ---------------------------------------------------------------------------------
    ' Purpose: Holds Static Pressure configuration
    ' Input:
    ' Output:
    ' Called by: DataEntry
    ' Calls:
    ' Last Update: 12/8/2009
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
    Public AtticAdvanceOpen As Byte
    ''' <summary>
    ''' Get2ndPressureString gives text for 0 (none), 1 to 20 (tunnel fan) and 21 to 30 (exhaust
    ''' fan).
    ''' </summary>
    Public SecondPressureFan As Byte

    Public PressEmergencyDelay As Short
    Public Pressure_Low_Temp As Single
    Public Pressure_Hi_Temp As Single

End Class
