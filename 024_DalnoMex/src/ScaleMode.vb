''' <summary>
''' SEXED is 0 and the default. [UN_KNOWN] is 4.
''' </summary>
Public Enum ScaleMode As Byte
    SEXED = 0
    [MIXED]
    FEMALE
    MALE
    [UN_KNOWN]
End Enum
