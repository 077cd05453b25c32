''' <summary>
''' PP_BROILER is 0 and the default. PP_BREEDER is 1.
''' </summary>
Public Enum PP_ProductionType As Byte
    PP_BROILER = 0
    PP_BREEDER
End Enum
