' Holds male and female ranges for the mixed mode, two bytes each; Initialize sizes both arrays.
#Region "Option Statements"

Option Explicit On
Option Strict On

#End Region

Structure BirdScaleSetting_MIXED_Struct

    <VBFixedArray(1)> Dim Male_Range() As Byte
    <VBFixedArray(1)> Dim Female_Range() As Byte

    Sub Initialize()

        ReDim Male_Range(1)
        ReDim Female_Range(1)

    End Sub

End Structure
