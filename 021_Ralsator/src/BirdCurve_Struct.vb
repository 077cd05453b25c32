''' <summary>
''' Day number plus a 3-by-2 weight array; call Initialize to allocate it.
''' </summary>
Structure BirdCurve_Struct
    Dim Day As Short
    <VBFixedArray(2, 1)> Dim Weight(,) As Single

    Sub Initialize()
        ReDim Weight(2, 1)
    End Sub
End Structure
