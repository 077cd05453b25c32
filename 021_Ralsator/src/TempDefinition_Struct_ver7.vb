''' <summary>
''' A Short device value paired with an Integer sensors value.
''' </summary>
Friend Structure TempDefinition_Struct_ver7
    Public device As Short
    Public sensors As Integer
End Structure
