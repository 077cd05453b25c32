''' <summary>
''' Vent is 0 and the default. Tunnel_Curtain is 1.
''' </summary>
Public Enum SIDE_VENT As Integer
    Vent = 0
    Tunnel_Curtain
    BOTH_CURTAINS_AND_VARIABLE_SPEED_FANS
    Disable
    NO
    noVent
    Off
    [On]
    SIDE_VENT_VARIABLE_SPEED_FANS
    Tunnel_Inlet
    YES
    YES_
End Enum
