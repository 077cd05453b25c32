''' <summary>
''' The values are implicit Byte values 0 to 27. Inserting a member renumbers every later device
''' type, while appending after DT_DigitalDevice_FeederOut (27) leaves them unchanged.
''' </summary>
Public Enum MDT_DeviceType As Byte
    DT_GeneralStatus = 0 'Temperature, humidity, pressure etc..
    DT_AnalogSensor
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
    DT_AnalogDevice_Tunnel_Curtain_Position
    DT_AnalogDevice_Curtain_Position
    DT_AnalogDevice_Air_Vent_Position
    DT_AnalogDevice_Attic
    DT_AnalogDevice_ZoneInlet
    DT_AnalogDevice_LightDimmer
    DT_Graph
    DT_DigitalDevice_FeederOut
End Enum
