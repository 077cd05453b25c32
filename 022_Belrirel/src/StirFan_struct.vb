''' <summary>
''' Fixed-layout record of bytes, shorts and singles whose array fields carry VBFixedArray bounds of
''' 15, 1 or 4, so Len and file I/O treat them as fixed-size arrays.
''' </summary>
Friend Structure StirFan_struct
    Public Output As Byte
    <VBFixedArray(15)> Dim Program() As Byte
    Dim Operate As Byte
    <VBFixedArray(1)> Dim Sensor() As Byte
    <VBFixedArray(1)> Dim Hum_On() As Byte
    <VBFixedArray(1)> Dim Hum_Off() As Byte
    <VBFixedArray(4)> Dim From_Level() As Byte
    <VBFixedArray(4)> Dim To_Level() As Byte
    <VBFixedArray(4)> Dim From_Time() As Short
    <VBFixedArray(4)> Dim To_Time() As Short
    <VBFixedArray(4)> Dim On_Time() As Short
    <VBFixedArray(4)> Dim Off_Time() As Short
    Dim Delsy_Prog_A As Short
    Dim Sensor_Diff As Single
    Dim Heat_Diff As Single
    <VBFixedArray(1)> Dim Diff_On() As Single
    <VBFixedArray(1)> Dim Diff_Off() As Single

    ''' <summary>
    ''' Each ReDim uses the same upper bound as its VBFixedArray attribute, and the arrays stay
    ''' Nothing until this runs.
    ''' </summary>
    Public Sub Initialize()
        ReDim Program(15)
        ReDim Sensor(1)
        ReDim Hum_On(1)
        ReDim Hum_Off(1)
        ReDim From_Level(4)
        ReDim To_Level(4)
        ReDim From_Time(4)
        ReDim To_Time(4)
        ReDim On_Time(4)
        ReDim Off_Time(4)
        ReDim Diff_On(1)
        ReDim Diff_Off(1)
    End Sub
End Structure
