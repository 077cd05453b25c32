''' <summary>
''' Four Short fields in order: Day, Target, Duration and _On.
''' </summary>
Friend Structure HumidityTreatment_Struct
    Public Day As Short
    Public Target As Short
    Public Duration As Short
    Public _On As Short
End Structure
