''' <summary>
''' Markers head each group. The analog sensors take 2 to 8, the digital sensors 10 to 16 and the
''' weight sensors 18 to 19. TotalSensors is 20.
''' </summary>
Public Enum SensorsTypes As Integer
    None = 0
    ANALOG_SENSORS_START
    Temperature 'Temperature 1 - 6 in ACS, the others are temperatures for platinum and PL_4009
    HumidityIn 'Humidity in ACS, Humidity 1 in Platinum and PL_4009
    HumidityOut
    Co2
    Light 'Radiation senasor in ACS
    CircuitBreaker
    Potentiometer
    PowerSense
    DIGITAL_SENSORS_START
    WaterMeter
    CoolPadWaterMeter
    FoggerWaterMeter
    FeedCount
    Auger
    AuxAlarm
    LowWaterPressure
    WEIGHT_SENSORS_START
    Scale
    FeedBin
    TotalSensors
End Enum
