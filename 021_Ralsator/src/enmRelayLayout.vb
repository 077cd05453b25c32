''' <summary>
''' Func and Mode pairs, as Byte fields here and as Short fields in RelayLayout_Struct_Ver8.
''' </summary>
Friend Structure RelayLayout_Struct
    Public Func As Byte
    Public Mode As Byte
End Structure

Friend Structure RelayLayout_Struct_Ver8
    Public Func As Short
    Public Mode As Short
End Structure
