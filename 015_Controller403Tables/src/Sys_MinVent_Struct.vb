''' <summary>
''' A single Curtain Byte forms the whole MinVent settings record.
''' </summary>
Public Structure Sys_MinVent_Struct
    Public Curtain As Byte
End Structure
