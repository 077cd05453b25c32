' Runs the Smart tables against a ControllerStandIn.StandIn server on the loopback address. Each
' table test writes the bytes of one table command into the server. The table then reads them
' through the CommunicationManager's MessageAssembly, and the test checks what reaches the shared
' clsDeviceManager, the grid, or the bytes sent back. xUnit builds a new instance for every test,
' so the constructor gives each test its own temporary folder, server and connection, and Dispose
' tears them down. The helpers build byte blocks and device managers, and OpenSettings and
' ShowInGrid chain reading, parsing and grid display in the order the tables use. The two
' RelayOptionManager tests need no table traffic.
Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports DeviceManager
Imports SolnoLio
Imports Smart
Imports Xunit

''' <summary>
''' The Smart preferences that cControl_Smart hands to each table (its
''' SmartTablesPreferencesInitiatorObj), for the tables under test.
''' </summary>
Public Class SmartTestPreferences
    Inherits TablesPreferencesInitiator
    Public SmartType, SmartTypeOriginal As DalnoMex.SmartType
    Public SmartCurve As enumSmartCurve
    ''' <summary>
    ''' Maps each Smart type to its relay count; the Settings and System tests fill it with the same
    ''' four entries, giving SmartCool 4 relays.
    ''' </summary>
    Public NOFRelayForType As SortedList(Of DalnoMex.SmartType, Short)
    Public IsTriac As Boolean
    Public AllowNatural As YES_NO
    ''' <summary>
    ''' Gives every instance a fresh events manager and an English language collection, so a table
    ''' initialized from it needs no further setup; controller is the MessageAssembly each test
    ''' passes in.
    ''' </summary>
    Public Sub New(controller As Object)
        MyBase.New(controller)
        EventManager = New clsEventsManager()
        LangCollection = New LanguageCollection(Lang.ENGLISH)
    End Sub
End Class

''' <summary>
''' The Smart tables talk to the controller stand-in through CommunicationManager's
''' MessageAssembly, as cControl_Smart hands it to them.
''' </summary>
Public Class SmartTests
    Implements IDisposable

    ''' <summary>
    ''' Must equal the Controller ID="5" declared to the server; every read, every send and every
    ''' TableBytes lookup uses it.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 5
    ''' <summary>
    ''' Commands of the main screen, Settings and System blocks; each matches a Table Command in the
    ''' server's XML, and its Size must agree with the TableSize given to the table (153, 432 and
    ''' 70).
    ''' </summary>
    Private Const MAIN_SCREEN As Integer = 11
    Private Const SETTINGS As Integer = 26
    Private Const SYSTEM_TABLE As Integer = 27

    ''' <summary>
    ''' The GUID makes the folder unique to this test instance, so tests never share communication
    ''' files.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "smart_" & Guid.NewGuid().ToString("N"))
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Port 0 lets the operating system choose a free port; the server's actual Port is read
        ' back for Connect below.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="5" Type="2" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="11" Size="153"/>
                    <Table Command="26" Size="432"/>
                    <Table Command="27" Size="70"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        Dim eErrorCode As CommunicationErrorCodes
        ' Both lambdas are empty result callbacks, and the folder is passed with a trailing
        ' separator.
        m_objCommunication = New CommunicationManager(Protocols.VelvonoNetProtocol, TransportersType.Internet, 3000,
            Sub(Result) Return, Nothing, Sub(Result) Return, New clsEventsManager(), m_strFolder & Path.DirectorySeparatorChar,
            "", "", "", eErrorCode, Nothing, 255, 90000, "COM1", 9600, Handshake.None, "", 1024, "", "", "")
        m_objCommunication.Connect(90000, "COM1", 9600, Handshake.None, "", "", 1024, "", "", "127.0.0.1", "", m_objStandIn.Port)
    End Sub

    ''' <summary>
    ''' Disconnects before stopping the server and only then removes the folder; a failed delete is
    ''' swallowed so cleanup never fails a test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads or replaces the whole byte array the server holds for one command of this controller;
    ''' tests set it before a read and blank it before a send, so the comparison afterwards shows
    ''' exactly what was transmitted.
    ''' </summary>
    Private Property TableBytes(command As Integer) As Byte()
        Get
            Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
        End Get
        Set(value As Byte())
            m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes = value
        End Set
    End Property

    ''' <summary>
    ''' A device manager as cControl_Smart builds it from ReceiveOnce: every DevicesGroups value, with
    ''' the given number of relay devices (0 leaves the group out).
    ''' </summary>
    Private Shared Function Devices(ParamArray counts As Integer()) As clsDeviceManager
        ' The "OFF" text is what a group with devices but none active later reports, as the main
        ' screen test shows for lights.
        Dim manager As New clsDeviceManager(4, "OFF", "ON")
        ' Enum.GetValues returns the groups sorted by value, so counts are positional: counts(i)
        ' is the device count of the i-th group value.
        Dim groups As New List(Of Byte)(System.Enum.GetValues(GetType(DevicesGroups)))
        Dim totals As New List(Of Integer)
        Dim types As New List(Of enumIOType)
        For i As Integer = 0 To groups.Count - 1
            ' Groups past the end of counts get 0 devices; OpenSettings's Devices(0, 0, 0, 0, 0,
            ' 0, 0, 0, 0, 1, 0, 0) gives one device only to the tenth group value, the cooling
            ' group by its comment.
            totals.Add(If(i < counts.Length, counts(i), 0))
            types.Add(enumIOType.Relay)
        Next
        manager.CreateDevicesDB(groups, totals, types)
        Return manager
    End Function

    ''' <summary>
    ''' Packs group, device number and the relay IO type into the Integer address the tables and
    ''' device manager exchange; numbers here start at 0, while relay choice labels start at 1
    ''' (curtain "1" is device 0).
    ''' </summary>
    Private Shared Function RelayDevice(group As DevicesGroups, number As Short) As Integer
        Return New DeviceID With {.GroupID = group, .DeviceNumber = number, .IOType = CType(enumIOType.Relay, DeviceIOType)}.Addr
    End Function

    ''' <summary>
    ''' The main screen block: alarms, ten relays (device, state, status), then the readings.
    ''' </summary>
    Private Shared Function MainScreenBytes(relays As Integer(), states As Short()) As Byte()
        ' Starts with 12 zero alarm bytes; each of the 10 relays then takes 8 bytes (Integer
        ' address, Short state, Short status 0), so relays and states need at least 10 entries;
        ' BitConverter writes in host byte order, which matches BigEndian="false" on a
        ' little-endian machine.
        Dim bytes As New List(Of Byte)(New Byte(11) {})
        For i As Integer = 0 To 9
            bytes.AddRange(BitConverter.GetBytes(relays(i)))
            bytes.AddRange(BitConverter.GetBytes(states(i)))
            bytes.AddRange(BitConverter.GetBytes(0S))
        Next
        ' The 61 zero reading bytes bring the block to 12 + 80 + 61 = 153, the size declared for
        ' command 11.
        bytes.AddRange(New Byte(60) {})
        Return bytes.ToArray()
    End Function

    <Fact>
    Public Sub MainScreenReadCountsTheActiveRelaysOfEachGroup()
        ' MV fans 2, on/off fans 8, lights 5; no cooling.
        Dim manager As DeviceManager.clsDeviceManager = Devices(0, 1, 1, 2, 8, 2, 2, 5, 1, 0, 3, 0)
        ' Relay slots without a device carry NOT_EXIST_IO as their address.
        Dim none As Integer = mdlDefinition.NOT_EXIST_IO
        ' Slots 1 to 5 hold MV fans 0 and 1, on/off fans 2 and 3, and light 0; with states {1, 0,
        ' 1, 1, 0} one MV fan, both on/off fans and no light are active.
        Dim relays As Integer() = {RelayDevice(DevicesGroups.MV_FAN, 0), RelayDevice(DevicesGroups.MV_FAN, 1),
                                   RelayDevice(DevicesGroups.ON_OFF_FAN, 2), RelayDevice(DevicesGroups.ON_OFF_FAN, 3),
                                   RelayDevice(DevicesGroups.LIGHT, 0), none, none, none, none, none}
        TableBytes(MAIN_SCREEN) = MainScreenBytes(relays, {1S, 0S, 1S, 1S, 0S, 0S, 0S, 0S, 0S, 0S})
        ' The preferences carry the test's MessageAssembly, so the screen's reads go through the
        ' connection opened in the constructor.
        Dim prefs As New SmartTestPreferences(m_objCommunication.MessageAssembly)
        prefs.DeviceManager = manager
        ' Must equal the Size of command 11 on the server.
        prefs.TableSize = 153
        Dim screen As New MainScreen()
        screen.InitializeTable(prefs)

        ' Reading and parsing are separate steps: ReadData fetches the block, and CopyData moves
        ' it into the screen and its device manager.
        Assert.True(screen.ReadData(CONTROLLER_ID, 0US))
        screen.CopyData(DataDirection.READ_DATA_TO_OBJECT)

        ' The screen keeps the preferences' manager itself, so the counts asked of manager reflect
        ' what the screen parsed.
        Assert.Same(manager, screen.DeviceManager)
        Assert.Equal("1", manager.NumberOFActiveDevicesString(DevicesGroups.MV_FAN))
        Assert.Equal("2", manager.NumberOFActiveDevicesString(DevicesGroups.ON_OFF_FAN))
        ' Lights have devices but none active, so they report the manager's off text; cooling has
        ' no devices at all and reports "- - -".
        Assert.Equal("OFF", manager.NumberOFActiveDevicesString(DevicesGroups.LIGHT))
        Assert.Equal("- - -", manager.NumberOFActiveDevicesString(DevicesGroups.COOL))
        ' Block slot index 2 is IO number 3, so IO numbers count from 1.
        Assert.Equal(3, manager.GetIONumberByDeviceID(relays(2)))

        ' Relay 3 now reports no device: its fan leaves the relay and no longer counts.
        relays(2) = none
        ' The same screen object reads again with unchanged states, so the on/off count falling
        ' from 2 to 1 comes only from the missing address.
        TableBytes(MAIN_SCREEN) = MainScreenBytes(relays, {1S, 0S, 1S, 1S, 0S, 0S, 0S, 0S, 0S, 0S})
        Assert.True(screen.ReadData(CONTROLLER_ID, 0US))
        screen.CopyData(DataDirection.READ_DATA_TO_OBJECT)
        Assert.Equal("1", manager.NumberOFActiveDevicesString(DevicesGroups.ON_OFF_FAN))
        Assert.Equal(-1, manager.GetIONumberByDeviceID(RelayDevice(DevicesGroups.ON_OFF_FAN, 2)))
    End Sub

    <Fact>
    Public Sub RelayChoicesMapToTheirDevicesAndPairedChoicesTakeTheNextRelay()
        ' As SystemParameters registers relay 4 of a Smart4G5 and saves the chosen option.
        Dim manager As DeviceManager.clsDeviceManager = Devices(0, 1, 1, 2, 8, 2, 2, 5, 1, 0, 3, 0)
        ' Key 0 names the empty choice that heads every option list; the other keys are group
        ' values.
        Dim names As New Dictionary(Of Byte, String) From {{0, "None"}, {DevicesGroups.ON_OFF_FAN, "Fan"}, {DevicesGroups.CURTAIN_OPEN, "Curtain"}}
        ' The helper names options through this lookup and builds relay headers from the "Relay"
        ' prefix.
        Dim helper As New RelayOptionManager(Function(group) names(group), "Relay")
        ' Options are registered per relay and Smart type; relay 4 below gets two groups with one
        ' label each, in matching array order.
        helper.CreateRelayOptionForSmart(RelaysNames.Relay_1, SmartType.Smart4G5, New DevicesGroups() {DevicesGroups.ON_OFF_FAN}, New String() {"3"})
        helper.CreateRelayOptionForSmart(RelaysNames.Relay_4, SmartType.Smart4G5,
                                         New DevicesGroups() {DevicesGroups.ON_OFF_FAN, DevicesGroups.CURTAIN_OPEN}, New String() {"6&7", "1"})

        ' The list is the empty choice, then "<group name> <label>" for each registered group in
        ' order.
        Assert.Equal({"None", "Fan 6&7", "Curtain 1"}, helper.GetRelayOptionBYRelayNumber(RelaysNames.Relay_4, SmartType.Smart4G5).Cast(Of String)())
        ' The paired label "6&7" widens relay 4's header to include the next relay.
        Assert.Equal("Relay4 & 5", helper.GetRelayHeaderForRelay(RelaysNames.Relay_4, SmartType.Smart4G5))
        ' Index 0, the empty choice, maps to device address 0.
        Assert.Equal(0, helper.GetDeviceIDByIndex(RelaysNames.Relay_4, SmartType.Smart4G5, 0))

        ' "6&7": on/off fans number from 3, so fan 6 is device 3 and its pair, fan 7, device 4.
        Dim fan As Integer = helper.GetDeviceIDByIndex(RelaysNames.Relay_4, SmartType.Smart4G5, 1)
        Assert.Equal(RelayDevice(DevicesGroups.ON_OFF_FAN, 3), fan)
        ' GetHidenRelayDeviceID gives the device driven on the paired relay: the next device
        ' number of the same group.
        Assert.Equal(RelayDevice(DevicesGroups.ON_OFF_FAN, 4), helper.GetHidenRelayDeviceID(fan))
        ' A curtain opener drives the next output too: the closer of the same curtain number + 1.
        Dim curtain As Integer = helper.GetDeviceIDByIndex(RelaysNames.Relay_4, SmartType.Smart4G5, 2)
        ' Curtain label "1" is CURTAIN_OPEN device 0, so curtain labels count from 1.
        Assert.Equal(RelayDevice(DevicesGroups.CURTAIN_OPEN, 0), curtain)
        Assert.Equal(RelayDevice(DevicesGroups.CURTAIN_OPEN, 1), helper.GetHidenRelayDeviceID(curtain))
        ' Given a device address, the helper returns the same option text the list showed for it.
        Assert.Equal("Fan 6&7", helper.GetDeviceIDString(RelaysNames.Relay_4, New DeviceID With {.Addr = fan}, SmartType.Smart4G5))

        ' Both devices are connected to the same IO in turn.
        manager.ConnectDeviceToIO(fan, RelaysNames.Relay_4 - 1, IO_STATE.Deactive)
        manager.ConnectDeviceToIO(curtain, RelaysNames.Relay_4 - 1, IO_STATE.Deactive)
        ' The second connection takes the IO away from the fan, so only the curtain keeps IO
        ' number 3.
        Assert.Equal(-1, manager.GetIONumberByDeviceID(fan))
        Assert.Equal(3, manager.GetIONumberByDeviceID(curtain))
        ' The paired relay 5 is not registered as a relay of its own.
        Assert.False(helper.RelayExist(RelaysNames.Relay_5, SmartType.Smart4G5))
    End Sub

    <Fact>
    Public Sub RelayLookupsByDeviceSkipRelaysOfOtherTypesAndNameThePairOnTheFirstRelay()
        Dim names As New Dictionary(Of Byte, String) From {{0, "None"}, {DevicesGroups.ON_OFF_FAN, "Fan"}}
        Dim helper As New RelayOptionManager(Function(group) names(group), "Relay")
        ' Relay 1 has options only for the 6C; relay 2, the 4C's first relay, drives fans 6 and 7.
        helper.CreateRelayOptionForSmart(RelaysNames.Relay_1, SmartType.Controller_Smart_6C, New DevicesGroups() {DevicesGroups.ON_OFF_FAN}, New String() {"3"})
        ' Relay 2 is registered only for the 4C, with a paired label.
        helper.CreateRelayOptionForSmart(RelaysNames.Relay_2, SmartType.Controller_Smart_4C, New DevicesGroups() {DevicesGroups.ON_OFF_FAN}, New String() {"6&7"})

        ' The header names the pair on the relay that holds it, relay 2 with 3.
        Assert.Equal("Relay2 & 3", helper.GetRelayHeaderForRelay(RelaysNames.Relay_2, SmartType.Controller_Smart_4C))
        ' Index 1, after the empty choice, is the fan pair's device.
        Dim fan As New DeviceID With {.Addr = helper.GetDeviceIDByIndex(RelaysNames.Relay_2, SmartType.Controller_Smart_4C, 1)}
        Assert.Equal("Fan 6&7", helper.GetDeviceIDString(RelaysNames.Relay_2, fan, SmartType.Controller_Smart_4C))
        ' The 4CV takes the 4C's options.
        Assert.Equal("Relay2 & 3", helper.GetRelayHeaderForDevice(RelaysNames.Relay_2, fan, SmartType.Controller_Smart_4CV))
        ' A device that no relay offers has no header.
        Assert.Equal("", helper.GetRelayHeaderForDevice(RelaysNames.Relay_2, New DeviceID With {.Addr = RelayDevice(DevicesGroups.LIGHT, 0)}, SmartType.Controller_Smart_4C))
    End Sub

    ''' <summary>
    ''' A Settings block (table version 1, no triac): cooling at byte 170, timers at 354, 
    ''' times at 350 and 352.
    ''' </summary>
    Private Shared Function SettingsBytes() As Byte()
        ' The block is 432 bytes, the Size of command 26; bytes not written below stay 0.
        Dim data(431) As Byte
        Dim put = Sub(offset As Integer, value As Byte()) Array.Copy(value, 0, data, offset, value.Length)
        ' Temp_On 5.0 and Temp_Off 2.5 go in as Singles at 170 and 174, To_Hum 70 as a Short at
        ' 178, then two more Shorts.
        put(170, BitConverter.GetBytes(5.0F))
        put(174, BitConverter.GetBytes(2.5F))
        put(178, BitConverter.GetBytes(70S))
        put(180, BitConverter.GetBytes(30S))
        put(182, BitConverter.GetBytes(90S))
        ' The Shorts at 350 to 356 have no rows in the grid, because no timer devices exist, yet
        ' the send must return them unchanged.
        put(350, BitConverter.GetBytes(75S))
        put(352, BitConverter.GetBytes(615S))
        put(354, BitConverter.GetBytes(480S))
        put(356, BitConverter.GetBytes(1020S))
        Return data
    End Function

    ''' <summary>
    ''' ByRef outputs hand the grid objects back to the caller; the steps run in order: set the
    ''' bytes, read, parse with FromBufferToTable, then build the grid.
    ''' </summary>
    Private Function OpenSettings(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay) As Settings
        TableBytes(SETTINGS) = SettingsBytes()
        Dim prefs As New SmartTestPreferences(m_objCommunication.MessageAssembly)
        ' Cooling only: no curtains, timers or lights.
        prefs.DeviceManager = Devices(0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0, 0)
        ' SmartCool and table version 1 choose the layout of the block this test reads.
        prefs.SmartType = SmartType.SmartCool
        prefs.NOFRelayForType = New SortedList(Of SmartType, Short) From {{SmartType.SmartCool, 4}, {SmartType.SmartDX, 6}, {SmartType.SmartViewA, 8}, {SmartType.VSDV, 10}}
        prefs.TableSize = 432
        prefs.Table_Version = 1
        Dim table As New Settings()
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        ShowInGrid(table, dg_table, dg_display)
        Return table
    End Function

    ''' <summary>
    ''' The table's rows in a grid, as the program shows a read table.
    ''' </summary>
    Private Shared Sub ShowInGrid(table As cSmartTable, ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay)
        ' Runs the table's grid steps in sequence: counts, then DataTable rows and columns, then
        ' values.
        table.SetRowsAndColsNum()
        dg_table = New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Dim grid As New DataGridView()
        ' Stops the DataGridView from adding an empty new-row line.
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        ' A control on no form has no BindingContext, and a DataGridView creates its bound rows
        ' only once it has one.
        grid.BindingContext = New BindingContext()
        Dim dgFormat As New datagridFormat()
        dgFormat.Initialize(dg_table.GetDataTable)
        dg_display = New datagridDisplay(grid, New Label(), dgFormat)
        Assert.True(table.PrepareGridForDisplay(dg_display))
    End Sub

    ''' <summary>
    ''' Converts the found row number to an Integer so it can index dg_table.
    ''' </summary>
    Private Shared Function RowOf(dg_table As datagridTable, key As String) As Integer
        Return CInt(Utilities.GetRowNumFromGridByName(dg_table, key))
    End Function

    <Fact>
    Public Sub SettingsBytesGoToTheGridAndBackWithOnlyTheEditedValueChanged()
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As Settings = OpenSettings(dg_table, dg_display)

        ' Variable fan rows, then the cooling section: a header and five rows.
        Assert.Equal("5.0", dg_table(RowOf(dg_table, "CoolingSetting.Temp_On"), 1))
        Assert.Equal("2.5", dg_table(RowOf(dg_table, "CoolingSetting.Temp_Off"), 1))
        ' The Short field keeps its numeric type in the cell, whereas the Single fields above show
        ' as text with one decimal.
        Assert.Equal(70S, dg_table(RowOf(dg_table, "CoolingSetting.To_Hum"), 1))
        ' With only a cooling device there are no timer rows; this overload returns -1 for the
        ' missing key.
        Assert.Equal(-1, CInt(Utilities.GetRowNumFromGridByName(dg_table, "TimerSetting.FromTime#1", 0, -1)))

        ' Setting To_Hum to 80 is the only edit; UpdateStruct takes the grid values into the
        ' structure, and CopyData TO_BYTES packs it.
        dg_table(RowOf(dg_table, "CoolingSetting.To_Hum"), 1) = 80
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        ' Blanking the server's block first means every byte compared below came from this send.
        TableBytes(SETTINGS) = New Byte(431) {}
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim expected As Byte() = SettingsBytes()
        ' The expected block is the original with only the two bytes at 178 set to 80, so
        ' untouched fields, hidden times included, must round-trip exactly.
        Array.Copy(BitConverter.GetBytes(80S), 0, expected, 178, 2)
        Assert.Equal(expected, TableBytes(SETTINGS))
    End Sub

    <Fact>
    Public Sub SettingsValidationKeepsTheCoolingOnValueAboveOffAndRevertsText()
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As Settings = OpenSettings(dg_table, dg_display)
        Dim onRow As Integer = RowOf(dg_table, "CoolingSetting.Temp_On")
        Dim offRow As Integer = RowOf(dg_table, "CoolingSetting.Temp_Off")

        ' Far enough above off: off stays.
        dg_table(onRow, 1) = "6.0"
        ' ValueValidation checks the edited cell and may adjust the off row; 6.0 is more than 0.2
        ' above 2.5, so off is left alone.
        table.ValueValidation(onRow, 1, dg_table)
        Assert.Equal("6.0", dg_table(onRow, 1))
        Assert.Equal(2.5, CDbl(dg_table(offRow, 1)), 3)

        ' Closer than 0.2 to off: off is pushed down to keep the gap.
        dg_table(onRow, 1) = "2.6"
        ' 2.6 is only 0.1 above 2.5, so off becomes 2.6 − 0.2 = 2.4.
        table.ValueValidation(onRow, 1, dg_table)
        Assert.Equal(2.4, CDbl(dg_table(offRow, 1)), 3)

        ' Text is not a number: the last accepted value comes back.
        dg_table(onRow, 1) = "abc"
        ' The restored value is 2.6, the last one that passed validation, not the 5.0 read from
        ' the controller.
        table.ValueValidation(onRow, 1, dg_table)
        Assert.Equal("2.6", dg_table(onRow, 1))
    End Sub

    <Fact>
    Public Sub SettingsValidationRestoresTheClampedCoolingOnValue()
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As Settings = OpenSettings(dg_table, dg_display)
        Dim onRow As Integer = RowOf(dg_table, "CoolingSetting.Temp_On")
        Dim offRow As Integer = RowOf(dg_table, "CoolingSetting.Temp_Off")

        ' Within 0.2 of the minimum: on becomes 0.2 and off 0.
        dg_table(onRow, 1) = "0.1"
        ' On 0.1 would push off to −0.1, below 0, so on is raised to 0.2 and off set to 0.
        table.ValueValidation(onRow, 1, dg_table)
        Assert.Equal(0.2, CDbl(dg_table(onRow, 1)), 3)
        Assert.Equal(0.0, CDbl(dg_table(offRow, 1)), 3)

        ' A rejected entry brings back the clamped 0.2, not the 0.1 that was typed.
        dg_table(onRow, 1) = "abc"
        ' The revert uses the value left after clamping, so the remembered value follows any
        ' change that validation makes.
        table.ValueValidation(onRow, 1, dg_table)
        Assert.Equal(0.2, CDbl(dg_table(onRow, 1)), 3)
    End Sub

    ''' <summary>
    ''' A System block (layout 2) of a Smart Cool: relay 2 holds the cooler, which is none of its
    ''' choices, relay 3 the cooler; curtain 1 opens 30 and closes 45; the clock 12:30.
    ''' </summary>
    Private Shared Function SystemBytes() As Byte()
        ' The block is 70 bytes, the Size of command 27; bytes 4 and 8 hold the COOL group value,
        ' and every other byte not set here stays 0, so the final comparison covers the whole
        ' block.
        Dim data(69) As Byte
        data(4) = DevicesGroups.COOL
        data(8) = DevicesGroups.COOL
        data(40) = 30
        data(42) = 45
        data(48) = 12
        data(49) = 30
        Return data
    End Function

    <Fact>
    Public Sub SystemSendKeepsARelayWhoseDeviceIsNoneOfItsChoices()
        TableBytes(SYSTEM_TABLE) = SystemBytes()
        Dim prefs As New SmartTestPreferences(m_objCommunication.MessageAssembly)
        Dim manager As clsDeviceManager = Devices(0, 0, 0, 0, 0, 0, 0, 0, 0, 1, 0, 0)
        ' Names each group by its DevicesGroups enum name.
        manager.DevicesGroupIDsTranslator = Function(group) CType(group, DevicesGroups).ToString()
        prefs.DeviceManager = manager
        prefs.SmartType = SmartType.SmartCool
        ' Both type fields are SmartCool here; the Settings test sets only SmartType.
        prefs.SmartTypeOriginal = SmartType.SmartCool
        prefs.NOFRelayForType = New SortedList(Of SmartType, Short) From {{SmartType.SmartCool, 4}, {SmartType.SmartDX, 6}, {SmartType.SmartViewA, 8}, {SmartType.VSDV, 10}}
        prefs.TableSize = 70
        ' Layout 2, matching the block built by SystemBytes.
        prefs.Table_Version = 2
        Dim table As New SystemParameters()
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        ShowInGrid(table, dg_table, dg_display)

        ' The relay rows follow the tunnel fan row. Relay 2 shows no choice; the send leaves it as
        ' read and changes nothing else.
        Assert.Equal(-1, CInt(dg_display(RowOf(dg_table, "System.Tunnel.Fan") + 2, 1)))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        ' Blanking first makes the comparison depend only on the bytes sent.
        TableBytes(SYSTEM_TABLE) = New Byte(69) {}
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(SystemBytes(), TableBytes(SYSTEM_TABLE))
    End Sub

End Class
