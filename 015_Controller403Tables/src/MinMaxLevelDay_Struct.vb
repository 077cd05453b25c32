''' <summary>
''' One row keyed by a Short Day, holding cold_min, min and max Byte levels plus a dummy byte.
''' </summary>
Structure MinMaxLevelDay_Struct
    Public Day As Short
    Public cold_min As Byte
    Public min As Byte
    Public max As Byte
    Public dummy As Byte
End Structure
