''' <summary>
''' Value record of two Byte fields, Dummy among them, then one Single.
''' </summary>
Structure FeedCalibration_Struct
    Dim System As Byte
    Dim Dummy As Byte
    Dim Amount As Single
End Structure
