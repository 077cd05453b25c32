''' <summary>
''' Four Singles: two set values and two alarm values, each pair ordered low before high.
''' </summary>
Friend Structure PressureStandard_Struct
    Public Low_Set As Single
    Public High_Set As Single
    Public Low_Alarm As Single
    Public High_Alarm As Single
End Structure
