''' <summary>
''' Values start at 1, so no member is 0, and RFS6 is an alias of 1.
''' </summary>
Public Enum RFS6_TYPES As Byte
    RFS6_SINGLE_LINE = 1
    RFS6_MULTI_LINE
    RFS6_LG
    RFS6 = RFS6_SINGLE_LINE
End Enum
