''' <summary>
''' Only two codes, BROILER (10) and BREEDER (11), so zero matches no member.
''' </summary>
Public Enum RSC2_TYPES As Byte
    BROILER = 10
    BREEDER
End Enum
