''' <summary>
''' Only 1, 2 and 254 are named, so zero matches no member.
''' </summary>
Public Enum RequestType As Integer
    INSPECT_PASSWORD = 1
    SKIP_PASSWORD = 2
    ATTENTION_ALL = 254
End Enum
