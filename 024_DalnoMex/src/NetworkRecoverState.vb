''' <summary>
''' A zeroed variable reads as Network_Failure_Detected (0), and Abort is 4.
''' </summary>
Public Enum NetworkRecoverState As Integer
    Network_Failure_Detected
    Try_To_Reconnect
    Connected
    Done
    Abort
End Enum
