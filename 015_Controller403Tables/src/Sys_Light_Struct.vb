''' <summary>
''' Light settings: five Byte sunrise, sunset, spike, signal and sensor values, followed by five
''' Short signal and spike timings.
''' </summary>
Public Structure Sys_Light_Struct
    Public Sunrise As Byte
    Public Sunset As Byte

    Public SpikeAdd As Byte
    Public Signal As Byte
    Public Sensor As Byte

    Public SignalBefore As Short
    Public SignalDuring As Short
    Public SpikeDay As Short
    Public SpikeCycle As Short
    Public SpikeTime As Short
End Structure
