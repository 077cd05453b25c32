''' <summary>
''' The analog outputs of the device groups and the channel each is on.
''' </summary>
Public Class clsAnalogDeviceManager
    Inherits clsBaseDeviceManager

    Protected Overrides Function CreateDevice(ByVal DeviceID As Integer) As clsDevice
        Return New clsAnalogOut(DeviceID)
    End Function

    Public Sub ConnectDeviceToIO(ByVal DeviceID As Integer, ByVal IONumber As Integer)
        Connect(DeviceID, IONumber)
    End Sub

End Class
