''' <summary>
''' PP_BROILER is 0 and the default. PP_BREEDER is 1.
''' </summary>
Public Enum PP_ProductionType As Byte
    PP_BROILER = 0
    PP_BREEDER
    PRODUCTION_BROILER = PP_BROILER
    cBreeder = PP_BREEDER
    ppBreeders = PP_BREEDER
    ' The 4.08's breeder setting and its Water And Feed's two layouts: a broiler's four rows, a
    ' breeder's Feed Cycle row alone (no controller sends another type).
    PP_Breeder_Production2 = PP_BREEDER
    PP_Live_Production = PP_BROILER
    PP_Test_Mode = PP_BREEDER
End Enum
