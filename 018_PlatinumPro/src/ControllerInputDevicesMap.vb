''' <summary>
''' Input device map with a fixed 6-byte record and command 27.
''' </summary>
Public Class ControllerInputDevicesMap
    Inherits ControllerOutputDeviceMap
    Public Sub New()
        MyBase.m_intRecordSize = 6
        MyBase.m_intTableCommandID = 27
        m_boolForOutput = False
    End Sub
End Class
