''' <summary>
''' Plain value record of six Byte fields, each holding 0 to 255.
''' </summary>
Structure ControlMode_Struct
    Dim House_Mode As Byte
    Dim Temp_Curve As Byte
    Dim Min_Vent As Byte
    Dim Min_Max_Curve As Byte
    Dim Min_Max As Byte
    Dim Empty_House As Byte
End Structure
