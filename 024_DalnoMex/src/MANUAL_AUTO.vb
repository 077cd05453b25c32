''' <summary>
''' Byte mode flag with AUTO as 0, so a zeroed value means AUTO.
''' </summary>
Public Enum MANUAL_AUTO As Byte
    AUTO = 0
    MANUAL
End Enum
