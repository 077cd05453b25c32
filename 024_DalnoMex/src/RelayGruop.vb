''' <summary>
''' Relay group ids 0 to 36, in which the value 18 is skipped.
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
    ByWaight_minmax_Setup
    CoolingFans
    Fan
    FAN_DIRECTIONAL
    ''' <summary>
    ''' The explicit 19 leaves 18 unused, so FAN_DIRECTIONAL is 17 and Feeder through WaterFeed_Pump
    ''' run from 20 to 36.
    ''' </summary>
    Feed_Scale = 19
    Feeder
    FeedingSystemFanSpeed
    GENERIC
    Jalbera
    LevelsOfVentilation
    Light_Feed
    NetWork1
    Pulse
    Recirculation
    Stage
    Var_Speed_High
    Var_Speed_Low
    VariableFan
    VentFans
    VentFansInverter
    Water_On_Demand_Vdimmer
    WaterFeed_Pump
    ''' <summary>
    ''' Aliases: Vent equals VariableSpeedFans (5) while Vent_Speed equals VariableFan (32), and
    ''' Fans equals LevelsOfVentilation (24).
    ''' </summary>
    FeederAndDrinker = Feeders_And_Drinkers
    FeederDrinkers = Feeders_And_Drinkers
    FeedersAndDrinkers = Feeders_And_Drinkers
    StirFan = Stir_Fans
    StirFans = Stir_Fans
    VariableSpeedFan = VariableSpeedFans
    WaterOnDemand = WaterOnDemand_Relay_And_AnalogOut
    RG_WatAndFeed = WaterAndFeed
    C1_Stir_Fan = Stir_Fans
    Vent = VariableSpeedFans
    Vent_Speed = VariableFan
    Fans = LevelsOfVentilation
End Enum
