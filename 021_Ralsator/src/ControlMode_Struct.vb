''' <summary>
''' Seven Byte fields, one per mode setting, from House_Mode through Empty_House.
''' </summary>
Friend Structure ControlMode_Struct
    Public House_Mode As Byte
    Public Temp_Curve As Byte
    Public Min_Vent As Byte
    Public Ntrl_Vent As Byte
    Public Tunnel As Byte
    Public Min_Max As Byte
    Public Empty_House As Byte
End Structure
