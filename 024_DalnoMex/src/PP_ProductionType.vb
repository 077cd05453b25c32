''' <summary>
''' PP_BROILER is 0 and the default. PP_BREEDER is 1.
''' </summary>
Public Enum PP_ProductionType As Byte
    PP_BROILER = 0
    PP_BREEDER
    PP_Breeder_Production2
    PP_Live_Production
    PP_Test_Mode
    PRODUCTION_BROILER = PP_BROILER
    cBreeder = PP_BREEDER
    ppBreeders = PP_BREEDER
End Enum
