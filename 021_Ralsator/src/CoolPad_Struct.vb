''' <summary>
''' Six Short fields from Day to Off, followed by one Single, From_Temp.
''' </summary>
Friend Structure CoolPad_Struct
    Public Day As Short
    Public start As Short
    Public P_End As Short
    Public To_Hum As Short
    Public P_On As Short
    Public Off As Short
    Public From_Temp As Single
End Structure
