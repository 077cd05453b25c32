''' <summary>
''' Five Singles: Set_Temperature, plus on and off values for Tunnel and for Natural.
''' </summary>
Public Structure STD_Struct
    Public Set_Temperature As Single
    Public Tunnel_On As Single
    Public Tunnel_Off As Single
    Public Natural_On As Single
    Public Natural_Off As Single
End Structure
