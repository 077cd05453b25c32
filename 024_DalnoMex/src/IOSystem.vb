''' <summary>
''' Packs a device's group, number and I/O kind into one Integer by overlaying fields on the same
''' four bytes, with a DeviceIOType in the top byte.
''' </summary>
<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)>
Public Structure DeviceID
    <System.Runtime.InteropServices.FieldOffset(0)> Public GroupID As Byte
    <System.Runtime.InteropServices.FieldOffset(1)> Public DeviceNumber As Short
    <System.Runtime.InteropServices.FieldOffset(3)> Public IOType As DeviceIOType
    ''' <summary>
    ''' Addr spans bytes 0–3, so writing any field changes it, and the reverse. On a little-endian
    ''' machine, GroupID 2, DeviceNumber 5 and IOType Relay give bytes 02 05 00 01, so Addr is
    ''' 16778498.
    ''' </summary>
    <System.Runtime.InteropServices.FieldOffset(0)> Public Addr As Integer

    ''' <summary>
    ''' The whole ID as the one number that the controller's tables hold.
    ''' </summary>
    Public Function GetRealNumberID() As Integer
        Return Addr
    End Function
End Structure

Public Enum DeviceIOType As Byte
    None = 0
    Relay = 1
    DigitalInput = 2
    AnalogOutput = 3
    AnalogInput = 4
    ScaleInput = 5
    COMM
    CONVERTER
    DIGITAL_WITH_FEEDBACK
    MODBUS_INPUT_REGISTER
    POWER_RELAY_COMBINED
    RelayFeedback
    WindSensor
    AIN = AnalogInput
    AnalogOut = AnalogOutput
    L_DIMMER_AO = AnalogOutput
    light_dimmers = AnalogOutput
    DIN = DigitalInput
    DigitalButton = DigitalInput
End Enum

Public Structure DeviceGroupDefinition
    Public GroupID As Short
    Public MaxDevicesForGroup As Short
    Public DeviceTypeForOutputIs As OutputDeviceTypeIs
    Public DeviceTypeForInputIs As InputDeviceTypeIs
End Structure
