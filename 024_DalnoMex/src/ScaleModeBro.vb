''' <summary>
''' Byte choices numbered 0 to 6, with Auto as 0 and Curve0 as 6.
''' </summary>
Public Enum ScaleModeBro As Byte
    Auto = 0
    Custom
    Cobb500
    Cobb700
    Ross308
    Ross708
    Curve0
End Enum
