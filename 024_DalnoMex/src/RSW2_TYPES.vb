''' <summary>
''' Starts at 1, running from GP to BREEDER (4). Zero matches no member.
''' </summary>
Public Enum RSW2_TYPES As Byte
    GP = 1
    BROILER
    PIG
    BREEDER
End Enum
