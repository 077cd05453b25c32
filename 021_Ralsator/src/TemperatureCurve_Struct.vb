''' <summary>
''' Short Day followed by five Single values, Vent through Hi_Alarm.
''' </summary>
Friend Structure TemperatureCurve_Struct
    Public Day As Short
    Public Vent As Single
    Public Heat As Single
    Public Cool As Single
    Public Lo_Alarm As Single
    Public Hi_Alarm As Single
End Structure
