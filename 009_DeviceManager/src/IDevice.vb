''' <summary>
''' Declares a two-value connection status and the property contract that clsDevice implements: the
''' identity parts are read-only, while the IO number, state, mode and card type are writable.
''' </summary>
Public Enum DeviceStatus
    Connected
    Disconnected
End Enum

Public Interface IDevice

    ReadOnly Property GroupID As Integer
    ReadOnly Property IOType As enumIOType
    ReadOnly Property Number As Short
    ReadOnly Property ID As Integer
    Property IONumber As Integer
    ReadOnly Property IsConnected As Boolean
    Property IOState As IO_STATE
    Property IOMode As Byte
    Property CardType As Byte


End Interface
