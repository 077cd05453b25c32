''' <summary>
''' Sets up a CO2 SensorHistory that keeps all the base record and chart handling.
''' </summary>
Public Class HistoryCO2
    Inherits SensorHistory

    Public Sub New()
        MyBase.New("CO2")
        m_intTableCommandID = 148
    End Sub
End Class
