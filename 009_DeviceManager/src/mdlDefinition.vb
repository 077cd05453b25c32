' Holds shared sentinel values and two helpers that convert between an integer device ID, assigned
' as Addr, and a DeviceID built from group, device number and IO type.
Imports DalnoMex

Public Module mdlDefinition
    Friend g_ID As DeviceID
    ''' <summary>
    ''' ConnectDeviceToIO compares against NOT_EXIST_IO and GROUP_NONE to skip unknown IDs and
    ''' devices with no group.
    ''' </summary>
    Public NOT_EXIST_IO As Integer = &HFFFF00
    Public NOT_CONNECTED_IO As Integer = 1
    Public GROUP_NONE As Byte = 0


    Function DeviceIDParser(ByVal DeviceID As Integer) As DeviceID
        Dim structID As New DeviceID
        structID.Addr = DeviceID
        Return structID
    End Function
    Function DeviceIDBuilder(ByVal DeviceGroupID As Byte, ByVal DeviceNumber As Short, ByVal DeviceIOType As enumIOType) As DeviceID
        Dim structID As New DeviceID

        structID.GroupID = DeviceGroupID
        structID.DeviceNumber = DeviceNumber
        structID.IOType = DeviceIOType
        Return (structID)
    End Function

End Module
