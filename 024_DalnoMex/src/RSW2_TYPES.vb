''' <summary>
''' Type codes 1 to 12 starting at GP; the last three names all equal BREEDER (4).
''' </summary>
Public Enum RSW2_TYPES As Byte
    GP = 1
    BROILER
    PIG
    BREEDER
    _3EXLL
    LAYER
    Model_RSW_Micro
    Poultry_with_scales
    RSW2_PID
    Tunnel
    TYPE_RSW2_EGG
    TYPE_RSW2_TRAF
    Bre = BREEDER
    BREEDER_RSW2A = BREEDER
    TYPE_RSW2_BREEDER = BREEDER
End Enum
