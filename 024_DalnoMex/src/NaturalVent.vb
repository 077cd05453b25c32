''' <summary>
''' Byte setting in which NO is 0, LEVEL is 1 and PROG is 2.
''' </summary>
Public Enum NaturalVent As Byte
    NO = 0
    LEVEL
    PROG
End Enum
