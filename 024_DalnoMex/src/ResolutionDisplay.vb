''' <summary>
''' Low is 0 and High is 1; _1280_768 and LowRes are aliases of these.
''' </summary>
Public Enum ResolutionDisplay As Integer
    Low = 0
    High
    _1280_768 = High
    LowRes = Low
End Enum
