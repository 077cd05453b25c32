''' <summary>
''' Eight Byte settings from Sexed_Or_Mixed to Weight_Week; with no modifier, the structure gets
''' default Friend access.
''' </summary>
Structure GlobalSetting_Struct
    Public Sexed_Or_Mixed As Byte
    Public Tare_Sensitivity As Byte
    Public Weight_Sensitivity As Byte
    Public Uniformity As Byte
    Public Curve_select As Byte
    Public Weight_Cycle As Byte
    Public Weight_Days As Byte
    Public Weight_Week As Byte
End Structure
