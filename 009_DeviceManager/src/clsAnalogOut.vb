''' <summary>
''' Analog output device that only forwards its ID to clsDevice and keeps all base behaviour.
''' </summary>
Public Class clsAnalogOut
    Inherits clsDevice


    Public Sub New(ByVal DeviceID As Integer)
        MyBase.New(DeviceID)

    End Sub



End Class
