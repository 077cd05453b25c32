Imports DalnoMex

Friend Structure ExtraSystems_Struct
    <VBFixedArray(1)> Dim Time() As Short
    <VBFixedArray(1)> Dim Hum() As Short
    Dim On_Sec As Int16
    Dim Off_Sec As Short
    <VBFixedArray(1)> Dim Temp() As Single


    ''' <summary>
    ''' Must run before use, because all three arrays start as Nothing and hold two entries.
    ''' </summary>
    Sub Initialize()
        ReDim Time(1) 'min index 0 max index 1
        ReDim Hum(1) 'min index 0 max index 1
        ReDim Temp(1) 'min index 0 max index 1
    End Sub
End Structure
