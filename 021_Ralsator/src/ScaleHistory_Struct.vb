''' <summary>
''' Bytes C_V and Unif, Shorts Count and S_D, then a Single Weight.
''' </summary>
Friend Structure ScaleHistory_Struct
    Public C_V As Byte
    Public Unif As Byte
    Public Count As Short
    Public S_D As Short
    Public Weight As Single
End Structure
