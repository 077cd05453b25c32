''' <summary>
''' Table with command ID 122 and no column header; it overrides no other table behaviour.
''' </summary>
Public Class AnalogOutPutTest
    Inherits cPlatinumProTable

    Public Sub New()
        m_intTableCommandID = 122
        _ShowColumnsHeader = False
    End Sub

#Region "Functions"

#End Region

End Class
