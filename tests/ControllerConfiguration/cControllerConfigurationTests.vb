' Tests clsControllerConfiguratorManager and cDevicesGroupsManager against files in a temp folder
' that is unique to each test instance. Card, Device, CardsMap and IOMap build a fixed layout of
' two relay cards (channels 1–8 and 9–16), an analog input card, and four devices, which the tests
' load and then query. One test follows the signature cycle: UpdateConfiguration, then
' SaveSignature for each type, then a new manager with the same or changed signatures. The others
' ask card, channel and device-group questions of the loaded data, and check that the group
' definition is read back from its file.
Imports System.IO
Imports ControllerConfiguration
Imports DalnoMex
Imports DevicesGroupsManager
Imports Xunit

Public Class cControllerConfigurationTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test saves into an empty folder.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "CfgTests_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly m_objHouse As New ControllerInfo(ControllerType.PLATINUM_PRO, 3, 20, 1, 1, 20)

    ''' <summary>
    ''' Deletes only if the folder exists, because tests that save nothing may never create it.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(m_strFolder) Then Directory.Delete(m_strFolder, True)
    End Sub

    ''' <summary>
    ''' The signatures are given in hardware, program, IO map order, matching SignatureType System,
    ''' Program and DeviceMap, as the CheckAndUpdateAllSignatures test shows.
    ''' </summary>
    Private Function Manager(ParamArray Signatures As String()) As clsControllerConfiguratorManager
        Return New clsControllerConfiguratorManager(m_strFolder, "Farm1", m_objHouse, New List(Of String)(Signatures))
    End Function

    ''' <summary>
    ''' CardAttribute is declared without New and its fields are set directly, which works only
    ''' because it is a value type.
    ''' </summary>
    Private Shared Function Card(Kind As CARD_KIND, Slot As Byte, FirstChannel As Integer, Channels As Byte, Optional SubType As RelayCardType = RelayCardType.NOT_AVIALBLE) As CardAttribute
        Dim objCard As CardAttribute
        objCard.CardKind = Kind
        objCard.CardSlotNumber = Slot
        objCard.CardEnumNum = Slot
        objCard.CardBox = 1
        objCard.CardFirstAbsChannel = FirstChannel
        objCard.CardTotalChannels = Channels
        objCard.CardSubType = SubType
        Return objCard
    End Function

    ''' <summary>
    ''' Number is 1-based and stored 0-based, so Device(1, 3, ...) keeps DeviceNumber 2.
    ''' </summary>
    Private Shared Function Device(GroupID As Byte, Number As Short, IOType As DeviceIOType, Kind As CARD_KIND, Channel As Short, Optional NormalyClose As Byte = 0) As DeviceConfigData
        Dim objDevice As DeviceConfigData
        objDevice.DeviceID.GroupID = GroupID
        objDevice.DeviceID.DeviceNumber = Number - 1
        objDevice.DeviceID.IOType = IOType
        objDevice.CardKind = Kind
        objDevice.AbsChannel = Channel
        objDevice.NormalyClose = NormalyClose
        Return objDevice
    End Function

    ''' <summary>Two relay cards of 8 (the second normally closed) and one analog input card of 4.</summary>
    Private Shared Function CardsMap() As CardsConfigData
        Dim objCards As New CardsConfigData
        ' Channels 1–8 on slot 0 and channels 9–16 on slot 1, giving TotalRelays 16.
        objCards.Add(Card(CARD_KIND.RELAY_CARD, 0, 1, 8, RelayCardType.NORMALY_OPEN))
        objCards.Add(Card(CARD_KIND.RELAY_CARD, 1, 9, 8, RelayCardType.NORMALY_CLOSE))
        objCards.Add(Card(CARD_KIND.ANALOG_IN_CARD, 2, 1, 4))
        Return objCards
    End Function

    Private Shared Function IOMap() As IOMap
        Dim objMap As New IOMap
        objMap.OutputDevicesMap.Add(Device(1, 1, DeviceIOType.Relay, CARD_KIND.RELAY_CARD, 3))
        ' TunnelFan device 3 on relay channel 10, normally closed; DeviceSpecailDataValue reads
        ' the 1 back for channel 10.
        objMap.OutputDevicesMap.Add(Device(1, 3, DeviceIOType.Relay, CARD_KIND.RELAY_CARD, 10, 1))
        objMap.OutputDevicesMap.Add(Device(2, 1, DeviceIOType.AnalogOutput, CARD_KIND.ANALOG_OUT_CARD, 1))
        ' Input devices go into InoutDevicesMap, apart from the output map.
        objMap.InoutDevicesMap.Add(Device(0, 2, DeviceIOType.AnalogInput, CARD_KIND.ANALOG_IN_CARD, 2))
        Return objMap
    End Function

    <Fact>
    Public Sub SavesTheConfigurationUnderItsSignatureAndLoadsItBack()
        Dim objFirst As clsControllerConfiguratorManager = Manager("HW1", "PRG1", "IO1")
        ' The folder is empty, so every signature reads as changed.
        Assert.True(objFirst.SignatureHasChanged(SignatureType.System))
        Assert.True(objFirst.SignatureHasChanged())

        ' As cControl_PlatinumPro loads it: read from the controller, update, then save the signature.
        objFirst.UpdateConfiguration(ConfigurationType.Hardware, CardsMap())
        ' Each configuration is updated before its signature is saved, so a new manager with the
        ' same signature finds it.
        objFirst.SaveSignature(SignatureType.System)
        objFirst.UpdateConfiguration(ConfigurationType.IOMap, IOMap())
        objFirst.SaveSignature(SignatureType.DeviceMap)
        Dim objProgram As New cProgramConfigData(Memory_Version.MEMORY_VERSION_20)
        objProgram.FirstTunnelLevel = 7
        objProgram.CurvePoint = CurvePoint.CURVEPOINT_2
        objFirst.UpdateConfiguration(ConfigurationType.Program, objProgram)
        objFirst.SaveSignature(SignatureType.Program)
        Assert.False(objFirst.SignatureHasChanged())

        ' The same signatures find what was saved; nothing needs to be read again.
        Dim objSecond As clsControllerConfiguratorManager = Manager("HW1", "PRG1", "IO1")
        Assert.False(objSecond.SignatureHasChanged())
        Assert.Equal(16, objSecond.TotalRelays)
        ' OutputDevicesMap(1) is the second device added, built with number 3 and stored as 2.
        Assert.Equal(2, CType(objSecond.GetConfiguration(ConfigurationType.IOMap), IOMap).OutputDevicesMap(1).DeviceID.DeviceNumber)
        Assert.Equal(CByte(7), CType(objSecond.GetConfiguration(ConfigurationType.Program), cProgramConfigData).FirstTunnelLevel)

        ' A changed IO map signature is seen as changed, and only that one.
        Dim objThird As clsControllerConfiguratorManager = Manager("HW1", "PRG1", "IO2")
        Assert.True(objThird.SignatureHasChanged(SignatureType.DeviceMap))
        Assert.False(objThird.SignatureHasChanged(SignatureType.System))
        ' Only the IO map's signature differs, and its saved map is not loaded for it.
        Assert.Empty(CType(objThird.GetConfiguration(ConfigurationType.IOMap), IOMap).OutputDevicesMap)
    End Sub

    <Fact>
    Public Sub ReportsTheChangedSignaturesWhenTheControllerSendsNewOnes()
        Dim objManager As clsControllerConfiguratorManager = Manager("HW1", "PRG1", "IO1")
        ' Signatures are saved without any configuration; only the signature comparison is tested.
        objManager.SaveSignature(SignatureType.System)
        objManager.SaveSignature(SignatureType.Program)
        objManager.SaveSignature(SignatureType.DeviceMap)

        Dim strInfo As String = ""
        ' strInfo is filled in with the names of the signatures that differ.
        objManager.CheckAndUpdateAllSignatures(New List(Of String) From {"HW2", "PRG1", "IO2"}, strInfo)

        Assert.Equal("[HRADWARE] AND [IO MAP]", strInfo)
        Assert.True(objManager.SignatureHasChanged(SignatureType.System))
        Assert.False(objManager.SignatureHasChanged(SignatureType.Program))
        ' The stored signature becomes HW2, yet System still reports as changed.
        Assert.Equal("HW2", objManager(SignatureType.System))
    End Sub

    <Fact>
    Public Sub AnswersCardAndIOMapQuestions()
        Dim objManager As clsControllerConfiguratorManager = Manager("HW1", "PRG1", "IO1")
        objManager.UpdateConfiguration(ConfigurationType.Hardware, CardsMap())
        Dim objMap As IOMap = IOMap()
        ' A second LightDimmer device on analog output channel 2, used only in this test.
        objMap.OutputDevicesMap.Add(Device(2, 2, DeviceIOType.AnalogOutput, CARD_KIND.ANALOG_OUT_CARD, 2))
        objManager.UpdateConfiguration(ConfigurationType.IOMap, objMap)

        Assert.True(objManager.CardExist(CARD_KIND.RELAY_CARD))
        Assert.False(objManager.CardExist(CARD_KIND.SCALE_CARD))
        Assert.Equal(2, objManager.TotalCards(CARD_KIND.RELAY_CARD))
        Assert.Equal(4, objManager.TotalAnalogInChannels)
        ' Channel 12 sits on the second relay card (first channel 9).
        Assert.Equal(1, objManager.CardEnumNumberByChannel(CARD_KIND.RELAY_CARD, 12))
        Assert.Equal(9, objManager.CardFirstAbsChannel(CARD_KIND.RELAY_CARD, 12))
        Assert.Equal(2, objManager.CardSlotNumber(CARD_KIND.RELAY_CARD, 12))
        ' Channel 12 on a card starting at 9 is actual channel 12 - 9 + 1 = 4.
        Assert.Equal(4, objManager.ActualChannelNumber(CARD_KIND.RELAY_CARD, 12))
        Assert.Equal(RelayCardType.NORMALY_CLOSE, objManager.RelayCardTypebyRelayNumber(12))
        Assert.Equal(1, objManager.TotalNormalyCloseRelaysCard)
        Assert.True(objManager.IsRelayActualyConnected(16))
        Assert.False(objManager.IsRelayActualyConnected(17))
        Assert.Equal(17, objManager.LastExistChannelNumber(CARD_KIND.RELAY_CARD))
        ' No analog output card is configured: the IO map's devices give the channels, 1 to 2.
        Assert.Equal(1, objManager.FirstExistChannelNumber(CARD_KIND.ANALOG_OUT_CARD))
        Assert.Equal(2, objManager.LastExistChannelNumber(CARD_KIND.ANALOG_OUT_CARD))
        ' RelayLayout asks under the RelayNC name.
        Assert.Equal(CByte(1), objManager.DeviceSpecailDataValue(10, clsControllerConfiguratorManager.DeviceSpecailData.RelayNC))
        Assert.Equal(CByte(0), objManager.DeviceSpecailDataValue(3, clsControllerConfiguratorManager.DeviceSpecailData.RelayNC))
    End Sub

    ''' <summary>Groups 0 (Temperature, analog in), 1 (TunnelFan, relay) and 2 (LightDimmer, analog out).</summary>
    Private Function GroupsManager() As cDevicesGroupsManager
        Dim objGroups As New DevicesGroup
        ' TunnelFan accepts only relays; LightDimmer accepts relays or analog outputs.
        objGroups.OutputDevicesGroupMap.Add(New DeviceGroupDefinition With {.GroupID = 1, .MaxDevicesForGroup = 10, .DeviceTypeForOutputIs = OutputDeviceTypeIs.IS_RELAY})
        objGroups.OutputDevicesGroupMap.Add(New DeviceGroupDefinition With {.GroupID = 2, .MaxDevicesForGroup = 4, .DeviceTypeForOutputIs = OutputDeviceTypeIs.IS_RELAY_OR_ANALOG_OUT})
        objGroups.InoutDevicesGroupMap.Add(New DeviceGroupDefinition With {.GroupID = 0, .MaxDevicesForGroup = 6, .DeviceTypeForInputIs = InputDeviceTypeIs.IS_ANALOG_IN})
        ' Each entry holds a key, an English name and a Spanish name; TunnelFan's Spanish name is
        ' empty.
        Dim listNames As New List(Of List(Of String)) From {
            New List(Of String) From {"DeviceGroup_Temperature", "Temperature", "Temperatura"},
            New List(Of String) From {"DeviceGroup_TunnelFan", "Tunnel Fan", ""},
            New List(Of String) From {"DeviceGroup_LightDimmer", "Light Dimmer", "Regulador"}}

        Dim objManager As New cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        ' The definitions are loaded before LoadIOMap, which places the IO map's devices into
        ' these groups.
        objManager.LoadDevicesGroupsDefinition(objGroups, listNames)
        objManager.LoadIOMap(IOMap())
        Return objManager
    End Function

    <Fact>
    Public Sub AnswersDeviceGroupQuestions()
        Dim objManager As cDevicesGroupsManager = GroupsManager()

        Assert.Equal(10, objManager.MaxDevicesInGroup("TunnelFan"))
        ' TunnelFan has only an output definition, so its input maximum is 0.
        Assert.Equal(0, objManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Input))
        Assert.Equal(6, objManager.MaxDevicesInGroup("Temperature", TypeOfIO.Input))
        Assert.Equal(2, objManager.NumberOfDevicesConnectedInGroup("TunnelFan", TypeOfIO.Output))
        Assert.True(objManager.IsDeviceConnected("TunnelFan", 3, TypeOfIO.Output))
        Assert.False(objManager.IsDeviceConnected("TunnelFan", 2, TypeOfIO.Output))
        Assert.True(objManager.AtLeastOneDeviceInGroupIsConnected("LightDimmer", TypeOfIO.Output, CARD_KIND.ANALOG_OUTPUT_CARD))
        Assert.False(objManager.AtLeastOneDeviceInGroupIsConnected("LightDimmer", TypeOfIO.Output, CARD_KIND.RELAY_CARD))
        Assert.Equal({1S, 3S}, objManager.GroupDevicesNumbers("TunnelFan", CARD_KIND.RELAY_CARD, True))
        ' The connected TunnelFan numbers are {1, 3}, and index 1 gives 3.
        Assert.Equal(3, objManager.ConnectedDeviceNumber("TunnelFan", 1))

        ' An ID carries group, 0-based number and IO type; the tables read them back.
        Dim intID As Integer = objManager.ToDeviceID("TunnelFan", 3, DeviceIOType.Relay)
        Assert.Equal(objManager.GroupDevicesIDs("TunnelFan", TypeOfIO.Output, True)(1), intID)
        Assert.Equal(3, objManager.DeviceNumber(intID))
        Assert.Equal("TunnelFan", objManager.GroupKeyName(CUInt(intID)))
        Assert.Equal(CARD_KIND.RELAY_CARD, objManager.GetDeviceCardType(intID))
        ' TunnelFan device 3 sits on relay channel 10.
        Assert.Equal(10, objManager.RelayNumberByDeviceID(intID))
        ' Nothing is mapped to relay channel 4.
        Assert.Equal(objManager.NONE_DEVICE_ID, objManager.GetDeviceIDByChannel(TypeOfIO.Output, CARD_KIND.RELAY_CARD, 4))

        ' Display names follow the selected language, falling back to English.
        objManager.SelectedLanguageForDisplay = Lang.SPANISH
        Assert.Equal("Temperatura", objManager.GroupNameForDisplay(objManager.GetDeviceIDByChannel(TypeOfIO.Input, CARD_KIND.ANALOG_IN_CARD, 2)))
        ' TunnelFan's Spanish name is empty, so the English one is shown.
        Assert.Equal("Tunnel Fan", objManager.GroupNameForDisplay("TunnelFan", TypeOfIO.Output))
        ' Lang.ENGLISH is passed explicitly, so the Spanish selection above does not apply; both
        ' relay-capable groups are listed.
        Assert.Equal({"Tunnel Fan", "Light Dimmer"}, objManager.GetGroupsNamesByCardKind(TypeOfIO.Output, Lang.ENGLISH, CARD_KIND.RELAY_CARD))
        ' LightDimmer allows 4 devices and device 1 is connected, leaving 2, 3 and 4.
        Assert.Equal({2S, 3S, 4S}, objManager.GetGroupsDataForDisplayByCardKind(TypeOfIO.Output, CARD_KIND.ANALOG_OUT_CARD)("LightDimmer").GroupAvialableNumbersForConnect)
    End Sub

    <Fact>
    Public Sub KeepsTheGroupsDefinitionInItsDBFile()
        Dim objFirst As cDevicesGroupsManager = GroupsManager()
        ' Loading the definition in GroupsManager wrote the DB file.
        Assert.True(objFirst.NewDBFileExist)

        ' A new manager on the same folder reads the definition from the file without being loaded
        ' again.
        Dim objSecond As New cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        Assert.Equal(4, objSecond.MaxDevicesInGroup("LightDimmer", TypeOfIO.Output))
        Assert.Equal("Light Dimmer", objSecond.GroupNameForDisplay("LightDimmer"))
        ' A folder that was never loaded has no DB file.
        Assert.False(New cDevicesGroupsManager(Path.Combine(m_strFolder, "Other")).NewDBFileExist)
    End Sub

End Class
