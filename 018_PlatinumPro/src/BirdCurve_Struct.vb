''' <summary>
''' Pairs a day with a 3-by-2 weight array that Initialize allocates.
''' </summary>
Friend Structure BirdCurve_Struct

    Dim Day As Int16
    <VBFixedArray(2, 1)> Dim Weight(,) As Single

    Sub Initialize()
        ReDim Weight(2, 1)
    End Sub

End Structure
