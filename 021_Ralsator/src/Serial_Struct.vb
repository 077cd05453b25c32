''' <summary>
''' Two Byte fields, Baud_Rate followed by Identity, kept as one record.
''' </summary>
Friend Structure Serial_Struct
    Public Baud_Rate As Byte
    Public Identity As Byte
End Structure
