Imports DalnoMex

''' <summary>
''' The bounds by which clsIOMap.TotalSensors groups a SensorsTypes value: below
''' PumpPressureSensor a sensor is an analog input, below SunPradoButton a digital input, and
''' above that the last group. They stand on the group markers of SensorsTypes.
''' </summary>
Friend Enum Device_IO_TYPE As Integer
    PumpPressureSensor = SensorsTypes.DIGITAL_SENSORS_START
    SunPradoButton = SensorsTypes.WEIGHT_SENSORS_START
End Enum
