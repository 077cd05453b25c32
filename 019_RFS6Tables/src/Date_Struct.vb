''' <summary>
''' Four byte fields, dd, MM, yy and Day_Of_Week, grouped as one value.
''' </summary>
Public Structure Date_Struct

	Dim dd As Byte
	Dim MM As Byte
	Dim yy As Byte
	Dim Day_Of_Week As Byte

End Structure
