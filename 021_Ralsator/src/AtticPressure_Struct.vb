''' <summary>
''' Two Single fields, LowTarget and HighTarget, grouped as one record.
''' </summary>
Friend Structure AtticPressure_Struct
    Public LowTarget As Single
    Public HighTarget As Single
End Structure
