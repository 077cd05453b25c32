''' <summary>
''' AUTO is 0 and NONEAUTO is 1, so a zeroed byte means AUTO.
''' </summary>
Public Enum RCS2Curve As Byte
    AUTO = 0
    NONEAUTO
End Enum
