''' <summary>
''' Stored as a Byte. METERIC is 0, so it is the default of a new variable.
''' </summary>
Public Enum LengthUnits As Byte
    METERIC = 0
    NON_METRIC
End Enum
