''' <summary>
''' Holds one stir-fan record of byte, short and single fields. The VBFixedArray bounds are upper
''' bounds, so Program has 15 elements and each per-period array has 5. The arrays start as Nothing
''' until Initialize ReDims them to those same bounds.
''' </summary>
Public Structure StirFan_struct


    Dim Output As Byte
    <VBFixedArray(14)> Dim Program() As Byte
    Dim Operate As Byte
    <VBFixedArray(1)> Dim Sensor() As Byte
    <VBFixedArray(4)> Dim From_Level() As Byte
    <VBFixedArray(4)> Dim To_Level() As Byte
    Dim Dummy As Byte
    <VBFixedArray(4)> Dim From_Time() As Short
    <VBFixedArray(4)> Dim To_Time() As Short
    <VBFixedArray(4)> Dim On_Time() As Short
    <VBFixedArray(4)> Dim Off_Time() As Short
    Dim Delsy_Prog_A As Short
    Dim Sensor_Diff As Single
    Dim Heat_Diff As Single

    Public Sub Initialize()
        ReDim Program(14)
        ReDim Sensor(1)
        ReDim From_Level(4)
        ReDim To_Level(4)
        ReDim From_Time(4)
        ReDim To_Time(4)
        ReDim On_Time(4)
        ReDim Off_Time(4)
    End Sub
End Structure
