''' <summary>
''' Bytes Stage and Timer, then Singles P_On and Off.
''' </summary>
Public Structure TempTimerSettings_Struct
    Public Stage As Byte
    Public Timer As Byte
    Public P_On As Single
    Public Off As Single
End Structure
