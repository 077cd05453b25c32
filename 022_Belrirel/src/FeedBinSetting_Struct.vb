''' <summary>
''' Value record of two Byte fields, Dummy among them, then three Singles.
''' </summary>
Structure FeedBinSetting_Struct
    Dim Resume_Time As Byte
    Dim Dummy As Byte
    Dim Min_Empty As Single
    Dim Min_Fill As Single
    Dim Fill_Detection As Single

End Structure
