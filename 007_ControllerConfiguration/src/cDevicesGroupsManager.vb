Imports System.IO
Imports DalnoMex
Imports DalnoMex.Utilities

Namespace Global.DevicesGroupsManager

    ''' <summary>
    ''' Answers the device-group questions of the Platinum Pro tables from the controller's groups
    ''' definition (DevicesGroup: group ID, maximum devices and device type of each output and input
    ''' group), the device-group names of the language file (one list per group, indexed by group
    ''' ID; each list is indexed by Lang, KEY first) and the IO map (the connected devices, each with
    ''' its DeviceID, card and channel).
    ''' A device ID is the number the controller's tables hold: DeviceID.Addr, with the group ID in
    ''' the low byte, the 0-based device number in the next two and the IO type in the high byte.
    ''' Device numbers given and returned here are 1-based.
    ''' The groups definition and names are kept in the DB file, so a controller whose hardware
    ''' signature has not changed needs not read them again (NewDBFileExist).
    ''' </summary>
    Public Class cDevicesGroupsManager

        Public Const NONE_DEVICE_ID As Integer = -1

        Private Const GROUP_KEY_PREFIX As String = "DeviceGroup_"

        ''' <summary>
        ''' What the DB file holds.
        ''' </summary>
        Public Class DevicesGroupsDB
            Public DevicesGroups As New DevicesGroup
            Public GroupsNames As New List(Of List(Of String))
        End Class

        Private Class GroupData
            Public GroupID As Short
            Public KeyName As String
            Public Names As List(Of String)
            Public MaxDevices As Short
            Public IsOutput As Boolean
            Public OutputType As OutputDeviceTypeIs
            Public InputType As InputDeviceTypeIs
        End Class

        Private m_strDBFileName As String
        Private m_objDB As New DevicesGroupsDB
        Private m_listObjGroups As New List(Of GroupData)
        Private m_objIOMap As IOMap
        Private m_listObjZonesNames As New List(Of List(Of String))
        Private m_enumSelectedLanguage As Lang = Lang.ENGLISH

        ''' <summary>
        ''' DBFileName is the DB file's path without its ".xml" extension. A DB file already there
        ''' gives the groups definition and names at once.
        ''' </summary>
        Public Sub New(ByVal DBFileName As String)
            m_strDBFileName = DBFileName
            Dim objLoaded As Object = m_objDB
            If NewDBFileExist AndAlso DeserializeXMLFileToObject(GetType(DevicesGroupsDB), objLoaded, m_strDBFileName) Then
                m_objDB = objLoaded
                BuildGroups()
            End If
        End Sub

#Region "Loading"

        Public ReadOnly Property NewDBFileExist As Boolean
            Get
                Return File.Exists(m_strDBFileName & ".xml")
            End Get
        End Property

        ''' <summary>
        ''' Takes the groups definition read from the controller and the device-group names of the
        ''' language file, and keeps both in the DB file.
        ''' </summary>
        Public Sub LoadDevicesGroupsDefinition(ByVal DevicesGroups As DevicesGroup, ByVal GroupsNames As List(Of List(Of String)))
            m_objDB = New DevicesGroupsDB
            m_objDB.DevicesGroups.OutputDevicesGroupMap = DevicesGroups.OutputDevicesGroupMap
            m_objDB.DevicesGroups.InoutDevicesGroupMap = DevicesGroups.InoutDevicesGroupMap
            m_objDB.GroupsNames.AddRange(GroupsNames)
            BuildGroups()
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(m_strDBFileName)))
            Catch ex As Exception
                WriteErrorToFile("cDevicesGroupsManager", "LoadDevicesGroupsDefinition", 0, 0, ex.ToString)
            End Try
            SerializeObjectToXMLFile(GetType(DevicesGroupsDB), m_objDB, m_strDBFileName)
        End Sub

        Public Sub LoadIOMap(ByVal IOMap As IOMap)
            m_objIOMap = IOMap
        End Sub

        Public ReadOnly Property IOMap As IOMap
            Get
                Return m_objIOMap
            End Get
        End Property

        Public Property SelectedLanguageForDisplay As Lang
            Get
                Return m_enumSelectedLanguage
            End Get
            Set(ByVal value As Lang)
                m_enumSelectedLanguage = value
            End Set
        End Property

        ''' <summary>
        ''' The temperature-zone names, one list per zone (indexed by Lang), shown for the devices
        ''' of a temperature-zone group.
        ''' </summary>
        Public Sub SetZoneMultiLanguageNames(ByVal ZonesNames As List(Of List(Of String)))
            m_listObjZonesNames = New List(Of List(Of String))(ZonesNames)
        End Sub

        Private Sub BuildGroups()
            m_listObjGroups.Clear()
            For Each objDefinition As DeviceGroupDefinition In m_objDB.DevicesGroups.OutputDevicesGroupMap
                m_listObjGroups.Add(NewGroup(objDefinition, True))
            Next
            For Each objDefinition As DeviceGroupDefinition In m_objDB.DevicesGroups.InoutDevicesGroupMap
                m_listObjGroups.Add(NewGroup(objDefinition, False))
            Next
        End Sub

        Private Function NewGroup(ByVal Definition As DeviceGroupDefinition, ByVal IsOutput As Boolean) As GroupData
            Dim objGroup As New GroupData
            objGroup.GroupID = Definition.GroupID
            objGroup.MaxDevices = Definition.MaxDevicesForGroup
            objGroup.IsOutput = IsOutput
            objGroup.OutputType = Definition.DeviceTypeForOutputIs
            objGroup.InputType = Definition.DeviceTypeForInputIs
            objGroup.Names = GroupNames(Definition.GroupID)
            objGroup.KeyName = ""
            If objGroup.Names.Count > 0 Then objGroup.KeyName = objGroup.Names(Lang.KEY).Replace(GROUP_KEY_PREFIX, "")
            Return objGroup
        End Function

        Private Function GroupNames(ByVal GroupID As Integer) As List(Of String)
            If GroupID >= 0 AndAlso GroupID < m_objDB.GroupsNames.Count AndAlso m_objDB.GroupsNames(GroupID) IsNot Nothing Then
                Return m_objDB.GroupsNames(GroupID)
            End If
            Return New List(Of String)
        End Function

#End Region

#Region "Groups"

        ''' <summary>
        ''' Input looks at the input groups only, Output at the output groups only, any other
        ''' value at both (outputs first).
        ''' </summary>
        Private Function GroupsOf(ByVal _TypeOfIO As TypeOfIO) As IEnumerable(Of GroupData)
            Select Case _TypeOfIO
                Case TypeOfIO.Input
                    Return m_listObjGroups.Where(Function(x) Not x.IsOutput)
                Case TypeOfIO.Output
                    Return m_listObjGroups.Where(Function(x) x.IsOutput)
                Case Else
                    Return m_listObjGroups
            End Select
        End Function

        Private Function FindGroup(ByVal GroupName As String, ByVal _TypeOfIO As TypeOfIO) As GroupData
            Return GroupsOf(_TypeOfIO).FirstOrDefault(Function(x) String.Equals(x.KeyName, GroupName, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function FindGroup(ByVal GroupID As Integer) As GroupData
            Return m_listObjGroups.FirstOrDefault(Function(x) x.GroupID = GroupID)
        End Function

        ''' <summary>
        ''' Whether a device of the group may sit on a card of that kind, by the group's device
        ''' type. CARD_KIND.ALL takes every group.
        ''' </summary>
        Private Function GroupFitsCard(ByVal Group As GroupData, ByVal CardKind As CARD_KIND) As Boolean
            If CardKind = CARD_KIND.ALL Then Return True
            If Group.IsOutput Then
                Select Case Group.OutputType
                    Case OutputDeviceTypeIs.IS_DEVICE
                        Return True
                    Case OutputDeviceTypeIs.IS_RELAY
                        Return CardKind = CARD_KIND.RELAY_CARD
                    Case OutputDeviceTypeIs.IS_ANALOG_OUT, OutputDeviceTypeIs.IS_ANALOG_OUT_OR_COMM
                        Return CardKind = CARD_KIND.ANALOG_OUT_CARD
                    Case OutputDeviceTypeIs.IS_RELAY_OR_ANALOG_OUT, OutputDeviceTypeIs.IS_RELAY_ANALOG_OUT_OR_COMM
                        Return CardKind = CARD_KIND.RELAY_CARD OrElse CardKind = CARD_KIND.ANALOG_OUT_CARD
                    Case Else
                        Return False
                End Select
            Else
                Select Case Group.InputType
                    Case InputDeviceTypeIs.IS_DIGITAL_IN
                        Return CardKind = CARD_KIND.DIGITAL_IN_CARD
                    Case InputDeviceTypeIs.IS_ANALOG_IN
                        Return CardKind = CARD_KIND.ANALOG_IN_CARD
                    Case InputDeviceTypeIs.IS_SCALE
                        Return CardKind = CARD_KIND.SCALE_CARD
                    Case Else
                        Return False
                End Select
            End If
        End Function

        ''' <summary>
        ''' The name in the language asked for; English when that one is missing or empty, then the
        ''' key name.
        ''' </summary>
        Private Function NameInLanguage(ByVal Names As List(Of String), ByVal KeyName As String, ByVal Language As Lang) As String
            If Language < Names.Count AndAlso Names(Language) <> "" Then Return Names(Language)
            If Lang.ENGLISH < Names.Count AndAlso Names(Lang.ENGLISH) <> "" Then Return Names(Lang.ENGLISH)
            Return KeyName
        End Function

        Public Function MaxDevicesInGroup(ByVal GroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.AllIO) As Short
            Dim objGroup As GroupData = FindGroup(GroupName, _TypeOfIO)
            If objGroup Is Nothing Then Return 0
            Return objGroup.MaxDevices
        End Function

        ''' <summary>
        ''' The group's ID, or -1 when no group has that name.
        ''' </summary>
        Public Function GetGroupID(ByVal GroupName As String, ByVal _TypeOfIO As TypeOfIO) As Short
            Dim objGroup As GroupData = FindGroup(GroupName, _TypeOfIO)
            If objGroup Is Nothing Then Return -1
            Return objGroup.GroupID
        End Function

        Public Function GroupNameForDisplay(ByVal GroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.AllIO) As String
            Dim objGroup As GroupData = FindGroup(GroupName, _TypeOfIO)
            If objGroup Is Nothing Then Return GroupName
            Return NameInLanguage(objGroup.Names, objGroup.KeyName, m_enumSelectedLanguage)
        End Function

        Public Function GroupNameForDisplay(ByVal GroupName As String, ByVal CardKind As CARD_KIND) As String
            Dim objGroup As GroupData = m_listObjGroups.FirstOrDefault(Function(x) String.Equals(x.KeyName, GroupName, StringComparison.OrdinalIgnoreCase) AndAlso GroupFitsCard(x, CardKind))
            If objGroup Is Nothing Then Return GroupNameForDisplay(GroupName)
            Return NameInLanguage(objGroup.Names, objGroup.KeyName, m_enumSelectedLanguage)
        End Function

        ''' <summary>
        ''' The display name of the device's group; for a device of a temperature-zone group, the
        ''' name of its zone.
        ''' </summary>
        Public Function GroupNameForDisplay(ByVal DeviceID As Long) As String
            Dim objID As DeviceID = ToStruct(DeviceID)
            Dim objGroup As GroupData = FindGroup(objID.GroupID)
            If objGroup Is Nothing Then Return ""
            If objGroup.IsOutput AndAlso objGroup.OutputType = OutputDeviceTypeIs.IS_TEMPERATURE_ZONE AndAlso objID.DeviceNumber >= 0 AndAlso objID.DeviceNumber < m_listObjZonesNames.Count Then
                Return NameInLanguage(m_listObjZonesNames(objID.DeviceNumber), objGroup.KeyName, m_enumSelectedLanguage)
            End If
            Return NameInLanguage(objGroup.Names, objGroup.KeyName, m_enumSelectedLanguage)
        End Function

        ''' <summary>
        ''' False for an ID whose group the controller does not define (a temperature zone).
        ''' </summary>
        Public Function IsGroupExist(ByVal DeviceID As Long) As Boolean
            Return FindGroup(ToStruct(DeviceID).GroupID) IsNot Nothing
        End Function

        ''' <summary>
        ''' The temperature-zone name of the ID's device number, in the language for display.
        ''' </summary>
        Public Function ZoneDisplayName(ByVal DeviceID As Long) As String
            Dim objID As DeviceID = ToStruct(DeviceID)
            If objID.DeviceNumber < 0 OrElse objID.DeviceNumber >= m_listObjZonesNames.Count Then Return ""
            Return NameInLanguage(m_listObjZonesNames(objID.DeviceNumber), "", m_enumSelectedLanguage)
        End Function

        Public Function GroupKeyName(ByVal DeviceID As Long) As String
            Dim objGroup As GroupData = FindGroup(ToStruct(DeviceID).GroupID)
            If objGroup Is Nothing Then Return ""
            Return objGroup.KeyName
        End Function

        ''' <summary>
        ''' Names of the groups whose devices may sit on that card kind, by group ID: in the
        ''' display language when ForDisplay, else in the language asked for.
        ''' </summary>
        Public Function GetGroupsNamesByCardKind(ByVal _TypeOfIO As TypeOfIO, ByVal Language As Lang, ByVal CardKind As CARD_KIND, Optional ByVal ForDisplay As Boolean = False) As List(Of String)
            If ForDisplay Then Language = m_enumSelectedLanguage
            Return (From x In GroupsOf(_TypeOfIO) Where GroupFitsCard(x, CardKind) Order By x.GroupID
                    Select NameInLanguage(x.Names, x.KeyName, Language)).ToList
        End Function

        ''' <summary>
        ''' The groups of that card kind for the device tables' helper, keyed by key name; the
        ''' numbers free to connect are those no device of the group uses.
        ''' </summary>
        Public Function GetGroupsDataForDisplayByCardKind(ByVal _TypeOfIO As TypeOfIO, ByVal CardKind As CARD_KIND) As Dictionary(Of String, GroupDataForDisplay)
            Dim Result As New Dictionary(Of String, GroupDataForDisplay)
            For Each objGroup As GroupData In GroupsOf(_TypeOfIO).Where(Function(x) GroupFitsCard(x, CardKind))
                If Result.ContainsKey(objGroup.KeyName) Then Continue For
                Dim objData As New GroupDataForDisplay
                objData.GroupKeyName = objGroup.KeyName
                objData.GroupID = CByte(objGroup.GroupID)
                objData.GroupLangaugeNames.AddRange(objGroup.Names)
                objData.GroupMaxDevices = objGroup.MaxDevices
                Dim listUsed As List(Of Short) = DevicesOf(objGroup).Select(Function(x) CShort(x.DeviceID.DeviceNumber + 1)).ToList
                For Number As Short = 1 To objGroup.MaxDevices
                    If Not listUsed.Contains(Number) Then objData.GroupAvialableNumbersForConnect.Add(Number)
                Next
                Result.Add(objGroup.KeyName, objData)
            Next
            Return Result
        End Function

