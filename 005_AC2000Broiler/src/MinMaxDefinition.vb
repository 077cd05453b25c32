''' <summary>
''' Two choices for how min-max values are defined: BY_TIME as 0, BY_DAY as 1.
''' </summary>
Public Enum MinMaxDefinition
    BY_TIME
    BY_DAY
End Enum
