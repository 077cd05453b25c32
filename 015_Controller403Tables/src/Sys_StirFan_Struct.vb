''' <summary>
''' StirFlag Byte and a dummy Byte, followed by Short Stir_Dev and stir_Duration values.
''' </summary>
Public Structure Sys_StirFan_Struct
    Public StirFlag As Byte
    Dim Dummy As Byte
    Public Stir_Dev As Short
    Public stir_Duration As Short
End Structure