#End Region

#Region "Devices"

        Private Shared Function ToStruct(ByVal DeviceID As Long) As DeviceID
            Dim objID As DeviceID
            objID.Addr = BitConverter.ToInt32(BitConverter.GetBytes(DeviceID), 0)
            Return objID
        End Function

        Private Function AllDevices(ByVal _TypeOfIO As TypeOfIO) As IEnumerable(Of DeviceConfigData)
            If m_objIOMap Is Nothing Then Return New List(Of DeviceConfigData)
            Select Case _TypeOfIO
                Case TypeOfIO.Input
                    Return m_objIOMap.InoutDevicesMap
                Case TypeOfIO.Output
                    Return m_objIOMap.OutputDevicesMap
                Case Else
                    Return m_objIOMap.OutputDevicesMap.Concat(m_objIOMap.InoutDevicesMap)
            End Select
        End Function

        ''' <summary>
        ''' The connected devices of the group, from the side of the IO map the group belongs to.
        ''' </summary>
        Private Function DevicesOf(ByVal Group As GroupData) As IEnumerable(Of DeviceConfigData)
            If Group Is Nothing Then Return New List(Of DeviceConfigData)
            Return AllDevices(If(Group.IsOutput, TypeOfIO.Output, TypeOfIO.Input)).Where(Function(x) x.DeviceID.GroupID = Group.GroupID)
        End Function

        ''' <summary>
        ''' The connected device with that group and number, whatever the IO type byte of the ID.
        ''' </summary>
        Private Function FindDevice(ByVal DeviceID As Long, ByRef Device As DeviceConfigData) As Boolean
            Dim objID As DeviceID = ToStruct(DeviceID)
            For Each objDevice As DeviceConfigData In AllDevices(TypeOfIO.AllIO)
                If objDevice.DeviceID.GroupID = objID.GroupID AndAlso objDevice.DeviceID.DeviceNumber = objID.DeviceNumber Then
                    Device = objDevice
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function DeviceNumber(ByVal DeviceID As Long) As Short
            Return ToStruct(DeviceID).DeviceNumber + 1
        End Function

        Public Function GroupIDByDeviceID(ByVal DeviceID As Long) As Short
            Return ToStruct(DeviceID).GroupID
        End Function

        Public Function GroupIOType(ByVal DeviceID As Long) As DeviceIOType
            Dim objDevice As DeviceConfigData
            If FindDevice(DeviceID, objDevice) Then Return objDevice.DeviceID.IOType
            Return ToStruct(DeviceID).IOType
        End Function

        Public Function GetDeviceCardType(ByVal DeviceID As Long) As CARD_KIND
            Dim objDevice As DeviceConfigData
            If FindDevice(DeviceID, objDevice) Then Return objDevice.CardKind
            Return CARD_KIND.NONE_CARD
        End Function

        ''' <summary>
        ''' The relay (absolute output channel) the device is connected to, 0 when it is not.
        ''' </summary>
        Public Function RelayNumberByDeviceID(ByVal DeviceID As Long) As Short
            Dim objDevice As DeviceConfigData
            If FindDevice(DeviceID, objDevice) Then Return objDevice.AbsChannel
            Return 0
        End Function

        Public Function IsDeviceConnected(ByVal DeviceID As Long) As Boolean
            Dim objDevice As DeviceConfigData
            Return FindDevice(DeviceID, objDevice)
        End Function

        Public Function IsDeviceConnected(ByVal GroupName As String, ByVal DeviceNumber As Short, ByVal _TypeOfIO As TypeOfIO) As Boolean
            Return DevicesOf(FindGroup(GroupName, _TypeOfIO)).Any(Function(x) x.DeviceID.DeviceNumber + 1 = DeviceNumber)
        End Function

        Public Function AtLeastOneDeviceInGroupIsConnected(ByVal GroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.AllIO, Optional ByVal CardKind As CARD_KIND = CARD_KIND.ALL) As Boolean
            Return DevicesOf(FindGroup(GroupName, _TypeOfIO)).Any(Function(x) CardKind = CARD_KIND.ALL OrElse x.CardKind = CardKind)
        End Function

        Public Function NumberOfDevicesConnectedInGroup(ByVal GroupName As String, ByVal _TypeOfIO As TypeOfIO) As Short
            Return DevicesOf(FindGroup(GroupName, _TypeOfIO)).Count
        End Function

        Public Function NumberOfDevicesConnectedInCardByGroup(ByVal GroupName As String, ByVal CardKind As CARD_KIND) As Short
            Return DevicesOf(FindGroup(GroupName, TypeOfIO.AllIO)).Count(Function(x) x.CardKind = CardKind)
        End Function

        ''' <summary>
        ''' The Index-th (0-based) of the group's connected device numbers in ascending order, 0
        ''' when there are not that many.
        ''' </summary>
        Public Function ConnectedDeviceNumber(ByVal GroupName As String, Optional ByVal Index As Integer = 0) As Short
            Dim listNumbers As List(Of Short) = GroupDevicesNumbers(GroupName, CARD_KIND.ALL, True)
            If Index < 0 OrElse Index >= listNumbers.Count Then Return 0
            Return listNumbers(Index)
        End Function

        ''' <summary>
        ''' The group's device numbers on that card kind, ascending: the connected ones, or with
        ''' ConnectedOnly False every number up to the group's maximum. ABS_FEED_CARD (the auger column of
        ''' Water And Feed, Ver24) is the relay card the augers sit on, as Silo/Auger Layout takes them.
        ''' </summary>
        Public Function GroupDevicesNumbers(ByVal GroupName As String, ByVal CardKind As CARD_KIND, Optional ByVal ConnectedOnly As Boolean = True) As List(Of Short)
            Dim objGroup As GroupData = FindGroup(GroupName, TypeOfIO.AllIO)
            If CardKind = CARD_KIND.ABS_FEED_CARD Then CardKind = CARD_KIND.RELAY_CARD
            If Not ConnectedOnly Then
                If objGroup Is Nothing Then Return New List(Of Short)
                Return Enumerable.Range(1, objGroup.MaxDevices).Select(Function(x) CShort(x)).ToList
            End If
            Return (From x In DevicesOf(objGroup) Where CardKind = CARD_KIND.ALL OrElse x.CardKind = CardKind
                    Select CShort(x.DeviceID.DeviceNumber + 1)).Distinct.OrderBy(Function(x) x).ToList
        End Function

        ''' <summary>
        ''' The IDs of the group's connected devices by device number, or with ConnectedOnly False
        ''' an ID for every number up to the group's maximum.
        ''' </summary>
        Public Function GroupDevicesIDs(ByVal GroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.AllIO, Optional ByVal ConnectedOnly As Boolean = True) As List(Of Integer)
            Dim objGroup As GroupData = FindGroup(GroupName, _TypeOfIO)
            If Not ConnectedOnly Then
                If objGroup Is Nothing Then Return New List(Of Integer)
                Return Enumerable.Range(1, objGroup.MaxDevices).Select(Function(x) GroupDeviceIDByDeviceNumber(GroupName, x, _TypeOfIO)).ToList
            End If
            Return DevicesOf(objGroup).OrderBy(Function(x) x.DeviceID.DeviceNumber).Select(Function(x) x.DeviceID.Addr).ToList
        End Function

        ''' <summary>
        ''' The ID of the group's device with that number: the connected device's ID, or built with
        ''' no IO type when it is not connected.
        ''' </summary>
        Public Function GroupDeviceIDByDeviceNumber(ByVal GroupName As String, ByVal DeviceNumber As Short, ByVal _TypeOfIO As TypeOfIO) As Integer
            Dim objGroup As GroupData = FindGroup(GroupName, _TypeOfIO)
            If objGroup Is Nothing Then Return NONE_DEVICE_ID
            For Each objDevice As DeviceConfigData In DevicesOf(objGroup)
                If objDevice.DeviceID.DeviceNumber + 1 = DeviceNumber Then Return objDevice.DeviceID.Addr
            Next
            Return ToDeviceID(GroupName, DeviceNumber, DeviceIOType.None)
        End Function

        ''' <summary>
        ''' Builds the ID of the group's device with that number and IO type.
        ''' </summary>
        Public Function ToDeviceID(ByVal GroupName As String, ByVal DeviceNumber As Short, ByVal IOType As DeviceIOType) As Integer
            Dim objGroup As GroupData = FindGroup(GroupName, TypeOfIO.AllIO)
            If objGroup Is Nothing Then Return NONE_DEVICE_ID
            Dim objID As DeviceID
            objID.GroupID = CByte(objGroup.GroupID)
            objID.DeviceNumber = DeviceNumber - 1
            objID.IOType = IOType
            Return objID.Addr
        End Function

        ''' <summary>
        ''' The ID of the device on that card kind and absolute channel, NONE_DEVICE_ID when there is
        ''' none.
        ''' </summary>
        Public Function GetDeviceIDByChannel(ByVal _TypeOfIO As TypeOfIO, ByVal CardKind As CARD_KIND, ByVal Channel As Integer) As Integer
            For Each objDevice As DeviceConfigData In AllDevices(_TypeOfIO)
                If objDevice.CardKind = CardKind AndAlso objDevice.AbsChannel = Channel Then Return objDevice.DeviceID.Addr
            Next
            Return NONE_DEVICE_ID
        End Function

        ''' <summary>
        ''' The group name, in that language, of the device on that card kind and absolute
        ''' channel; "" when there is none.
        ''' </summary>
        Public Function GetGroupsNamesByChannelNumber(ByVal _TypeOfIO As TypeOfIO, ByVal Language As Lang, ByVal CardKind As CARD_KIND, ByVal Channel As Integer) As String
            Dim DeviceID As Integer = GetDeviceIDByChannel(_TypeOfIO, CardKind, Channel)
            If DeviceID = NONE_DEVICE_ID Then Return ""
            Dim objGroup As GroupData = FindGroup(ToStruct(DeviceID).GroupID)
            If objGroup Is Nothing Then Return ""
            Return NameInLanguage(objGroup.Names, objGroup.KeyName, Language)
        End Function

        ''' <summary>
        ''' The number of output devices, as many as the controller's main screen reports.
        ''' </summary>
        Public Function TotalOutputDevicesConnectedForDisplay() As Short
            Return AllDevices(TypeOfIO.Output).Count
        End Function

        ''' <summary>
        ''' The number of input devices that are not on a card of that kind.
        ''' </summary>
        Public Function GetNumberOfDevicesWithoutCard(ByVal CardKind As CARD_KIND) As Short
            Return AllDevices(TypeOfIO.Input).Count(Function(x) x.CardKind <> CardKind)
        End Function

        ''' <summary>
        ''' The devices on emergency relay cards, keyed by their absolute channel.
        ''' </summary>
        Public Function EmergencyCardDevices() As Dictionary(Of Short, EmergencyDevicesData)
            Dim Result As New Dictionary(Of Short, EmergencyDevicesData)
            For Each objDevice As DeviceConfigData In AllDevices(TypeOfIO.Output)
                If objDevice.CardType <> RelayCardType.EMERGENCY AndAlso objDevice.CardKind <> CARD_KIND.EMERGENCY Then Continue For
                If Result.ContainsKey(objDevice.AbsChannel) Then Continue For
                Dim objData As New EmergencyDevicesData
                objData.SlotNumber = objDevice.CardSlotNumber
                objData.Channel = objDevice.AbsChannel
                objData.GroupKeyName = GroupKeyName(objDevice.DeviceID.Addr)
                objData.GroupNameForDisplay = GroupNameForDisplay(objDevice.DeviceID.Addr)
                objData.DeviceNumber = objDevice.DeviceID.DeviceNumber + 1
                Result.Add(objDevice.AbsChannel, objData)
            Next
            Return Result
        End Function

#End Region

    End Class

End Namespace
