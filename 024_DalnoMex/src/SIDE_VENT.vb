''' <summary>
''' Vent is 0 and the default. Tunnel_Curtain is 1.
''' </summary>
Public Enum SIDE_VENT As Integer
    Vent = 0
    Tunnel_Curtain
End Enum
