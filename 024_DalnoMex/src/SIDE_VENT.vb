''' <summary>
''' Vent is 0 and the default. Tunnel_Curtain is 1. The 4.03's noVent and Tunnel_Inlet and the 4.06's
''' Off and On, the 2.23's NO and YES, the 4.05/4.06's YES, the 4.03's YES_ and the 2.23 tables' Disable name the
''' same two values of the side vent selection (Sys_StaticPressure's first byte).
''' </summary>
Public Enum SIDE_VENT As Integer
    Vent = 0
    Tunnel_Curtain
    BOTH_CURTAINS_AND_VARIABLE_SPEED_FANS
    Disable = Vent
    NO = Vent
    noVent = Vent
    Off = Vent
    [On] = Tunnel_Curtain
    SIDE_VENT_VARIABLE_SPEED_FANS = 8
    Tunnel_Inlet = Tunnel_Curtain
    YES = Tunnel_Curtain
    YES_ = Tunnel_Curtain
End Enum
