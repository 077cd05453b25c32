''' <summary>
''' Values 0 to 5 follow declaration order. IDLE is 0 and the default.
''' </summary>
Public Enum RelayTestStaus As Integer
    IDLE = 0
    FINISH
    READ_OK
    READ_FAILED
    READ_TABLE
    READ_ERROR
End Enum
