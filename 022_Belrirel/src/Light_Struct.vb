''' <summary>
''' Holds two-element Intens and Relay byte arrays, allocated only by initialize, plus two shorts.
''' </summary>
Friend Structure Light_Struct

    <VBFixedArray(1)> Dim Intens() As Byte
    <VBFixedArray(1)> Dim Relay() As Byte

    Dim Day As Short
    Dim start As Short


    Public Sub initialize()
        ReDim Intens(1)
        ReDim Relay(1)

    End Sub

End Structure
