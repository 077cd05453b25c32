''' <summary>
''' Three Single readings, I_Old, I_New and I_Now, with default Friend access.
''' </summary>
Structure LightStatus_Struct
    Public I_Old As Single
    Public I_New As Single
    Public I_Now As Single
End Structure
