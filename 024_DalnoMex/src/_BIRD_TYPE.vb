''' <summary>
''' Bird sex as a Byte: female is 0, male is 1.
''' </summary>
Public Enum _BIRD_TYPE As Byte
    BirdType_Female
    BirdType_Male
End Enum
