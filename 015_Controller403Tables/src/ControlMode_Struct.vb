''' <summary>
''' Groups seven Byte control-mode settings as plain fields with no behaviour of their own.
''' </summary>
Structure ControlMode_Struct
    Public House_Mode As Byte
    Public Temp_Curve As Byte
    Public Min_Vent As Byte
    Public Ntrl_Vent As Byte
    Public Tunnel As Byte
    Public Min_Max As Byte
    Public Empty_House As Byte
End Structure
