''' <summary>
''' Status is 0, Sensor 1 and Active 2, so a zeroed value reads as Status.
''' </summary>
Public Enum ParameterType As Integer
    Status = 0
    Sensor
    Active
End Enum
