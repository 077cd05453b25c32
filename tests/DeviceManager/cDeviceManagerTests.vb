' Tests how clsDeviceManager maps a controller's devices to its I/O channels. The manager is built
' the way the Smart controller builds it: group IDs with their device counts and types first, then
' one connection list whose positions are the channel numbers. The tests then check channel
' lookups, the device list, moving and disconnecting devices, and counting relays that are on.
Imports DeviceManager
Imports Xunit

Public Class cDeviceManagerTests

    Private Const HEAT As Byte = 1
    Private Const FAN As Byte = 2
    Private Const VENT As Byte = 5

    ''' <summary>
    ''' Turns group, number and I/O type into the integer address that the connection calls take.
    ''' </summary>
    Private Shared Function ID(GroupID As Byte, Number As Short, IOType As enumIOType) As Integer
        Return mdlDefinition.DeviceIDBuilder(GroupID, Number, IOType).Addr
    End Function

    ''' <summary>As cControl_Smart builds it: groups from the controller, then its relay list.</summary>
    Private Shared Function SmartDeviceManager() As clsDeviceManager
        ' The "OFF" and "ON" strings come back from the status calls: "OFF" when a group has no
        ' active device, "ON" for a relay that is on.
        Dim objManager As New clsDeviceManager(4, "OFF", "ON")
        objManager.DevicesGroupIDsTranslator = Function(GroupID As Byte) "Group" & GroupID
        ' The group lists line up by position: group 0 has no devices, HEAT has 2, FAN has 3 and
        ' VENT has 1 analog output. That makes 6 devices, the DeviceMap count below.
        objManager.CreateDevicesDB(New List(Of Byte) From {0, HEAT, FAN, VENT}, New List(Of Integer) From {0, 2, 3, 1},
                                   New List(Of enumIOType) From {enumIOType.Relay, enumIOType.Relay, enumIOType.Relay, enumIOType.AnalogOutput})
        ' Position n connects to channel n+1. Entries 0 and NOT_EXIST_IO leave their channel
        ' empty, so only channels 1, 2 and 4 are mapped.
        objManager.ConnectDevicesToIOs(New List(Of Integer) From {ID(HEAT, 0, enumIOType.Relay), ID(FAN, 1, enumIOType.DIGITAL_OUTPUT), 0,
                                                                  ID(VENT, 0, enumIOType.AnalogOutput), NOT_EXIST_IO})
        Return objManager
    End Function

    <Fact>
    Public Sub MapsTheControllersDevicesToTheirChannels()
        Dim objManager As clsDeviceManager = SmartDeviceManager()

        Assert.Equal({1, 2, 4}, objManager.IOMap().Keys)
        Assert.Equal({1, 2}, objManager.IOMap(enumIOType.DO).Keys)
        Assert.Equal({4}, objManager.IOMap(enumIOType.AnalogOutput).Keys)
        Assert.Equal("Group2", objManager.IOMap()(2).DeviceGroupName)
        ' FAN 1 was connected as a digital output, yet a Relay-typed ID still finds it on channel
        ' 2.
        Assert.Equal(2, objManager.GetIONumberByDeviceID(ID(FAN, 1, enumIOType.Relay)))
        Assert.Equal(-1, objManager.GetIONumberByDeviceID(ID(FAN, 0, enumIOType.Relay)))
        Assert.Equal(4, objManager.GetIONumberByDeviceID(ID(VENT, 0, enumIOType.AnalogOutput)))
        Dim listMap As List(Of structIOAttribute) = objManager.DeviceMap()
        Assert.Equal(6, listMap.Count)
        Assert.Equal(VENT, listMap(0).DeviceID.GroupID)
        Assert.True(objManager.DeviceGroupExist(FAN, 2))
        Assert.False(objManager.DeviceGroupExist(FAN, 3))
        ' Group 0 was given no devices, so it does not count as existing.
        Assert.False(objManager.DeviceGroupExist(0))

        ' A channel holds one device: moving another device onto it disconnects the first.
        objManager.ConnectDeviceToIO(ID(FAN, 0, enumIOType.Relay), 2)
        Assert.Equal(-1, objManager.GetIONumberByDeviceID(ID(FAN, 1, enumIOType.Relay)))
        Assert.Equal(0, objManager.IOMap()(2).DeviceID.DeviceNumber)
        ' This disconnects by channel number (HEAT's channel 1), not by device ID.
        objManager.DisconnectIOFromDevice(1)
        Assert.Equal(-1, objManager.GetIONumberByDeviceID(ID(HEAT, 0, enumIOType.Relay)))
        Assert.Equal({2, 4}, objManager.IOMap().Keys)
    End Sub

    <Fact>
    Public Sub CountsTheConnectedRelaysThatAreOn()
        Dim objManager As clsDeviceManager = SmartDeviceManager()
        ' Channels 5 and 6 were not in the first connection list; they are added here with a
        ' state, which leaves two FAN relays on.
        objManager.ConnectDeviceToIO(ID(FAN, 0, enumIOType.Relay), 5, IO_STATE.IO_On)
        objManager.ConnectDeviceToIO(ID(FAN, 1, enumIOType.Relay), 2, IO_STATE.IO_On)
        objManager.ConnectDeviceToIO(ID(FAN, 2, enumIOType.Relay), 6, IO_STATE.IO_Off)

        Assert.Equal("2", objManager.NumberOFActiveDevicesString(FAN))
        ' HEAT is connected but not on, so the count reads "OFF". A group that was never created
        ' (9) reads "- - -".
        Assert.Equal("OFF", objManager.NumberOFActiveDevicesString(HEAT))
        Assert.Equal("- - -", objManager.NumberOFActiveDevicesString(9))
        Assert.Equal("ON", objManager.GetRelayStrStatusByDeviceID(ID(FAN, 0, enumIOType.Relay)))

        objManager.UpdateDeviceRelayState(ID(FAN, 0, enumIOType.Relay), IO_STATE.IO_Off)
        Assert.Equal(1, objManager.NumberOFActiveDevices(FAN))
        ' After this only FAN 0 remains, and it was switched off above, so no FAN relay is on.
        objManager.DisconnectDeviceFromIO(ID(FAN, 1, enumIOType.Relay))
        Assert.Equal("OFF", objManager.NumberOFActiveDevicesString(FAN))
    End Sub

End Class
