''' <summary>
''' The set point of the stir fan program, which cControl_PlatinumPro creates for a StirFanProgram
''' table. As the 403 family's Sys_StirFanProgram is its StirFanProgram under command 61, this is
''' the Platinum Pro StirFanProgram (one byte a stir fan) without its column header.
''' </summary>
Public Class Sys_StirFanProgram
    Inherits StirFanProgram

    Public Sub New()
        m_intTableCommandID = 61
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

End Class
