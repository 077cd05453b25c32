''' <summary>
''' One record of the lights table in the order Lights.CopyData sends it: four relays, four
''' intensities, the day and the start time (minutes). Initialize sizes the arrays.
''' </summary>
Friend Structure Light_Struct
    <VBFixedArray(3)> Dim Relay() As Byte
    <VBFixedArray(3)> Dim Intens() As Byte
    Dim Day As Short
    Dim start As Short

    Public Sub Initialize()
        ReDim Relay(3)
        ReDim Intens(3)
    End Sub
End Structure
