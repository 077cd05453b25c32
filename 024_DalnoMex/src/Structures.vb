''' <summary>
''' Plain value records; fields declared with Dim in a Structure are Public. Only CardID overlays
''' its fields on one Integer.
''' </summary>
Public Structure DeviceProtocolPreferences
    Dim ProtocolVersion As Integer
    Dim IsBigEndian As Boolean
    Dim DeviceType As Integer
    Dim DeviceSubType As Integer
End Structure


Public Structure EmergencyDevicesData
    Dim SlotNumber As Short
    Dim Channel As Short
    Dim GroupNameForDisplay As String
    Dim GroupKeyName As String
    Dim DeviceNumber As Short

End Structure

Public Structure CommunicationBlockAttribute
    Public BlockNumber As Integer
    Public BlockSize As Integer
    Public BlockOffset As Integer
End Structure


Public Structure ControllerFanAirCapacityData
    Public DeviceID As Integer
    Public AirCapacity As Single
End Structure

<System.Runtime.InteropServices.StructLayout(System.Runtime.InteropServices.LayoutKind.Explicit)>
Public Structure CardID
    <System.Runtime.InteropServices.FieldOffset(0)> Public CardKind As Short
    <System.Runtime.InteropServices.FieldOffset(2)> Public CardNumber As Short
    ''' <summary>
    ''' Addr shares the bytes of CardKind (0–1) and CardNumber (2–3). On a little-endian machine,
    ''' CardKind 7 and CardNumber 2 give Addr = 2 × 65536 + 7 = 131079.
    ''' </summary>
    <System.Runtime.InteropServices.FieldOffset(0)> Public Addr As Integer
End Structure
Public Structure ConnectedSensors
    Public SensorID As DeviceID
    Public AbsChannel As Short
    Public CardSlotNumber As Short
    Public CardNumber As Short
    Public BoxNumber As Short
End Structure
