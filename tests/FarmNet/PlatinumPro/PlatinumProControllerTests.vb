Imports System.IO
Imports Communication
Imports DalnoMex
Imports Xunit

''' <summary>
''' The Platinum Pro controller as clsSite creates it (cControl_PlatinumPro on the communication's
''' MessageAssembly), against the controller stand-in set to a Platinum Pro controller.
''' </summary>
<Collection("WinForms")>
Public Class PlatinumProControllerTests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const MEMORY_VERSION As Integer = 26

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "ppro_" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    Private m_frmMain As Form

    Public Sub New()
        modConsts.SettingFolder = m_strFolder & "Setting" & Path.DirectorySeparatorChar
        modConsts.LogsFolder = m_strFolder & "Logs" & Path.DirectorySeparatorChar
        Directory.CreateDirectory(modConsts.SettingFolder)
        ' The relay test layout as the user set it (frmRelayTestLayoutConfig): the high resolution.
        File.WriteAllText(modConsts.SettingFolder & "RelaysTestLayoutConfig.config",
            "<RelaysTestLayoutConfig><FormLayout><ResolutionDisplay>High</ResolutionDisplay></FormLayout></RelaysTestLayoutConfig>")
        FarmNet.modGlobals.config_set.initialize()
        FarmNet.modGlobals.EventManagerObj = m_objEventManager
        ' The main window the controller's forms and image lists come from (the program's g_frmMainForm).
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        m_frmMain = CType(Activator.CreateInstance(typeMainForm), Form)
        GetType(FarmNet.modGlobals).GetField("g_frmMainForm", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, m_frmMain)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="20" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="1A0400010600"/>
                    <Table Command="4" Size="12"/>
                    <Table Command="14" Size="22"/>
                    <Table Command="33" Size="10"/>
                    <Table Command="35" Size="5"/>
                    <Table Command="28" Size="44"/>
                    <Table Command="72" Size="1024"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        tables(4).Bytes = {1, 0, 0, 0, 2, 0, 0, 0, 3, 0, 0, 0}
        ' Two relay cards of 8 channels (a multi-relay and a normally closed one): first channel,
        ' kind, number, box, slot, channels, sub type, error.
        tables(14).Bytes = {1, 0, 0, 0, CARD_KIND.RELAY_CARD, 0, 1, 0, 8, RelayCardType.MULTI_RELAY, 0,
                            9, 0, 0, 0, CARD_KIND.RELAY_CARD, 1, 1, 1, 8, RelayCardType.NORMALY_CLOSE, 0}
        ' Output groups 3 (10 relays) and 4 (2 relays or analog outputs); input group 0 (6 analog inputs).
        tables(33).Bytes = {3, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, 4, 0, 2, 0, OutputDeviceTypeIs.IS_RELAY_OR_ANALOG_OUT}
        tables(35).Bytes = {0, 0, 6, 0, InputDeviceTypeIs.IS_ANALOG_IN}
        ' Devices 1 and 2 of group 3 on relays 8 and 9.
        Dim bytes As New List(Of Byte)
        For Each device As Byte In {0, 1}
            bytes.AddRange({3, device, 0, DeviceIOType.Relay})
            bytes.AddRange(BitConverter.GetBytes(CShort(8 + device)))
            bytes.AddRange(BitConverter.GetBytes(CShort(device)))
            bytes.AddRange(BitConverter.GetBytes(1S))
            bytes.AddRange(BitConverter.GetBytes(0S))
            bytes.AddRange({RelayCardType.NORMALY_OPEN, CARD_KIND.RELAY_CARD})
            bytes.AddRange(BitConverter.GetBytes(0.0F))
            bytes.AddRange(BitConverter.GetBytes(0.0F))
        Next
        tables(28).Bytes = bytes.ToArray()
    End Sub

    Private Function Controller(Optional memoryVersion As Integer = MEMORY_VERSION) As FarmNet.cControl_PlatinumPro
        Dim control As New FarmNet.cControl_PlatinumPro(m_objCommunication.MessageAssembly)
        control.ControlType = ControllerType.PLATINUM_PRO
        control.CtrlMemoryVersion = memoryVersion
        control.ControlNumber = CONTROLLER_ID
        control.InitTablePreferencesBasicData()
        Return control
    End Function

    ''' <summary>
    ''' clsSite's load: the signature, then the cards (system config), the device groups and the IO
    ''' map, each saved under its signature; a controller with the same signatures reads none again.
    ''' </summary>
    <Fact>
    Public Sub TheConfigurationDownloadIsSavedUnderTheSignatures()
        Dim control As FarmNet.cControl_PlatinumPro = Controller()
        Assert.True(control.StartConfigurationLoadProcess())
        Assert.True(control.GetControllerSignature())
        Assert.True(control.ControllerSignatureChanged)
        Assert.True(control.LoadControllerHardwareMap())
        Assert.True(control.LoadDevicesGroupDefinition())
        Assert.True(control.LoadIOMap())

        Dim configurator As ControllerConfiguration.clsControllerConfiguratorManager = control.TablesPreferencesInitiatorObj.Configurator
        Assert.Equal(16, configurator.TotalRelays)
        Assert.Equal(RelayCardType.NORMALY_CLOSE, configurator.RelayCardTypebyRelayNumber(12))
        Assert.Equal(2, CType(configurator.GetConfiguration(ConfigurationType.IOMap), IOMap).OutputDevicesMap.Count)

        ' The same signatures: the saved hardware map, groups and IO map are taken as they are.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(28).Bytes = New Byte(43) {}
        Dim second As FarmNet.cControl_PlatinumPro = Controller()
        Assert.True(second.GetControllerSignature())
        Assert.True(second.LoadDevicesGroupDefinition())
        Assert.False(second.LoadIOMap())
        Assert.Equal(16, CType(second.TablesPreferencesInitiatorObj.Configurator, ControllerConfiguration.clsControllerConfiguratorManager).TotalRelays)
    End Sub

    ''' <summary>
    ''' Below memory version 8 the inputs' map is a table of its own (27): when it does not answer,
    ''' the IO map is not kept under its signature, and the next load reads it again.
    ''' </summary>
    <Fact>
    Public Sub BelowMemoryVersion8AnInputsMapThatFailsIsReadAgain()
        ' The cards below memory version 8: kind, slot, channels, sub type.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(14).Bytes = {CARD_KIND.RELAY_CARD, 0, 8, RelayCardType.MULTI_RELAY, CARD_KIND.RELAY_CARD, 1, 8, RelayCardType.NORMALY_CLOSE}
        ' Its devices (17 bytes): device ID, channel, slot, card number, card type, normally closed, card kind, minimum volt.
        Dim bytes As New List(Of Byte)
        For Each device As Byte In {0, 1}
            bytes.AddRange({3, device, 0, DeviceIOType.Relay})
            bytes.AddRange(BitConverter.GetBytes(CShort(8 + device)))
            bytes.AddRange(BitConverter.GetBytes(CShort(device)))
            bytes.AddRange(BitConverter.GetBytes(1S))
            bytes.AddRange({RelayCardType.NORMALY_OPEN, 0, CARD_KIND.RELAY_CARD})
            bytes.AddRange(BitConverter.GetBytes(0.0F))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(28).Bytes = bytes.ToArray()
        Dim control As FarmNet.cControl_PlatinumPro = Controller(7)
        Assert.True(control.GetControllerSignature())
        Assert.True(control.LoadControllerHardwareMap())
        Assert.True(control.LoadDevicesGroupDefinition())
        Assert.False(control.LoadIOMap())
        ' Once it answers (two inputs of 6 bytes: device ID, channel), the next load reads the map.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(27) = New ControllerStandIn.Table With {.Command = 27, .Bytes = New Byte(11) {}}
        Assert.True(control.LoadIOMap())
    End Sub

    ''' <summary>
    ''' The version table (memory version 26, controller type 4, firmware 6.01) makes the pinged
    ''' Platinum Pro (type 20) the 1104 type with the device's memory version; a Platinum 2.23
    ''' keeps its type and the default memory version.
    ''' </summary>
    <Fact>
    Public Sub TheVersionGivesThePlatinumProItsTypeAndMemoryVersion()
        Dim control As New FarmNet.cControl_PlatinumPro(m_objCommunication.MessageAssembly)
        control.ControlType = ControllerType.HighLayerPlatinum
        control.ControlNumber = CONTROLLER_ID
        Assert.True(control.SetControllerVersion())
        Assert.Equal(ControllerType.PLATINUM_PLUS_PRO_PRECISION, control.ControlType)
        Assert.Equal(MEMORY_VERSION, control.CtrlMemoryVersion)

        Dim classic As New FarmNet.cControl2_23(m_objCommunication.MessageAssembly)
        classic.ControlType = ControllerType.Classic_Platinum_23
        classic.ControlNumber = CONTROLLER_ID
        Assert.True(classic.SetControllerVersion())
        Assert.Equal(ControllerType.Classic_Platinum_23, classic.ControlType)
        Assert.Equal(-1, classic.CtrlMemoryVersion)
    End Sub

    Private Function DownloadedController() As FarmNet.cControl_PlatinumPro
        Dim control As FarmNet.cControl_PlatinumPro = Controller()
        Assert.True(control.GetControllerSignature())
        Assert.True(control.LoadControllerHardwareMap())
        Assert.True(control.LoadDevicesGroupDefinition())
        Assert.True(control.LoadIOMap())
        Return control
    End Function

    ''' <summary>
    ''' Test / Switches And Relays: the relay test window lays out one container a relay of the
    ''' installed relay cards, and the relays table read from the controller fills them.
    ''' </summary>
    <Fact>
    Public Sub TheRelayTestShowsEachRelayOfTheCardsWithTheControllersValues()
        Dim control As FarmNet.cControl_PlatinumPro = DownloadedController()
        FarmNet.modGlobals.ApplicationTimersClassObj = New FarmNet.clsTimers
        ' Another family's relay test was open before (the 2.82's).
        FarmNet.modGlobals.g_objRelaysTest = New Belrirel.RelaysTest

        control.LoadRelayTest(False, False)

        Dim relays As Object = FarmNet.modGlobals.g_objRelaysTest
        Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.GetType.Name = "frmRelaysLayout")
        If frm Is Nothing Then frm = CType(GetType(FarmNet.cController).GetField("m_frmRelaysTestLayout", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(control), Form)
        Dim panel As Control = frm.Controls("House_7_RelayTestPanel")
        ' The house's own relay test, and the relays of both cards (the multi-relay and the normally
        ' closed one).
        Assert.IsType(Of PlatinumPro.RelaysTest)(relays)
        Assert.Equal(16, panel.Controls.Cast(Of Control).Count(Function(c) c.Name.StartsWith("RelayContainer")))

        ' Relay 3 draws 2.5 A (its record's current value, after the device ID).
        Dim intRecordSize As Integer = CInt(relays.TableSize) \ 16
        Dim bytes(1023) As Byte
        BitConverter.GetBytes(2.5F).CopyTo(bytes, 2 * intRecordSize + 4)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(72).Bytes = bytes
        Assert.True(relays.ReadData(CONTROLLER_ID, 0US))
        relays.CopyData(DataDirection.FromDevice)
        control.UpdateRelays()
        Dim labels = panel.Controls("RelayContainer3").Controls.Cast(Of Control).Select(Function(c) c.Text)
        Assert.Contains(2.5F.ToString, labels)
        frm.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        m_frmMain.Dispose()
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch
        End Try
    End Sub
End Class
