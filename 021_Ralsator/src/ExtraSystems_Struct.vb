''' <summary>
''' Six Short fields, Start_Time through Off_Sec, then From_Temp and To_Temp as Singles.
''' </summary>
Friend Structure ExtraSystems_Struct
    Public Start_Time As Short
    Public End_time As Short
    Public From_Hum As Short
    Public To_Hum As Short
    Public On_Sec As Short
    Public Off_Sec As Short
    Public From_Temp As Single
    Public To_Temp As Single
End Structure
