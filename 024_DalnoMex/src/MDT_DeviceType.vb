''' <summary>
''' Byte codes for device and reading kinds: digital devices are 2 to 19, analog devices 20 to 25,
''' then DT_Graph (26) and DT_DigitalDevice_FeederOut (27). Reading names follow at 28 to 46, and
''' the short names after Temperature add no new values.
''' </summary>
Public Enum MDT_DeviceType As Byte
    DT_GeneralStatus = 0 'Temperature, humidity, pressure etc..
    DT_AnalogSensor
    ''' <summary>
    ''' The DT_DigitalDevice_ members run without gaps from 2 (Heaters) to 19 (Light), so inserting
    ''' a member shifts the value of every later member and alias.
    ''' </summary>
    DT_DigitalDevice_Heaters
    DT_DigitalDevice_Radiant_Low
    DT_DigitalDevice_Radiant_High
    DT_DigitalDevice_Tunnel_Fans
    DT_DigitalDevice_Exh_Fans
    DT_DigitalDevice_Stir_Fans
    DT_DigitalDevice_Cooling
    DT_DigitalDevice_Cooling_Pad
    DT_DigitalDevice_Foggers
    DT_DigitalDevice_Water
    DT_DigitalDevice_Feeding
    DT_DigitalDevice_Extra_System
    DT_DigitalDevice_Auger
    DT_DigitalDevice_Water_Main
    DT_DigitalDevice_Water_Bypass
    DT_DigitalDevice_Water_Line
    DT_DigitalDevice_Water_On_Demand
    DT_DigitalDevice_Light
    ''' <summary>
    ''' The analog devices run from 20 (tunnel curtain position) to 25 (light dimmer).
    ''' </summary>
    DT_AnalogDevice_Tunnel_Curtain_Position
    DT_AnalogDevice_Curtain_Position
    DT_AnalogDevice_Air_Vent_Position
    DT_AnalogDevice_Attic
    DT_AnalogDevice_ZoneInlet
    DT_AnalogDevice_LightDimmer
    DT_Graph
    ''' <summary>
    ''' FeederOut is 27 and sits after DT_Graph rather than with the other digital devices, so a
    ''' range test on 2 to 19 leaves it out.
    ''' </summary>
    DT_DigitalDevice_FeederOut
    ''' <summary>
    ''' Co2Level through Temperature continue the count from 28 to 46; for example, Temperature is
    ''' 46.
    ''' </summary>
    Co2Level
    CoLevel
    Cycletime
    EmergencyMinPosition
    HighLoad
    InSideRLHum
    InSideTemp
    LastCycleOffTime
    LastCycleOnTime
    MaximumPosition
    MinimumPosition
    OffTime
    OnTime
    OutSideTemp
    RadiantLevel
    SetPoint
    Silo
    Speed
    Temperature
    ''' <summary>
    ''' Each alias takes an existing code; for example, Light and LightControl are both 19, so they
    ''' compare equal and ToString may return either name.
    ''' </summary>
    AtticOpen = DT_AnalogDevice_Attic
    Auger = DT_DigitalDevice_Auger
    Cool = DT_DigitalDevice_Cooling
    CoolPad = DT_DigitalDevice_Cooling_Pad
    CurtainOpen = DT_AnalogDevice_Curtain_Position
    ExhaustFan = DT_DigitalDevice_Exh_Fans
    ExtraSystem = DT_DigitalDevice_Extra_System
    Feed = DT_DigitalDevice_Feeding
    FeederOut = DT_DigitalDevice_FeederOut
    Fogger = DT_DigitalDevice_Foggers
    Heat = DT_DigitalDevice_Heaters
    InletOpen = DT_AnalogDevice_Air_Vent_Position
    Light = DT_DigitalDevice_Light
    LightControl = DT_DigitalDevice_Light
    LightDimmer = DT_AnalogDevice_LightDimmer
    RadiantHigh = DT_DigitalDevice_Radiant_High
    RadiantLow = DT_DigitalDevice_Radiant_Low
    StirFan = DT_DigitalDevice_Stir_Fans
    TunnelFan = DT_DigitalDevice_Tunnel_Fans
    TunnelOpen = DT_AnalogDevice_Tunnel_Curtain_Position
    Water = DT_DigitalDevice_Water
    WaterByPass = DT_DigitalDevice_Water_Bypass
    WaterLine = DT_DigitalDevice_Water_Line
    WaterMain = DT_DigitalDevice_Water_Main
    WaterOnDemand = DT_DigitalDevice_Water_On_Demand
    ZoneInletOpen = DT_AnalogDevice_ZoneInlet
End Enum
