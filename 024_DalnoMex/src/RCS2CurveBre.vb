''' <summary>
''' NONEAUTO is 2 here, whereas in RCS2Curve it is 1.
''' </summary>
Public Enum RCS2CurveBre As Byte
    AUTOFemale = 0
    AUTOMale
    NONEAUTO
End Enum
