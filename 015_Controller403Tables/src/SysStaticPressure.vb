''' <summary>
''' Static-pressure settings as plain fields: thirteen Byte values, then a Short PressEmergencyDelay
''' and two Single temperatures. Wind_Gust is declared with Dim, which in a VB structure still makes
''' it Public.
''' </summary>
Public Structure SysStaticPressure
    Public SideVent As Byte
    Public Motor As Byte
    Public TR_Start_Fan As Byte
    Public STD_MinTunLevel As Byte
    Dim Wind_Gust As Byte
    Public Tunnel_press As Byte
    Public TransitionTunnel As Byte
    Public EmergecyOpen As Byte
    Public Min_Level_Low_Press As Byte
    Public Tunnel_Low_Press As Byte
    Public Press_Produce_Time As Byte
    Public AtticAdvanceOpen As Byte
    Public SecondPressureFan As Byte
    Public PressEmergencyDelay As Short
    Public Pressure_Low_Temp As Single
    Public Pressure_Hi_Temp As Single
End Structure
