' Holds the two range bytes used by the sexed settings table.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

Friend Structure BirdScale_Struct
    <VBFixedArray(1)> Dim Range() As Byte

    Sub Initialize()

        ReDim Range(1)

    End Sub

End Structure
