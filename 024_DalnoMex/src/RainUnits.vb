''' <summary>
''' MM is 0 and INCH is 1; RainInch is an alias of INCH.
''' </summary>
Public Enum RainUnits As Byte
    MM = 0
    INCH
    RainInch = INCH
End Enum
