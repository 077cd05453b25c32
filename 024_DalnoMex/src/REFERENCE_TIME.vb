''' <summary>
''' Reference points numbered 0 to 5, with Now as 0 and JAN1_2000 as 5.
''' </summary>
Public Enum REFERENCE_TIME As Integer
    Now = 0
    Midnight
    Noon
    Customize
    DATABASE_MARKUP
    JAN1_2000
End Enum
