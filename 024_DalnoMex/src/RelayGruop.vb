''' <summary>
''' Values 0 to 13 follow declaration order. Scale, the last, is 13.
''' </summary>
Public Enum RelayGruop As Integer
    Feeders_And_Drinkers = 0
    Stir_Fans
    Stir_Fans_And_Var_Stir_Fans
    Tunnel_And_Exh_Funs
    Tunnel_And_Exh_Funs_And_Var_Fan
    VariableSpeedFans
    WaterAndFeed
    Light
    Tunnel_And_Exh_Funs_AnalogOut ' Jalbera V60 controller only
    WaterOnDemand_Relay_And_AnalogOut
    Tunnel_And_Exh_Funs_VirtualCard
    FeedLine
    Nest
    Scale
End Enum
