''' <summary>
''' Plain value record of six Int16 fields followed by one Single, with no behavior.
''' </summary>
Structure Foggers_Struct
    Dim Day As Int16
    Dim Start_Time As Int16
    Dim end_time As Int16
    Dim To_Hum As Int16
    Dim On_Sec As Int16
    Dim Off_Sec As Int16
    Dim From_Temp As Single
End Structure
