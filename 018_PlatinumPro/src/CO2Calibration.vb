' Table bound to command 48 with column headers hidden; nothing else overridden.
Option Explicit On
Option Strict On

Public Class CO2Calibration
    Inherits cPlatinumProTable


    Public Sub New()
        m_intTableCommandID = 48
        _ShowColumnsHeader = False
    End Sub


End Class
