''' <summary>
''' Plain value record of six Int16 fields followed by one Single, with no behavior.
''' </summary>
Structure CoolPad_Struct
    Dim Day As Int16
    Dim start As Int16
    Dim P_End As Int16
    Dim To_Hum As Int16
    Dim P_On As Int16
    Dim Off As Int16
    Dim From_Temp As Single
End Structure
