' Holds three parallel 20-entry arrays; call Initialize before using any element.
Imports DalnoMex
Imports SolnoLio
Friend Structure NippleFlush_Struct
	<VBFixedArray(19)> Dim From_T() As Int16
	<VBFixedArray(19)> Dim On_T() As Byte
	<VBFixedArray(19)> Dim Status() As Byte

	Public Sub Initialize()
		ReDim From_T(19)
		ReDim On_T(19)
		ReDim Status(19)
	End Sub
End Structure
