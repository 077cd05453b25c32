''' <summary>
''' MILIBAR is 0 and the default. [NONE] is the last member, 5.
''' </summary>
Public Enum PressureUnits As Byte
    MILIBAR = 0
    INWC
    PASCAL
    CMWC
    MMWC
    [NONE]
End Enum
