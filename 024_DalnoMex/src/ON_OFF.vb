''' <summary>
''' Byte switch with _Off as 0 and _On as 1; OFF and [ON] are aliases of these.
''' </summary>
Public Enum ON_OFF As Byte
    _Off = 0
    _On
    OFF = _Off
    [ON] = _On
End Enum
