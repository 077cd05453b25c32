''' <summary>
''' The relays of the device groups: which channel each is on, and its state and mode.
''' </summary>
Public Class clsRelayDeviceManager
    Inherits clsBaseDeviceManager

    Protected Overrides Function CreateDevice(ByVal DeviceID As Integer) As clsDevice
        Return New clsRelay(DeviceID)
    End Function

    Public Sub ConnectDeviceToRelay(ByVal DeviceID As Integer, ByVal IONumber As Integer, ByVal IOState As IO_STATE)
        Dim objDevice As clsDevice = Connect(DeviceID, IONumber)
        If objDevice IsNot Nothing Then objDevice.IOState = IOState
    End Sub

    Public Sub UpdateDeviceRelayState(ByVal DeviceID As Integer, ByVal Status As IO_STATE)
        Dim objDevice As clsDevice = FindDevice(DeviceID)
        If objDevice IsNot Nothing Then objDevice.IOState = Status
    End Sub

    Public Sub UpdateDeviceRelayMode(ByVal DeviceID As Integer, ByVal Mode As RELAY_MODE)
        Dim objDevice As clsDevice = FindDevice(DeviceID)
        If objDevice IsNot Nothing Then objDevice.IOMODE = Mode
    End Sub

    ''' <summary>
    ''' The relays of the group that are connected and on.
    ''' </summary>
    Public Function NumberOfActiveRelays(ByVal DeviceGroupID As Integer) As Integer
        If Not GroupExist(DeviceGroupID) Then Return 0
        Return m_listObjGroups(DeviceGroupID).Where(Function(objDevice) objDevice.IsConnected AndAlso objDevice.IOState = IO_STATE.IO_On).Count()
    End Function

    ''' <summary>
    ''' The relay's state; IO_NotConnect for a relay this manager does not hold.
    ''' </summary>
    Public Overloads Function Item(ByVal DeviceID As Integer) As IO_STATE
        Dim objDevice As clsDevice = FindDevice(DeviceID)
        If objDevice Is Nothing Then Return IO_STATE.IO_NotConnect
        Return objDevice.IOState
    End Function

End Class
