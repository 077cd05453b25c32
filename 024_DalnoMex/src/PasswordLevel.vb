''' <summary>
''' OWNER is 0, so a new or zeroed PasswordLevel reads as OWNER. VISITOR is 6.
''' </summary>
Public Enum PasswordLevel As Byte
    OWNER = 0
    USER1
    USER2
    USER3
    USER4
    USER5
    VISITOR
End Enum
