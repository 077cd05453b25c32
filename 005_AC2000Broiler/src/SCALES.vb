''' <summary>
''' Selects one of two scales: SCALE_1 as 0 and SCALE_2 as 1.
''' </summary>
Public Enum SCALES
    SCALE_1
    SCALE_2
End Enum
