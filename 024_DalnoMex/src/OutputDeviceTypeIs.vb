''' <summary>
''' These are sequential codes 0 to 7 rather than flags, so IS_RELAY Or IS_ANALOG_OUT gives 2 Or 3 =
''' 3.
''' </summary>
Public Enum OutputDeviceTypeIs As Byte
    NONE = 0
    IS_DEVICE
    IS_RELAY
    IS_ANALOG_OUT
    IS_TEMPERATURE_ZONE
    IS_RELAY_OR_ANALOG_OUT
    IS_ANALOG_OUT_OR_COMM
    IS_RELAY_ANALOG_OUT_OR_COMM
End Enum
