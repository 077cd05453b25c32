''' <summary>
''' Two-element Single array for reference weights; init sizes it before indexing.
''' </summary>
Friend Structure reference_weight_Struct
    Dim reference_weight As Single()
    Sub init()
        ReDim reference_weight(1)
    End Sub
End Structure
