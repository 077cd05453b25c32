''' <summary>
''' Plain value record of five Int16 fields, with no behavior of its own.
''' </summary>
Structure CO2Treatment_Struct
    Dim Day As Int16
    Dim StartCo2 As Int16
    Dim StopCo2 As Int16
    Dim Delay As Int16
    Dim Duration As Int16
End Structure
