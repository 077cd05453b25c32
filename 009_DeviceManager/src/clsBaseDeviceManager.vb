Imports DalnoMex

''' <summary>
''' Common part of the relay and analog output managers: the devices of each group (numbered from
''' 0) and the IO channel each connected device sits on, one device to a channel.
''' </summary>
Public MustInherit Class clsBaseDeviceManager

    Protected m_listObjGroups As New SortedList(Of Byte, List(Of clsDevice))
    Protected m_listObjIOs As New SortedList(Of Integer, clsDevice)
    Protected m_objGroupIDsTranslator As Func(Of Byte, String)

    Property DevicesGroupIDsTranslator As Func(Of Byte, String)
        Get
            Return Me.m_objGroupIDsTranslator
        End Get
        Set(value As Func(Of Byte, String))
            Me.m_objGroupIDsTranslator = value
        End Set
    End Property

    Protected MustOverride Function CreateDevice(ByVal DeviceID As Integer) As clsDevice

    ''' <summary>
    ''' Creates the devices of the group; a group without devices is not kept. Adding a group
    ''' that exists throws.
    ''' </summary>
    Public Sub AddGroup(ByVal DeviceGroupAttribute As structDeviceGroupAttribute)
        If DeviceGroupAttribute.TotalDevicesInGroup <= 0 Then Exit Sub
        Dim listObjDevices As New List(Of clsDevice)
        m_listObjGroups.Add(DeviceGroupAttribute.GroupID, listObjDevices)
        For shNumber As Short = 0 To DeviceGroupAttribute.TotalDevicesInGroup - 1
            listObjDevices.Add(CreateDevice(DeviceIDBuilder(DeviceGroupAttribute.GroupID, shNumber, DeviceGroupAttribute.GroupIOType).Addr))
        Next
    End Sub

    Public Function GroupExist(ByVal DeviceGroupID As Byte) As Boolean
        Return m_listObjGroups.ContainsKey(DeviceGroupID)
    End Function

    ''' <summary>
    ''' True when the group holds a device of that number.
    ''' </summary>
    Public Function Item(ByVal DeviceGroupID As Byte, ByVal DeviceNumber As Short) As Boolean
        Return GroupExist(DeviceGroupID) AndAlso DeviceNumber >= 0 AndAlso DeviceNumber < m_listObjGroups(DeviceGroupID).Count
    End Function

    ''' <summary>
    ''' The device of the ID's group and number, or Nothing.
    ''' </summary>
    Protected Function FindDevice(ByVal DeviceID As Integer) As clsDevice
        Dim structID As DeviceID = DeviceIDParser(DeviceID)
        If Not Item(structID.GroupID, structID.DeviceNumber) Then Return Nothing
        Return m_listObjGroups(structID.GroupID)(structID.DeviceNumber)
    End Function

    ''' <summary>
    ''' Puts the device on the channel: it leaves its former channel, and a device that was on
    ''' the channel is disconnected. Channels up to 0 leave the device disconnected.
    ''' </summary>
    Protected Function Connect(ByVal DeviceID As Integer, ByVal IONumber As Integer) As clsDevice
        Dim objDevice As clsDevice = FindDevice(DeviceID)
        If objDevice Is Nothing Then Return Nothing
        If objDevice.IsConnected Then m_listObjIOs.Remove(objDevice.IONumber)
        DisconnectIOFromDevice(IONumber)
        objDevice.IONumber = IONumber
        If objDevice.IsConnected Then m_listObjIOs.Add(IONumber, objDevice)
        Return objDevice
    End Function

    Public Sub DisconnectIOFromDevice(ByVal IONumber As Integer)
        If m_listObjIOs.ContainsKey(IONumber) Then
            m_listObjIOs(IONumber).IONumber = -1
            m_listObjIOs.Remove(IONumber)
        End If
    End Sub

    Public Sub DisconnectDeviceFromIO(ByVal DeviceID As Integer)
        Dim objDevice As clsDevice = FindDevice(DeviceID)
        If objDevice Is Nothing Then Exit Sub
        If objDevice.IsConnected Then m_listObjIOs.Remove(objDevice.IONumber)
        objDevice.IONumber = -1
    End Sub

    ''' <summary>
    ''' The device's channel (-1 when disconnected), or 0 for a device this manager does not hold.
    ''' </summary>
    Public Function GetDeviceIONumber(ByVal DeviceID As Integer) As Integer
        Dim objDevice As clsDevice = FindDevice(DeviceID)
        If objDevice Is Nothing Then Return 0
        Return objDevice.IONumber
    End Function

    ''' <summary>
    ''' Every device, by group and number.
    ''' </summary>
    Public Function DeviceMap() As List(Of structIOAttribute)
        Dim listOutput As New List(Of structIOAttribute)
        For Each listObjDevices As List(Of clsDevice) In m_listObjGroups.Values
            For Each objDevice As clsDevice In listObjDevices
                listOutput.Add(IOAttribute(objDevice))
            Next
        Next
        Return listOutput
    End Function

    ''' <summary>
    ''' Adds the connected devices to the list, keyed by channel.
    ''' </summary>
    Public Sub IOMap(ByVal OutputSortedList As SortedList(Of Integer, structIOAttribute))
        For Each objIO As KeyValuePair(Of Integer, clsDevice) In m_listObjIOs
            OutputSortedList(objIO.Key) = IOAttribute(objIO.Value)
        Next
    End Sub

    Private Function IOAttribute(ByVal Device As clsDevice) As structIOAttribute
        Dim structAttribute As New structIOAttribute
        If m_objGroupIDsTranslator IsNot Nothing Then structAttribute.DeviceGroupName = m_objGroupIDsTranslator(Device.GroupID)
        structAttribute.DeviceID = DeviceIDParser(Device.ID)
        structAttribute.IONumber = Device.IONumber
        structAttribute.IOState = Device.IOState
        structAttribute.IOMode = Device.IOMODE
        structAttribute.CardType = Device.CardType
        structAttribute.IOStatus = If(Device.IsConnected, DeviceStatus.Connected, DeviceStatus.Disconnected)
        Return structAttribute
    End Function

End Class
