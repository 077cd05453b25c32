''' <summary>
''' Two Byte fields, Resume_Time and Dummy, then three Single fields.
''' </summary>
Friend Structure FeedBinSetting_Struct
    Public Resume_Time As Byte
    Public Dummy As Byte
    Public Min_Empty As Single
    Public Min_Fill As Single
    Public Fill_Detection As Single
End Structure
