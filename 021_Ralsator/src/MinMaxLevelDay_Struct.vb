''' <summary>
''' Short Day followed by four Bytes: cold_min, min, max and dummy.
''' </summary>
Friend Structure MinMaxLevelDay_Struct
    Public Day As Short
    Public cold_min As Byte
    Public min As Byte
    Public max As Byte
    Public dummy As Byte
End Structure
