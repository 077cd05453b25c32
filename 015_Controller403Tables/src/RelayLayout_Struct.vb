''' <summary>
''' Pairs two Short values, Func and Mode, forming one relay layout entry.
''' </summary>
Public Structure RelayLayout_Struct
    Public Func As Short
    Public Mode As Short
End Structure
