''' <summary>
''' Three Shorts (Day, _On and Off), then Bytes Curtain_Min and Curtain_Max.
''' </summary>
Friend Structure MinimumVentTimer_Struct
    Public Day As Short
    Public _On As Short
    Public Off As Short
    Public Curtain_Min As Byte
    Public Curtain_Max As Byte
End Structure
