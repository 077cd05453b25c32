''' <summary>
''' Holds one byte per house control-mode setting.
''' </summary>
Structure ControlMode_Struct
    Dim House_Mode As Byte
    Dim Temp_Curve As Byte
    Dim Min_Vent As Byte
    Dim Ntrl_Vent As Byte
    Dim Tunnel As Byte
    Dim Min_Max As Byte
    Dim Empty_House As Byte

End Structure
