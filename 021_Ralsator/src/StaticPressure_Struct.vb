''' <summary>
''' Holds an attic value and small Single arrays. Call Initialize before use to allocate them: two
''' elements each, and three for Banb.
''' </summary>
Structure StaticPressure_Struct
    Dim attic As Single
    <VBFixedArray(1)> Dim Low_Temp() As Single
    <VBFixedArray(1)> Dim High_Temp() As Single
    <VBFixedArray(1)> Dim Low_Alarm() As Single
    <VBFixedArray(1)> Dim High_Alarm() As Single
    <VBFixedArray(2)> Dim Banb() As Single
    Sub Initialize()
        ReDim Low_Temp(1)
        ReDim High_Temp(1)
        ReDim Low_Alarm(1)
        ReDim High_Alarm(1)
        ReDim Banb(2)
    End Sub
End Structure
