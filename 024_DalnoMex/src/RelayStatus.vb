''' <summary>
''' OFF is 0 and the default. NOT_EXIST is 5.
''' </summary>
Public Enum RelayStatus As Byte
    OFF = 0
    _ON
    AUTO_OFF
    AUTO_ON
    FAULT
    NOT_EXIST
End Enum
