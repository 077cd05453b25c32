' Stand-in for the maker's Velvono.Common library, which is not to be had: only the member that
' FarmNet calls. cController.LightStatus passes Light as the step of count_active_relays over one
' light device, so any positive value counts that device.
Namespace Velvono.Common
    Public Enum FarmNetDeviceType
        Light = 1
    End Enum
End Namespace
