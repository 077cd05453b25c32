Imports System.Reflection
Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' A Platinum Pro house as the site loads it (CreateMainScreenObject, the signature, the
''' configuration download, ReceiveOnce, LoadControllerSucceded) through the program's own
''' cControl_PlatinumPro, with the main window up, against the controller stand-in set to a
''' Platinum Pro controller (type 20), the tables' layout versions from the shipped
''' DB\ControllersCommands.DB. Every table is given 1024 bytes.
''' </summary>
<Collection("WinForms")>
Public Class PlatinumProHouseTests
    Implements IDisposable

    Private Const ID As Byte = ProgramController.CONTROLLER_ID
    Private Const MAIN_SCREEN As Integer = 121
    Private Const NIPPLE_FLUSH As Integer = 139
    Private Const HISTORY_PROPERTY As Integer = 178
    Private Const TEMPERATURE_HISTORY As Integer = 83
    ' The groups' places among the language file's DeviceGroup_ rows.
    Private Const LIGHT As Byte = 38
    Private Const LIGHT_DIMMER As Byte = 39
    Private Const WATER_METER As Byte = 73
    Private Const NEST_OPEN As Byte = 42
    Private Const TEMPERATURE As Byte = 50
    Private Const CURTAIN_SETUP As Integer = 54
    Private Const FANS_AIR_CAPACITY As Integer = 66
    Private Const WATER_ON_DEMAND As Integer = 239
    Private Const MORTALITY_HISTORY As Integer = 88
    Private Const HISTORY_VIEW_PROPERTY As Integer = 177
    Private Const HISTORY_SETUP As Integer = 45
    Private Const HISTORY_VIEW As Integer = 151

    Private ReadOnly m_objProgram As ProgramController
    Private ReadOnly m_objControl As cControl_PlatinumPro
    Private ReadOnly m_objMainScreen As clsMainScreenParametersManager
    Private ReadOnly m_xmlCommands As New XElement("CommandsSet")

    Public Sub New()
        ' The cards (14), output and input groups (33, 35) and the output map (28) of the
        ' configuration download test, with an analog output card, the light and light dimmer
        ' groups, 20 water meters and two water on demand valves; the rest 1024 bytes.
        Dim sizes As New Dictionary(Of Integer, Integer) From {{4, 12}, {14, 33}, {33, 25}, {35, 10}, {28, 44}, {NIPPLE_FLUSH, 80}, {HISTORY_PROPERTY, 12}, {CURTAIN_SETUP, 15}, {FANS_AIR_CAPACITY, 8}, {WATER_ON_DEMAND, 8}, {HISTORY_VIEW_PROPERTY, 12}}
        ' The history records: temperature 16 bytes, mortality 60 (layout 2), History View 10 (the
        ' index and the three items History Setup selects).
        Dim recordSizes As New Dictionary(Of Integer, Integer) From {{TEMPERATURE_HISTORY, 16}, {MORTALITY_HISTORY, 60}, {HISTORY_VIEW, 10}}
        Dim controller As XElement = <Controller ID=<%= ID %> Type="20" ProtocolVersion="515" SubType="0" BigEndian="false"/>
        For intCommand As Integer = 2 To 320
            Dim intSize As Integer = If(sizes.ContainsKey(intCommand), sizes(intCommand), 1024)
            controller.Add(<Table Command=<%= intCommand %> Size=<%= intSize %> RecordSize=<%= If(recordSizes.ContainsKey(intCommand), recordSizes(intCommand), 1) %>/>)
        Next
        ' The version table: memory version 26, controller type 4, firmware 6.01.
        controller.Add(<Table Command="1" Size="6" Data="1A0400010600"/>)
        m_objProgram = New ProgramController(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {1, 0, 0, 0, 2, 0, 0, 0, 3, 0, 0, 0}
        tables(14).Bytes = {1, 0, 0, 0, CARD_KIND.RELAY_CARD, 0, 0, 0, 8, RelayCardType.MULTI_RELAY, 0,
                            9, 0, 0, 0, CARD_KIND.RELAY_CARD, 1, 0, 1, 8, RelayCardType.NORMALY_CLOSE, 0,
                            17, 0, 0, 0, CARD_KIND.ANALOG_OUT_CARD, 2, 0, 2, 4, 0, 0}
        tables(33).Bytes = {3, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, 4, 0, 2, 0, OutputDeviceTypeIs.IS_RELAY_OR_ANALOG_OUT,
                            LIGHT, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, LIGHT_DIMMER, 0, 10, 0, OutputDeviceTypeIs.IS_ANALOG_OUT,
                            74, 0, 2, 0, OutputDeviceTypeIs.IS_DEVICE}
        tables(35).Bytes = {0, 0, 6, 0, InputDeviceTypeIs.IS_ANALOG_IN, WATER_METER, 0, 20, 0, InputDeviceTypeIs.IS_DIGITAL_IN}
        ' The output map: one device of output group 3 (CurtainOpen), number 1, on relay 1 of card 1,
        ' and valve 1 of water on demand (74, the DeviceGroup_ row of WaterOnDemand) on a valves card;
        ' the set point names it.
        Dim map As New List(Of Byte)({3, 1, 0, 1, 1, 0, 0, 0, 1, 0, 0, 0, 2, 7, 0, 0, 0, 0, 0, 0, 0, 0})
        Dim valve As Integer = 74 Or (1 << 8) Or (1 << 24)
        map.AddRange(BitConverter.GetBytes(valve))
        For Each value As Short In {1, 2, 3, 0}
            map.AddRange(BitConverter.GetBytes(value))
        Next
        map.AddRange({CByte(2), CByte(CARD_KIND.VALVES_CARD)})
        map.AddRange(New Byte(7) {})
        tables(28).Bytes = map.ToArray()
        tables(WATER_ON_DEMAND).Bytes = BitConverter.GetBytes(1.5F).Concat(BitConverter.GetBytes(valve)).ToArray()

        ' clsSite: CreateControllerObject, the version, InitController.
        m_objControl = New cControl_PlatinumPro(m_objProgram.Communication.MessageAssembly)
        m_objControl.ControlNumber = ID
        m_objControl.ColumnIndexInMainScreenGrid = 1
        m_objControl.ControlType = ControllerType.PLATINUM_PRO
        m_objControl.IsBigEndian = False
        m_objControl.CtrlMemoryVersion = 26
        ' The type the site takes from the version table (PLATINUM_PLUS_PRO_PRECISION).
        Assert.True(m_objControl.SetControllerVersion())
        m_objControl.InitTablePreferencesBasicData()
        ' LoadControllerCommandsData: the section of the shipped file for the type and version.
        With m_objControl.ControllerInfo
            Utilities.GetControllerCommandsData(m_xmlCommands, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        m_objControl.CommandsData = m_xmlCommands
        m_objControl.CreateMainScreenObject()
        m_objMainScreen = New clsMainScreenParametersManager(modConsts.LanguageFolder & "LanguageMainScreen.CSV", Lang.ENGLISH)
        m_objControl.DefaultMainScreen(m_objMainScreen)
        m_objControl.SetReferenceOFSensorsDBManager(modGlobals.g_objSensorsDBManager)
        ' GetControllerSignature, then LoadControllerConfigurationProcess and LoadControllerSucceded.
        Assert.True(m_objControl.StartConfigurationLoadProcess(), "StartConfigurationLoadProcess()" & Errors())
        Assert.True(m_objControl.GetControllerSignature(False, True), "GetControllerSignature(False, True)" & Errors())
        Assert.True(m_objControl.LoadControllerHardwareMap(), "LoadControllerHardwareMap()" & Errors())
        Assert.True(m_objControl.LoadDevicesGroupDefinition(), "LoadDevicesGroupDefinition()" & Errors())
        m_objControl.LoadIOMap()
        m_objControl.ReceiveOnce()
        Assert.True(m_objControl.LoadConfigProcessSucceded, "LoadConfigProcessSucceded" & Errors())
        m_objControl.LoadControlLanguageFromCSV()
        m_objControl.InitiateTablePreferences()
        m_objControl.ReadControllerExtraConfigurationData()
        m_objControl.InitControlerSpecailMembers()
        m_objControl.InitMainScreenTableData()
        m_objControl.BuildMenu()
    End Sub

    <Fact>
    Public Sub TheMainScreenShowsTheHousesGrowthDay()
        ' Version 5: alarms (12 bytes), daily feed, water, weight, wind speed, WOD pressure (4 bytes
        ' each), pressure, target, flock, day.
        Dim bytes(1023) As Byte
        BitConverter.GetBytes(CShort(23)).CopyTo(bytes, 38)
        m_objProgram.StandIn.Controllers(ID).Tables(MAIN_SCREEN).Bytes = bytes

        Assert.Equal(MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED, m_objControl.ReadAndDisplayMainScreenData())
        Assert.Equal("23", CStr(m_objMainScreen.GetItemValueByKey(MainScreenParametersKeys.Growth_Day, ID)))
    End Sub

    ''' <summary>
    ''' Service / Nipple Flushing as the main form opens it: read into the settings grid, a cell
    ''' edited and the table sent back.
    ''' </summary>
    <Fact>
    Public Sub ASettingsTableIsReadEditedAndSent()
        ' Row 1 starts 06:30 for 5 minutes, Auto (20 start times, 20 on-times, 20 statuses).
        Dim bytes(79) As Byte
        BitConverter.GetBytes(CShort(390)).CopyTo(bytes, 2)
        bytes(41) = 5
        bytes(61) = 1
        m_objProgram.StandIn.Controllers(ID).Tables(NIPPLE_FLUSH).Bytes = bytes
        ' The house in focus: the program's table timer shows the table once read
        ' (READING_NONE_HISTROY_DONE is READING_DATA_DONE).
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("SERVICE", "Nipple Flushing", "Nipple Flushing", New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        Dim table As DataTable = m_objProgram.FormMember(Of DataTable)("dt_tables")
        Assert.Equal("06:30", table.Rows(1)(0).ToString)
        Assert.Equal("5", table.Rows(1)(1).ToString)
        table.Rows(1)(1) = "12"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(CByte(12), m_objProgram.StoredBytes(NIPPLE_FLUSH)(41))
        Assert.Equal(CShort(390), BitConverter.ToInt16(m_objProgram.StoredBytes(NIPPLE_FLUSH), 2))
    End Sub

    ''' <summary>
    ''' Service / Nipple Flushing, Set: its window, with ten water line columns wider than the room right
    ''' of where it opens, is moved onto the screen.
    ''' </summary>
    <Fact>
    Public Sub AWideSetWindowIsKeptOnTheScreen()
        OpenedSetTable("Nipple Flushing", "SERVICE")
        Assert.True(Windows.Forms.Screen.PrimaryScreen.WorkingArea.Contains(TheSetWindow().Bounds), TheSetWindow().Bounds.ToString())
    End Sub

    ''' <summary>
    ''' Device > Natural Program, Set: only the table's two columns show, not the key, row and data columns it
    ''' reads its rows back by.
    ''' </summary>
    <Fact>
    Public Sub TheSetWindowShowsOnlyTheTablesColumnsToDisplay()
        OpenedSetTable("Natural Program")
        Dim grid As Windows.Forms.DataGridView = CType(TheSetWindow().Controls.Find("datagrid", True)(0), Windows.Forms.DataGridView)
        Assert.Equal(2, grid.Columns.Cast(Of Windows.Forms.DataGridViewColumn)().Count(Function(c) c.Visible))
    End Sub

    ''' <summary>
    ''' History / Temperature: the history manager reads the table and shows it in the grid; the
    ''' Graph button charts it.
    ''' </summary>
    <Fact>
    Public Sub AHistoryTableIsShownAndCharted()
        ' The history's property (master and table signatures, the current record index), then
        ' three 16-byte day records (day, index, average, minimum, maximum, 0, time).
        Dim properties As New List(Of Byte)
        properties.AddRange(BitConverter.GetBytes(&H1111I))
        properties.AddRange(BitConverter.GetBytes(&H2222I))
        properties.AddRange(BitConverter.GetBytes(3I))
        m_objProgram.StandIn.Controllers(ID).Tables(HISTORY_PROPERTY).Bytes = properties.ToArray()
        Dim records(1023) As Byte
        For day As Integer = 1 To 3
            Dim values As Short() = {CShort(day), CShort(day), 2500S, 2000S, 3000S}
            For i As Integer = 0 To values.Length - 1
                BitConverter.GetBytes(values(i)).CopyTo(records, (day - 1) * 16 + i * 2)
            Next
        Next
        m_objProgram.StandIn.Controllers(ID).Tables(TEMPERATURE_HISTORY).Bytes = records
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("HISTORY", "Temperature", "Temperature", New List(Of TableGridEventsHandlerDefinition))
        Dim table As DataTable = Nothing
        ProgramController.WaitFor(Function()
                                      table = m_objProgram.FormMember(Of DataTable)("dt_tables")
                                      Return table IsNot Nothing AndAlso table.Rows.Count > 0
                                  End Function)
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal("3", table.Rows(2)(0).ToString)
        Dim formsBefore As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        m_objControl.LoadChart()
        Application.DoEvents()
        Dim chart As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not formsBefore.Contains(f))
        Assert.NotNull(chart)
        chart.Dispose()
    End Sub

    ''' <summary>
    ''' History / Mortality takes its layout from the shipped file (2: the six counts and six
    ''' updates, then day and index) and shows the controller's records.
    ''' </summary>
    <Fact>
    Public Sub TheMortalityHistoryShowsTheRecords()
        Dim records(1023) As Byte
        For day As Integer = 1 To 3
            BitConverter.GetBytes(10I * day).CopyTo(records, (day - 1) * 60 + 8)
            BitConverter.GetBytes(CShort(day)).CopyTo(records, (day - 1) * 60 + 48)
            BitConverter.GetBytes(CShort(day)).CopyTo(records, (day - 1) * 60 + 50)
        Next
        m_objProgram.StandIn.Controllers(ID).Tables(MORTALITY_HISTORY).Bytes = records
        Dim table As DataTable = ShowHistory("Mortality", HISTORY_PROPERTY)
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal("3", table.Rows(2)(0).ToString)
        Assert.Equal("30", table.Rows(2)(1).ToString)
    End Sub

    ''' <summary>
    ''' History / History View reads History Setup (the items the controller records) whole, as
    ''' a table, then the records of the selected items.
    ''' </summary>
    <Fact>
    Public Sub TheHistoryViewShowsTheItemsHistorySetupSelects()
        ' History Setup: the first three items (growth day, time, target temperature) selected;
        ' the grid shows at least two.
        Dim definition(1023) As Byte
        definition(0) = 1
        definition(2) = 1
        definition(4) = 1
        m_objProgram.StandIn.Controllers(ID).Tables(HISTORY_SETUP).Bytes = definition
        Dim records(1023) As Byte
        For index As Integer = 1 To 3
            BitConverter.GetBytes(index).CopyTo(records, (index - 1) * 10)
            BitConverter.GetBytes(CShort(20 + index)).CopyTo(records, (index - 1) * 10 + 4)
        Next
        m_objProgram.StandIn.Controllers(ID).Tables(HISTORY_VIEW).Bytes = records
        Dim table As DataTable = ShowHistory("History View", HISTORY_VIEW_PROPERTY)
        Assert.Equal(3, table.Rows.Count)
        Assert.Equal("23", table.Rows(2)(0).ToString)
    End Sub

    ''' <summary>
    ''' History Setup names its items: the record's, then each temperature sensor's (its number for
    ''' the # of its text).
    ''' </summary>
    <Fact>
    Public Sub HistorySetupNamesItsItems()
        Dim table As DataTable = ShowHistory("History Setup", HISTORY_PROPERTY)
        Dim names As Func(Of String) = Function() String.Join(",", table.Rows.Cast(Of DataRow)().Take(8).Select(Function(r) r(0).ToString))
        Assert.Equal("Growth Day,History Time,Target Temp,House Temp Min,House Temp Avg,House Temp Max,Temp 1 Min,Temp 1 Avg", names())
    End Sub

    ''' <summary>
    ''' Each History table of the menu reads records of the size the shipped file gives it (the
    ''' stand-in's RecordSize): its layout version and record size there are its structure's.
    ''' </summary>
    <Fact>
    Public Sub EachHistoryTableHasItsRecordLayoutInTheShippedFile()
        Dim factory As Object = GetType(cControl_PlatinumPro).GetField("m_objTablesFactory", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl)
        Dim wrong As New List(Of String)
        For Each key As String In {"Temperature", "Humidity", "CO2", "Water", "Feed", "Feed Conversion", "Mortality", "Heaters", "Radiant Heaters", "Alarms", "Table Of Events", "Scale History", "Power Consumption", "Egg Room", "Egg Belt", "Egg Counter", "Ammonia"}
            Dim table As SolnoLio.cTable = CType(factory.CreateTable("HISTORY", key), SolnoLio.cTable)
            m_objControl.InitializeRequestedTableObject(table, key)
            Dim record As Object = GetType(SolnoLio.cTable).GetField("m_intRecordSize", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(table)
            Dim size As String = m_xmlCommands.Elements("Command_" & table.TableCmd).<Size>.Value
            If size <> record.ToString Then wrong.Add(key & ": " & size & " <> " & record.ToString)
        Next
        Assert.Empty(wrong)
    End Sub

    ''' <summary>
    ''' The collect names a history table's columns by the table's language columns (the history
    ''' browser's names): Water and Feed name each of their columns but the record index, as Egg Room does.
    ''' </summary>
    <Fact>
    Public Sub TheWaterFeedAndEggRoomHistoriesNameEachColumnForTheCollect()
        Dim factory As Object = GetType(cControl_PlatinumPro).GetField("m_objTablesFactory", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl)
        For Each key As String In {"Water", "Feed", "Egg Room"}
            Dim table As SolnoLio.cHistoryTable = CType(factory.CreateTable("HISTORY", key), SolnoLio.cHistoryTable)
            m_objControl.InitializeRequestedTableObject(table, key)
            Dim names As List(Of String) = table.TableLanguagesColumn(table.TableName)
            Assert.Equal(table.TableDB.Columns.Count - 1, names.Count)
            Assert.DoesNotContain("", names)
        Next
    End Sub

    ''' <summary>
    ''' Control / Temperature Curve and Humidity Treatment and the Curve hot key read and convert
    ''' with the sizes of the shipped DB\ControllersCommands.DB (each table's structure).
    ''' </summary>
    <Fact>
    Public Sub TheControlTablesAndAHotKeyReadWithTheShippedSizes()
        FocusOnTheHouse()
        For Each key As String In {"Temperature Curve", "Humidity Treatment"}
            m_objControl.SetReferenceToRequestedControllerTable("CONTROL", key, key, New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
            Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, key & ": " & m_objControl.ReadingTableProcessState().ToString & Errors())
        Next
        Dim args As Object() = {CByte(modEnums.HotKey_E.CurveStatus), Nothing}
        GetType(cControl_PlatinumPro).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_objControl, args)
        Dim hotKey As SolnoLio.cTable = CType(args(1), SolnoLio.cTable)
        Assert.True(hotKey.ReadData(ID, 0US))
        hotKey.CopyData(DataDirection.FromDevice)
    End Sub

    ''' <summary>
    ''' The Light, Analog Output, Natural and Water Meter hot keys, as the hot keys manager reads
    ''' them (the shipped sizes), show the controller's values.
    ''' </summary>
    <Fact>
    Public Sub TheLightAnalogOutputNaturalAndWaterMeterHotKeysShowTheControllersValues()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        ' Signal, spike, natural, light table, the ten lights' relays, ten targets and ten
        ' currents, in the table's 37 bytes.
        Dim lights(36) As Byte
        Array.Copy(New Byte() {1, 0, 1, 1, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40}, lights, 34)
        tables(120).Bytes = lights
        ' A record (function, output, voltage) for each channel of the analog output card: the
        ' first drives light dimmer 1 at 55, the others nothing.
        Dim analog As New List(Of Byte)
        For Each functionCode As Integer In {LIGHT_DIMMER Or (1 << 24), -1, -1, -1}
            analog.AddRange(BitConverter.GetBytes(functionCode))
            analog.Add(If(functionCode = -1, CByte(0), CByte(55)))
            analog.AddRange(BitConverter.GetBytes(0.0F))
        Next
        tables(125).Bytes = analog.ToArray()
        ' The conditions (six Singles, four Shorts), then wind direction and the humidities: the
        ' size the shipped file gives (63); then the record of the house's one curtain (38).
        Dim natural(CInt(m_xmlCommands.<Command_223>.<Size>.Value) + 38 - 1) As Byte
        BitConverter.GetBytes(180).CopyTo(natural, 32)
        BitConverter.GetBytes(60).CopyTo(natural, 36)
        BitConverter.GetBytes(70).CopyTo(natural, 40)
        tables(223).Bytes = natural
        Dim meters(79) As Byte
        For i As Integer = 0 To 19
            BitConverter.GetBytes(1001 + i).CopyTo(meters, i * 4)
        Next
        tables(258).Bytes = meters

        Dim light As DataTable = HotKeyGrid(modEnums.HotKey_E.Light)
        Assert.Equal("LIGHT 2", light.Rows(1)(0).ToString)
        Assert.Equal("12%", light.Rows(1)(2).ToString)
        Assert.Equal("32%", light.Rows(1)(3).ToString)
        Dim output As DataTable = HotKeyGrid(modEnums.HotKey_E.AnalogOutput)
        Assert.Equal(4, output.Rows.Count)
        Assert.Contains("Light Dimmer", output.Rows(0)(1).ToString)
        Assert.Equal("55", output.Rows(0)(2).ToString)
        Assert.Equal("NONE", output.Rows(1)(1).ToString)
        Dim naturalGrid As DataTable = HotKeyGrid(modEnums.HotKey_E.Natural)
        Assert.Equal("180", naturalGrid.Rows(1)(1).ToString)
        Assert.Equal("70", naturalGrid.Rows(3)(3).ToString)
        Dim water As DataTable = HotKeyGrid(modEnums.HotKey_E.WaterMeter)
        Assert.Equal("1001", water.Rows(0)(1).ToString)
        Assert.Equal("1020", water.Rows(9)(3).ToString)
    End Sub

    ''' <summary>
    ''' The hot key as the house makes it, read and shown as the hot keys manager and the site do.
    ''' </summary>
    Private Function HotKeyGrid(hotKey As modEnums.HotKey_E) As DataTable
        Dim args As Object() = {CByte(hotKey), Nothing}
        GetType(cControl_PlatinumPro).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_objControl, args)
        Dim table As SolnoLio.cTable = CType(args(1), SolnoLio.cTable)
        Assert.True(table.ReadData(ID, 0US), hotKey.ToString & Errors())
        table.CopyData(DataDirection.TransferFromRotem)
        Return ProgramController.GridOf(table)
    End Function

    ''' <summary>
    ''' Installation / Light Dimmer and Communication show the dimmer the controller gives its first
    ''' channel (table 237: a device ID a channel, -1 for none).
    ''' </summary>
    <Fact>
    Public Sub TheLightDimmerTablesShowTheControllersDimmers()
        Dim dimmer As New DeviceID With {.GroupID = LIGHT_DIMMER, .DeviceNumber = 0, .IOType = DeviceIOType.L_DIMMER_AO}
        Dim bytes As New List(Of Byte)(BitConverter.GetBytes(dimmer.Addr))
        For i As Integer = 1 To 9
            bytes.AddRange(BitConverter.GetBytes(-1))
        Next
        m_objProgram.StandIn.Controllers(ID).Tables(237).Bytes = bytes.ToArray()
        Dim groups As DevicesGroupsManager.cDevicesGroupsManager = CType(GetType(cControl_PlatinumPro).GetField("m_objDevicesGroupsManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), DevicesGroupsManager.cDevicesGroupsManager)
        Dim name As String = groups.GroupNameForDisplay("LightDimmer", TypeOfIO.Output) & " 1"
        Assert.Equal(name, OpenedTable("Light Dimmer").Rows(0)(1).ToString)
        Assert.Equal("NONE", OpenedTable("Light Dimmer").Rows(1)(1).ToString)
        ' the two serial rows, a header row, then the four channels
        Assert.Equal(name, OpenedTable("Communication").Rows(3)(1).ToString)
    End Sub

    ''' <summary>
    ''' Tables whose own code kept them from opening: the water, feed and light schedules (their
    ''' lists never made; Water And Feed's command number never set), Water On Demand (records read
    ''' in the send's direction), Silo/Auger Layout and Hardware Checklist (grid columns and rows they
    ''' do not count) show the controller's values; a schedule sends its edit (day 4 from 06:00 in
    ''' each first record).
    ''' </summary>
    <Fact>
    Public Sub TheSchedulesSiloAugerLayoutAndHardwareChecklistOpen()
        For Each command As Integer In {165, 206, 207, 208, 216}
            Dim bytes(1023) As Byte
            BitConverter.GetBytes(4S).CopyTo(bytes, 0)
            BitConverter.GetBytes(360).CopyTo(bytes, 2)
            m_objProgram.StandIn.Controllers(ID).Tables(command).Bytes = bytes
        Next
        FocusOnTheHouse()
        Dim open As Func(Of String, String, DataTable) = Function(menu, key)
                                                             m_objControl.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
                                                             ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
                                                             Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, key & ": " & m_objControl.ReadingTableProcessState().ToString & Errors())
                                                             Return m_objProgram.FormMember(Of DataTable)("dt_tables")
                                                         End Function
        Dim table As DataTable = Nothing
        For Each key As String In {"Water On Demand", "LightForNoFeedDays", "Water And Feed", "Water And Feed Quantity", "Light"}
            table = open("DEVICE", key)
            Assert.Equal({"4", "06:00"}, {table.Rows(0)(0).ToString, table.Rows(0)(1).ToString})
        Next
        table.Rows(0)(0) = "9"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(9S, BitConverter.ToInt16(m_objProgram.StoredBytes(207), 0))
        Assert.Equal(4, open("SCALE", "Silo/Auger Layout").Rows.Count)
        ' The six card kinds' rows, the card groups' and the RLED row (memory version 22 up).
        Dim checklist As DataTable = open("TEST", "Hardware Checklist")
        Assert.Equal({"13", "RLED"}, {checklist.Rows.Count.ToString, checklist.Rows(12)(0).ToString})
    End Sub

    ''' <summary>
    ''' Device / LightForNoFeedDays with two lights and a light dimmer: the edited day, time, light and
    ''' dimmer go out with each pair's own device ID (a record: day, from, to, then an ID and a value
    ''' a device), and the table opened again shows what was sent.
    ''' </summary>
    <Fact>
    Public Sub TheLightScheduleSendsEachDeviceWithItsOwnID()
        Dim ids As Integer() = ConnectTheWaterFeedAndLightDevices()
        m_objProgram.StandIn.Controllers(ID).Tables(206).Bytes = Schedule({ids(0), ids(1), ids(2)}, {0S, 0S, 50S})
        Dim table As DataTable = OpenedTable("LightForNoFeedDays", "DEVICE")
        Assert.Equal("4,06:00,0,0,50", String.Join(",", table.Rows(0).ItemArray.Take(5)))
        table.Rows(0)(0) = "6"
        table.Rows(0)(1) = "21:45"
        table.Rows(0)(2) = "1"
        table.Rows(0)(4) = "70"
        m_objProgram.SendTable(m_objControl)
        Dim bytes As Byte() = m_objProgram.StoredBytes(206)
        Assert.Equal({ids(0), 1, ids(1), 0, ids(2), 70}, {BitConverter.ToInt32(bytes, 10), BitConverter.ToInt16(bytes, 14), BitConverter.ToInt32(bytes, 16), BitConverter.ToInt16(bytes, 20), BitConverter.ToInt32(bytes, 22), BitConverter.ToInt16(bytes, 26)})
        Assert.Equal("6,21:45,1,0,70", String.Join(",", OpenedTable("LightForNoFeedDays", "DEVICE").Rows(0).ItemArray.Take(5)))
    End Sub

    ''' <summary>
    ''' Device / Water And Feed Quantity (feed by weight) in a house whose augers sit on a relay card:
    ''' the water, feed and auger columns show the record's values and an edited auger is sent.
    ''' </summary>
    <Fact>
    Public Sub WaterAndFeedQuantityShowsAndSendsTheAugers()
        Dim ids As Integer() = ConnectTheWaterFeedAndLightDevices()
        m_objProgram.StandIn.Controllers(ID).Tables(216).Bytes = Schedule(ids.Skip(3).ToArray(), {1S, 2S, 3S, 4S, 5S})
        Dim table As DataTable = OpenedTable("Water And Feed Quantity", "DEVICE")
        Assert.Equal("4,06:00,1,2,3,4,5", String.Join(",", table.Rows(0).ItemArray.Take(7)))
        table.Rows(0)(6) = "9"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal({ids(7), 9}, {BitConverter.ToInt32(m_objProgram.StoredBytes(216), 34), BitConverter.ToInt16(m_objProgram.StoredBytes(216), 38)})
    End Sub

    ''' <summary>
    ''' Device / Nest in a house with a NestOpen input (the output map holds the inputs from memory
    ''' version 8): the nest mode, then 50 rows of a time and each nest's ID and value (a column a
    ''' nest); an edited time is sent and reads back.
    ''' </summary>
    <Fact>
    Public Sub TheNestTableShowsAndSendsItsTimes()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        Dim nest As Integer = NEST_OPEN Or (CInt(DeviceIOType.AnalogInput) << 24)
        tables(35).Bytes = tables(35).Bytes.Concat(New Byte() {NEST_OPEN, 0, 4, 0, InputDeviceTypeIs.IS_ANALOG_IN}).ToArray()
        tables(28).Bytes = tables(28).Bytes.Concat(BitConverter.GetBytes(nest)).Concat(New Byte() {5, 0, 3, 0, 3, 0, 0, 0, 0, CARD_KIND.ANALOG_IN_CARD}).Concat(New Byte(7) {}).ToArray()
        ConnectTheWaterFeedAndLightDevices()
        Dim bytes(1023) As Byte
        BitConverter.GetBytes(630S).CopyTo(bytes, 1)
        For row As Integer = 0 To 49
            BitConverter.GetBytes(nest).CopyTo(bytes, 3 + row * 8)
        Next
        tables(75).Bytes = bytes
        Dim table As DataTable = OpenedTable("Nest", "DEVICE")
        Assert.Equal("1,10:30,---", String.Join(",", table.Rows(0).ItemArray))
        table.Rows(0)(1) = "11:45"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(705S, BitConverter.ToInt16(m_objProgram.StoredBytes(75), 1))
        Assert.Equal("11:45", OpenedTable("Nest", "DEVICE").Rows(0)(1).ToString)
    End Sub

    ''' <summary>
    ''' Test / Analog Sensors and Digital Sensors name the device on each input, as Installation's
    ''' sensor screens do: Temperature 1 on the analog input card's channel 2 (none on channel 1) and
    ''' Water Meter 1 on the digital input card's channel 1 (a record a channel: the channel from 0,
    ''' then its readings).
    ''' </summary>
    <Fact>
    Public Sub TheTestSensorScreensNameEachInputsDevice()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(14).Bytes = tables(14).Bytes.Concat(New Byte() {1, 0, 0, 0, CARD_KIND.ANALOG_IN_CARD, 0, 0, 3, 8, 0, 0, 1, 0, 0, 0, CARD_KIND.DIGITAL_IN_CARD, 0, 0, 4, 8, 0, 0}).ToArray()
        tables(35).Bytes = tables(35).Bytes.Concat(New Byte() {TEMPERATURE, 0, 4, 0, InputDeviceTypeIs.IS_ANALOG_IN}).ToArray()
        For Each device As Integer() In {({TEMPERATURE, DeviceIOType.AnalogInput, 2, CARD_KIND.ANALOG_IN_CARD}), ({WATER_METER, DeviceIOType.DigitalInput, 1, CARD_KIND.DIGITAL_IN_CARD})}
            tables(28).Bytes = tables(28).Bytes.Concat(BitConverter.GetBytes(device(0) Or (device(1) << 24))).Concat(New Byte() {CByte(device(2)), 0, 3, 0, 3, 0, 0, 0, 0, CByte(device(3))}).Concat(New Byte(7) {}).ToArray()
        Next
        ConnectTheWaterFeedAndLightDevices()
        tables(122).Bytes = Enumerable.Range(0, 8).SelectMany(Function(i) BitConverter.GetBytes(i).Concat(New Byte(9) {})).ToArray()
        tables(123).Bytes = Enumerable.Range(0, 8).SelectMany(Function(i) BitConverter.GetBytes(i).Concat(New Byte(4) {})).ToArray()
        Dim analog As DataTable = OpenedTable("Analog Sensors", "TEST")
        Assert.Equal({"NONE", "Temperature 1"}, {analog.Rows(0)(1).ToString, analog.Rows(1)(1).ToString})
        Assert.Equal("Water Meter 1", OpenedTable("Digital Sensors", "TEST").Rows(0)(1).ToString)
    End Sub

    ''' <summary>
    ''' The house's lights 1-2 (relays 2-3), light dimmer 1 (the analog output card's first channel),
    ''' water 1 (relay 4), feed 1-2 (relays 5-6) and augers 1-2 (relays 7-8) and their groups (Auger
    ''' 1, Feed 26 and Water 72 beside the constructor's), read again as after the controller's
    ''' change (new hardware and IO map signatures): their IDs in that order.
    ''' </summary>
    Private Function ConnectTheWaterFeedAndLightDevices() As Integer()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {0, &H50, &HA1, &H58, 2, 0, 0, 0, &H20, &H50, &HA1, &H58}
        tables(33).Bytes = tables(33).Bytes.Concat(New Byte() {1, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, 26, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, 72, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY}).ToArray()
        Dim map As New List(Of Byte)(tables(28).Bytes)
        Dim ids As New List(Of Integer)
        For Each device As Integer() In {({LIGHT, 0, 2}), ({LIGHT, 1, 3}), ({LIGHT_DIMMER, 0, 17}), ({72, 0, 4}), ({26, 0, 5}), ({26, 1, 6}), ({1, 0, 7}), ({1, 1, 8})}
            Dim analog As Boolean = device(0) = LIGHT_DIMMER
            ids.Add(device(0) Or (device(1) << 8) Or (CInt(If(analog, DeviceIOType.AnalogOutput, DeviceIOType.Relay)) << 24))
            map.AddRange(BitConverter.GetBytes(ids.Last))
            For Each value As Short In {CShort(device(2)), If(analog, 2S, 0S), If(analog, 3S, 1S), 0S}
                map.AddRange(BitConverter.GetBytes(value))
            Next
            map.AddRange({CByte(RelayCardType.MULTI_RELAY), CByte(If(analog, CARD_KIND.ANALOG_OUT_CARD, CARD_KIND.RELAY_CARD))})
            map.AddRange(New Byte(7) {})
        Next
        tables(28).Bytes = map.ToArray()
        Assert.True(m_objControl.GetControllerSignature(True), Errors())
        Assert.True(m_objControl.LoadControllerHardwareMap(), Errors())
        Assert.True(m_objControl.LoadDevicesGroupDefinition(), Errors())
        Assert.True(m_objControl.LoadIOMap(), Errors())
        m_objControl.LoadControlLanguageFromCSV()
        Return ids.ToArray()
    End Function

    ''' <summary>
    ''' A water, feed or light schedule's 50 records (day, from, to, then an ID and a value a device):
    ''' the first day 4 from 06:00 with these values, the others 0, each with the devices' IDs.
    ''' </summary>
    Private Shared Function Schedule(ids As Integer(), values As Short()) As Byte()
        Dim bytes As New List(Of Byte)
        For record As Integer = 0 To 49
            bytes.AddRange(BitConverter.GetBytes(If(record = 0, 4S, 0S)))
            bytes.AddRange(BitConverter.GetBytes(If(record = 0, 360, 0)))
            bytes.AddRange(BitConverter.GetBytes(0))
            For i As Integer = 0 To ids.Length - 1
                bytes.AddRange(BitConverter.GetBytes(ids(i)))
                bytes.AddRange(BitConverter.GetBytes(If(record = 0, values(i), 0S)))
            Next
        Next
        Return bytes.ToArray()
    End Function

    ''' <summary>
    ''' Silo/Auger Layout on a house with augers on a relay card: a silo shows its auger as its list names it (the group's name and
    ''' the auger's number), so Send with the silos as read sends them (a cell that is no item of its
    ''' list gave index -1: ArgumentOutOfRangeException in UpdateStruct, nothing sent).
    ''' </summary>
    <Fact>
    Public Sub TheSiloAugerLayoutSendsTheAugersAsRead()
        Dim ids As Integer() = ConnectTheWaterFeedAndLightDevices()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        ' Silo 1 with auger 1, the others with none (silo ID, auger ID, type).
        Dim silos(1023) As Byte
        For i As Integer = 0 To 3
            BitConverter.GetBytes(If(i = 0, ids(6), -1)).CopyTo(silos, i * 12 + 4)
        Next
        tables(215).Bytes = silos
        Assert.Equal("Auger1", OpenedTable("Silo/Auger Layout", "SCALE").Rows(0)(1).ToString)

        tables(215).Bytes = New Byte(1023) {}
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(silos.Take(48), m_objProgram.StoredBytes(215).Take(48))
    End Sub

    ''' <summary>
    ''' Installation / Analog Output with light dimmers 1-4 on the analog output card's channels 1-4
    ''' (the map's volts): an edited maximum goes out in its channel's record of table 64 (device ID,
    ''' channel from 0, minimum and maximum volt), the other records as they were (the send filled
    ''' nothing: zeros).
    ''' </summary>
    <Fact>
    Public Sub AnAnalogOutputEditIsSentAndTheOtherChannelsKeepTheirBytes()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {0, &H50, &HA1, &H58, 2, 0, 0, 0, &H20, &H50, &HA1, &H58}
        tables(14).Bytes(22) = 1
        Dim map As New List(Of Byte)(tables(28).Bytes)
        Dim records As New List(Of Byte)
        For channel As Short = 1 To 4
            Dim dimmer As Byte() = BitConverter.GetBytes(LIGHT_DIMMER Or ((channel - 1) << 8) Or (CInt(DeviceIOType.AnalogOutput) << 24))
            Dim volts As Byte() = BitConverter.GetBytes(channel * 0.5F).Concat(BitConverter.GetBytes(10 - channel * 0.5F)).ToArray()
            map.AddRange(dimmer.Concat({CByte(channel), 0, 2, 0, 3, 0, 0, 0, 0, CByte(CARD_KIND.ANALOG_OUT_CARD)}).Concat(volts))
            records.AddRange(dimmer.Concat(BitConverter.GetBytes(CShort(channel - 1))).Concat(volts))
        Next
        tables(28).Bytes = map.ToArray()
        tables(64).Bytes = records.ToArray()
        Assert.True(m_objControl.GetControllerSignature(True), Errors())
        Assert.True(m_objControl.LoadControllerHardwareMap(), Errors())
        Assert.True(m_objControl.LoadIOMap(), Errors())
        Dim table As DataTable = OpenedTable("Analog Output")
        Assert.Equal("9.0", table.Rows(1)(4).ToString)
        table.Rows(1)(4) = "8.5"
        m_objProgram.SendTable(m_objControl)
        Dim expected As Byte() = records.ToArray()
        BitConverter.GetBytes(8.5F).CopyTo(expected, 24)
        Assert.Equal(expected, m_objProgram.StoredBytes(64))
    End Sub

    ''' <summary>
    ''' Scale / Scale Calibration on a house with a scale card of six channels (sub type 1): a row a
    ''' channel with its record (table 17: device ID, offset, factor, channel from 0). Its record
    ''' list was never made (NullReferenceException), and it counted a digital input card's channels.
    ''' </summary>
    <Fact>
    Public Sub ScaleCalibrationShowsTheControllersRecords()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(14).Bytes = tables(14).Bytes.Concat(New Byte() {1, 0, 0, 0, CARD_KIND.SCALE_CARD, 0, 0, 3, 6, 1, 0}).ToArray()
        ConnectTheWaterFeedAndLightDevices()
        tables(17).Bytes = Enumerable.Range(0, 6).SelectMany(Function(i) BitConverter.GetBytes(0).Concat(BitConverter.GetBytes(CShort(100 + i))).Concat(BitConverter.GetBytes(1.5F + i)).Concat({CByte(i)})).ToArray()
        Dim table As DataTable = OpenedTable("Scale Calibration", "SCALE")
        Assert.Equal(6, table.Rows.Count)
        Assert.Equal("6,6.500,105", String.Join(",", table.Rows(5)(0), table.Rows(5)(2), table.Rows(5)(3)))
    End Sub

    ''' <summary>
    ''' Device / Cool Pad and Device / Feed Scale Program, Set (memory version 26, precision): the
    ''' Hum Hyst (Sys_CoolPad 106, layout 1: flush duration, minimum level, flush time, temperature
    ''' and humidity hysteresis, pad difference) and the time (Sys_FeedScale 286: maximum portion,
    ''' not empty time, tare, time, ...) edited go out in their own bytes, the others as read, and
    ''' the window opened again shows them.
    ''' </summary>
    <Fact>
    Public Sub TheCoolPadAndFeedScaleSetWindowsSendTheEditedFieldInItsBytes()
        FocusOnTheHouse()
        For Each edit In {Tuple.Create("Cool Pad", 106, New Byte() {5, 2, 130, 0, 0, 0, 0, 0, 0, 0, &H40, &H40}, "1", 8, BitConverter.GetBytes(1.0F)),
                          Tuple.Create("Feed Scale Program", 286, New Byte() {0, 0, 0, 0, 7, 0, 9, 0, 0, 0, 3, 4, 1}, "00:01", 8, BitConverter.GetBytes(1S))}
            Dim bytes(1023) As Byte
            edit.Item3.CopyTo(bytes, 0)
            m_objProgram.StandIn.Controllers(ID).Tables(edit.Item2).Bytes = bytes.ToArray()
            OpenedSetTable(edit.Item1).Rows(0)(1) = edit.Item4
            Dim setWindow As Form = TheSetWindow()
            CType(setWindow.Controls.Find("cmdSend", True)(0), Button).PerformClick()
            edit.Item6.CopyTo(bytes, edit.Item5)
            ProgramController.WaitFor(Function() m_objProgram.StoredBytes(edit.Item2).SequenceEqual(bytes) AndAlso Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
            Assert.Equal(bytes, m_objProgram.StoredBytes(edit.Item2))
            setWindow.Close()
            Assert.Equal(edit.Item4, OpenedSetTable(edit.Item1).Rows(0)(1).ToString)
            TheSetWindow().Close()
        Next
    End Sub

    ''' <summary>
    ''' Texts that read as their key: the Device menu's Light For No Feed Days (the item's key in
    ''' English), the Temperature And Humidity hot key's rows, System Parameters' and Hardware
    ''' Checklist's; the Natural hot key's labels stand in its cells, with no column headers
    ''' (Column1-Column4).
    ''' </summary>
    <Fact>
    Public Sub TheProsTextsReadAsEnglishNotAsTheirKeys()
        Dim menus As SolnoLio.clsControllerMenu = CType(GetType(cController).GetField("m_objControllerMenus", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), SolnoLio.clsControllerMenu)
        Assert.Equal("Light For No Feed Days", menus.MenuItemName("Device", "LightForNoFeedDays", modGlobals.config_set.global_set.languageIndex))
        Dim words As LanguageCollection = CType(GetType(cController).GetField("m_objLanguageControl", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), LanguageCollection)
        Assert.Equal({"Ammonia", "1st Brood Temperature", "RH Effect", "Proximity To Edge", "CO2 By Heater", "Low Wind Speed With Rain", "Wind And Rain", "Exists"},
                     {"HK_TempAndRHAmmonia", "HK_TempAndRH1stBroodTemperature", "Sys_VentLevels_Struct.RHEffect", "Sys_structCurtainCalibration.Prox2Edge",
                      "Sys_CO2_New.CO2ByHeater", "SetNatural.LowWindSpeedwithRain", "SetNatural.HeaderWindRain", "CARD_STATUS_EXIST"}.Select(Function(k) CStr(words(k))))
        Dim args As Object() = {CByte(modEnums.HotKey_E.Natural), Nothing}
        GetType(cControl_PlatinumPro).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_objControl, args)
        Assert.False(CType(args(1), SolnoLio.cTable).ShowColumnsHeader)
    End Sub

    ''' <summary>
    ''' Installation / Setup names its rows (version 3, wind speed and growing zones).
    ''' </summary>
    <Fact>
    Public Sub TheSetupRowsHaveTheirNames()
        Dim table As DataTable = OpenedTable("Setup")
        Assert.Equal(12, table.Rows.Count)
        Assert.Equal("Ventilation Mode", table.Rows(0)(0).ToString)
        Assert.Equal("Natural Ventilation", table.Rows(9)(0).ToString)
        Assert.Equal("No", table.Rows(9)(1).ToString)
    End Sub

    ''' <summary>
    ''' Installation / Relay Layout: the two relay cards of the main box (box 0; the setup names no
    ''' extension card) show each relay by its channel, the curtain on relay 1 with its normally
    ''' closed flag (its map record's card type) as the check box's Boolean.
    ''' </summary>
    <Fact>
    Public Sub TheRelayLayoutShowsEachRelayOnItsChannel()
        Dim table As DataTable = OpenedTable("Relay Layout")
        Assert.Equal(String.Join(",", Enumerable.Range(1, 16)), String.Join(",", table.Rows.Cast(Of DataRow)().Select(Function(r) r(0))))
        Assert.DoesNotContain("NONE", table.Rows(0)(1).ToString)
        Assert.Equal(New Object() {True, False}, {table.Rows(0)(3), table.Rows(8)(3)})
    End Sub

    ''' <summary>
    ''' Tools > Relays Test Screen Layout with the house in focus shows the layout of the house's
    ''' relay test; a saved one is shown again, kept in the file and used by the next relay test
    ''' (5 relays a row: relay 6 starts the second row).
    ''' </summary>
    <Fact>
    Public Sub TheRelayTestLayoutIsShownSavedAndUsed()
        FocusOnTheHouse()
        Dim form As New frmRelayTestLayoutConfig
        form.Show()
        Dim rows As Control = form.Controls.Find("cmbNumberOfRows", True)(0)
        Dim relays As Control = form.Controls.Find("cmbNumberOfRelays", True)(0)
        Assert.Equal({"4", "10"}, {rows.Text, relays.Text})
        rows.Text = "2"
        relays.Text = "5"
        CType(form.Controls.Find("btnSaveClose", True)(0), Button).PerformClick()
        form = New frmRelayTestLayoutConfig
        form.Show()
        Assert.Equal({"2", "5"}, {form.Controls.Find("cmbNumberOfRows", True)(0).Text, form.Controls.Find("cmbNumberOfRelays", True)(0).Text})
        form.Close()

        m_objControl.LoadRelayTest(False, False)
        Dim test As Form = CType(GetType(cController).GetField("m_frmRelaysTestLayout", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), Form)
        Dim panel As Control = test.Controls.Find("House_" & ID & "_RelayTestPanel", True)(0)
        Assert.True(panel.Controls("RelayContainer6").Top > panel.Controls("RelayContainer5").Top)
        test.Close()
    End Sub

    ''' <summary>
    ''' The main screen's buttons at its start (clsSite.LoadMainScreen) with no house in focus, as a
    ''' second connect leaves it (the main screen tab's change clears the focus): the first valid
    ''' house, the Pro, sets them (its relay test shown).
    ''' </summary>
    <Fact>
    Public Sub TheMainScreenButtonsFollowTheFirstHouseWithNoneInFocus()
        Dim site As Object = GetType(modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        CType(site.GetType.GetField("controllers_list").GetValue(site), LinkedList(Of cController)).AddFirst(m_objControl)
        Dim relay As ToolStripItem = m_objProgram.FormMember(Of ToolStripItem)("btnRelay")
        relay.Available = False
        GetType(modGlobals).Assembly.GetType("FarmNet.modMain").GetMethod("EnableDisableMainScreenMenuButton").Invoke(Nothing, Nothing)
        Assert.True(relay.Available)
    End Sub

    ''' <summary>
    ''' Installation / Analog Sensors on a house with no analog input card: the message, then no
    ''' table (and no exception opening it).
    ''' </summary>
    <Fact>
    Public Sub ATableOfACardNotInstalledGivesItsMessageOnly()
        FocusOnTheHouse()
        Dim shown As Boolean = False
        Dim closer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        shown = True
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        m_objControl.SetReferenceToRequestedControllerTable("INSTALLATION", "Analog Sensors", "Analog Sensors", New List(Of TableGridEventsHandlerDefinition))
        closer.Stop()
        Assert.True(shown)
        Assert.Null(modGlobals.TableObj)
        Assert.DoesNotContain("NullReference", Errors())
    End Sub

    Private Function OpenedTable(key As String, Optional menu As String = "INSTALLATION") As DataTable
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, key & ": " & m_objControl.ReadingTableProcessState().ToString & Errors())
        Return m_objProgram.FormMember(Of DataTable)("dt_tables")
    End Function

    ''' <summary>The window the Set button opens (modGlobals' set_form).</summary>
    Private Shared Function TheSetWindow() As Form
        Return CType(GetType(modGlobals).GetField("set_form", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Form)
    End Function

    ''' <summary>
    ''' A table of the menu (Device unless named) opened and its Set button clicked (Set_Refernce), until
    ''' the Set window shows the table read: the window's table.
    ''' </summary>
    Private Function OpenedSetTable(key As String, Optional menu As String = "DEVICE") As DataTable
        OpenedTable(key, menu)
        m_objControl.Set_Refernce(key)
        ProgramController.WaitFor(Function() TheSetWindow() IsNot Nothing AndAlso TheSetWindow().Visible AndAlso Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Return CType(CType(TheSetWindow(), Object).dt, DataTable)
    End Function

    ''' <summary>
    ''' The next start: the same signatures, so the configuration saved by the first load is
    ''' taken (no program configuration read); the house loads and builds its menus as the site
    ''' does (clsSite.LoadControllerSucceded).
    ''' </summary>
    <Fact>
    Public Sub AHouseLoadsAgainFromItsSavedConfiguration()
        Dim second As New cControl_PlatinumPro(m_objProgram.Communication.MessageAssembly)
        second.ControlNumber = ID
        second.ColumnIndexInMainScreenGrid = 1
        second.ControlType = ControllerType.PLATINUM_PRO
        second.IsBigEndian = False
        second.CtrlMemoryVersion = 26
        ' Firmware 6.01 (the version table).
        second.CtrlVerMajor = 6
        second.CtrlVerMinor = 1
        second.InitTablePreferencesBasicData()
        Dim commands As New XElement("CommandsSet")
        With second.ControllerInfo
            Utilities.GetControllerCommandsData(commands, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        second.CommandsData = commands
        second.CreateMainScreenObject()
        second.DefaultMainScreen(m_objMainScreen)
        Assert.True(second.GetControllerSignature(False, True))
        Assert.True(second.LoadControllerHardwareMap())
        Assert.True(second.LoadDevicesGroupDefinition())
        second.LoadIOMap()
        second.ReceiveOnce()
        Assert.True(second.LoadConfigProcessSucceded, "LoadConfigProcessSucceded" & Errors())
        second.LoadControlLanguageFromCSV()
        second.InitiateTablePreferences()
        second.ReadControllerExtraConfigurationData()
        second.InitControlerSpecailMembers()
        second.InitMainScreenTableData()
        Assert.True(second.BuildMenu(), "BuildMenu" & Errors())
        ' Its devices are those of the IO map saved by the first load (the curtain of the output map).
        Dim groups As DevicesGroupsManager.cDevicesGroupsManager = CType(GetType(cControl_PlatinumPro).GetField("m_objDevicesGroupsManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(second), DevicesGroupsManager.cDevicesGroupsManager)
        Assert.True(groups.AtLeastOneDeviceInGroupIsConnected("CurtainOpen", TypeOfIO.Outputs))
    End Sub

    ''' <summary>
    ''' The devices groups take their names from the language file's DeviceGroup_ rows (the Pro's
    ''' file has no device section): a device of output group 3 has its group's name.
    ''' </summary>
    <Fact>
    Public Sub TheDevicesGroupsHaveTheirNames()
        Dim groups As DevicesGroupsManager.cDevicesGroupsManager = CType(GetType(cControl_PlatinumPro).GetField("m_objDevicesGroupsManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), DevicesGroupsManager.cDevicesGroupsManager)
        Assert.NotEqual("", groups.GroupKeyName(3))
        Assert.NotEqual("", groups.GroupNameForDisplay(3))
    End Sub

    ''' <summary>
    ''' Installation / Curtain Setup (layout 3) opens for a house with a curtain (no message that
    ''' none is defined), its row read, edited and sent (the curtain and its sensor IDs, open and
    ''' close times, wind direction, stop fan).
    ''' </summary>
    <Fact>
    Public Sub TheCurtainSetupIsReadEditedAndSent()
        Dim bytes As New List(Of Byte)
        bytes.AddRange(BitConverter.GetBytes(&H1000103I))
        bytes.AddRange(BitConverter.GetBytes(-1I))
        For Each value As Short In {100S, 80S, 1S}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        bytes.Add(1)
        m_objProgram.StandIn.Controllers(ID).Tables(CURTAIN_SETUP).Bytes = bytes.ToArray()
        FocusOnTheHouse()
        Dim message As String = Nothing
        Dim closer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        message = f.Text
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        m_objControl.SetReferenceToRequestedControllerTable("INSTALLATION", "Curtain Setup", "Curtain Setup", New List(Of TableGridEventsHandlerDefinition))
        closer.Stop()
        Assert.Null(message)
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        Dim table As DataTable = m_objProgram.FormMember(Of DataTable)("dt_tables")
        Assert.Equal(1, table.Rows.Count)
        Assert.Equal("100", table.Rows(0)(3).ToString)
        table.Rows(0)(3) = "120"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(CShort(120), BitConverter.ToInt16(m_objProgram.StoredBytes(CURTAIN_SETUP), 8))
        Assert.Equal(&H1000103I, BitConverter.ToInt32(m_objProgram.StoredBytes(CURTAIN_SETUP), 0))
    End Sub

    ''' <summary>
    ''' The fans' air capacities (66: the fan's device ID and its capacity, a record a fan) are read
    ''' with the house, where the levels of ventilation look them up by the fan's ID, and
    ''' Installation / Fans Air Capacity shows them.
    ''' </summary>
    <Fact>
    Public Sub TheFansAirCapacityIsReadWithTheHouseAndShown()
        Dim bytes As New List(Of Byte)
        bytes.AddRange(BitConverter.GetBytes(&H1000103I))
        bytes.AddRange(BitConverter.GetBytes(1699.0F))
        m_objProgram.StandIn.Controllers(ID).Tables(FANS_AIR_CAPACITY).Bytes = bytes.ToArray()
        m_objControl.ReadControllerExtraConfigurationData()
        Dim config As cProgramConfigData = ProgramConfig
        Assert.Equal(1699.0F, config.FanCapacity(&H1000103I))
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("INSTALLATION", "Fans Air Capacity", "Fans Air Capacity", New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        ' Shown in the house's capacity unit (cfm: the controller's value / 1.699).
        Assert.Equal("1000", m_objProgram.FormMember(Of DataTable)("dt_tables").Rows(0)(1).ToString)
        ' The house keeps them as its global configuration.
        Dim configurator As ControllerConfiguration.clsControllerConfiguratorManager = CType(GetType(cControl_PlatinumPro).GetField("m_objConfigurator", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), ControllerConfiguration.clsControllerConfiguratorManager)
        Dim fans As Func(Of List(Of ControllerFanAirCapacityData)) = Function() TryCast(configurator.GetConfiguration(ConfigurationType.Global_configuration), List(Of ControllerFanAirCapacityData))
        ProgramController.WaitFor(Function() fans() IsNot Nothing)
        Assert.True(fans() IsNot Nothing, Errors())
        Assert.Equal(1699.0F, fans()(0).AirCapacity)
    End Sub

    ''' <summary>
    ''' Scale / General Settings read (Sexed), Installation / Setup, General Settings sent as Female
    ''' and read again: the controller's scale mode (the one its tables lay out by) is the one last
    ''' read, nothing is logged by UpdateVariables, and Installation / Fans Air Capacity then keeps
    ''' its fans as the house's global configuration.
    ''' </summary>
    <Fact>
    Public Sub TheScaleModeIsTheOneGeneralSettingsLastRead()
        OpenedTable("General Settings", "SCALE")
        OpenedTable("Setup")
        Dim table As DataTable = OpenedTable("General Settings", "SCALE")
        Assert.Equal("Sexed", table.Rows(0)(1).ToString)
        table.Rows(0)(1) = "Female"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(CByte(ScaleMode.FEMALE), m_objProgram.StoredBytes(58)(0))
        OpenedTable("General Settings", "SCALE")
        Assert.Equal(ScaleMode.FEMALE, m_objControl.ScaleMode)
        OpenedTable("Fans Air Capacity")
        Assert.IsType(Of List(Of ControllerFanAirCapacityData))(CType(m_objControl.TablesPreferencesInitiatorObj.Configurator, ControllerConfiguration.clsControllerConfiguratorManager).GetConfiguration(ConfigurationType.Global_configuration))
        Assert.DoesNotContain("UpdateVariables", Errors())
    End Sub

    ''' <summary>
    ''' Device / Levels Of Ventilation (153: 12 bytes, then a level's diff, on, off and its fan's
    ''' ID, mode and speed) with Exhaust Fan 1 (group 9) on relay 2 and its air capacity: a click in
    ''' level 4's fan cell shows the fan's next mode, Continues, with its capacity and chill range,
    ''' and Send writes that mode.
    ''' </summary>
    <Fact>
    Public Sub ALevelsOfVentilationFanClickShowsTheNewModeAndSendsIt()
        Dim fan As Integer = 9 Or (DeviceIOType.Relay << 24)
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {0, &H50, &HA1, &H58, 2, 0, 0, 0, &H20, &H50, &HA1, &H58}
        tables(33).Bytes = tables(33).Bytes.Concat(New Byte() {9, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY}).ToArray()
        tables(28).Bytes = tables(28).Bytes.Concat(BitConverter.GetBytes(fan)).Concat(New Byte() {2, 0, 0, 0, 1, 0, 0, 0, RelayCardType.MULTI_RELAY, CARD_KIND.RELAY_CARD, 0, 0, 0, 0, 0, 0, 0, 0}).ToArray()
        tables(FANS_AIR_CAPACITY).Bytes = BitConverter.GetBytes(fan).Concat(BitConverter.GetBytes(5000.0F)).ToArray()
        Dim levels As New List(Of Byte)(New Byte(11) {})
        For level As Integer = 1 To 30
            levels.AddRange(New Byte(7) {})
            levels.AddRange(BitConverter.GetBytes(fan).Concat(New Byte() {0, 0}))
        Next
        tables(153).Bytes = levels.ToArray()
        Assert.True(m_objControl.GetControllerSignature(True) AndAlso m_objControl.LoadDevicesGroupDefinition() AndAlso m_objControl.LoadIOMap(), Errors())
        m_objControl.LoadControlLanguageFromCSV()
        m_objControl.ReadControllerExtraConfigurationData()
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("DEVICE", "Levels Of Ventilation", "Levels Of Ventilation", m_objProgram.FormMember(Of List(Of TableGridEventsHandlerDefinition))("m_objListSettingTablesGridEventRequest"))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        Dim level4 As DataGridViewRow = m_objProgram.FormMember(Of DataGridView)("dogGrid").Rows(3)
        Assert.Equal("0", level4.Cells(5).Value.ToString)
        m_objProgram.MainForm.GetType().GetMethod("CheckForRequestForGridEvent", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(m_objProgram.MainForm, {DataGridViewEvents.CellClick, New DataGridViewCellEventArgs(4, 3)})
        Assert.Equal("5000", level4.Cells(5).Value.ToString)
        Assert.Equal("Infinity-Infinity", level4.Cells(6).Value.ToString)
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(CByte(PlatinumPro.LevelsOfVentilationNew.FanCycleState.Continues), m_objProgram.StoredBytes(153)(12 + 3 * 14 + 12))
    End Sub

    ''' <summary>
    ''' Control / System Parameters in the precision vent mode (the program configuration's 0):
    ''' its set points read and shown (memory version 26: the Ver7 vent and curtain levels, the
    ''' water on demand valve), the offset and the flush pressure edited and the set points sent.
    ''' </summary>
    <Fact>
    Public Sub SystemParametersShowsAndSendsItsSetPoints()
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("CONTROL", "System Parameters", "System Parameters", New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        Dim table As DataTable = m_objProgram.FormMember(Of DataTable)("dt_tables")
        Dim row As Func(Of String, DataRow) = Function(key) table.Rows.Cast(Of DataRow)().First(Function(r) r(2).ToString = key)
        row("Sys_TempCurve_Struct.Offset")(1) = "1.5"
        row("m_structSysWaterOnDemand.FlushPressure")(1) = "2.5"
        m_objProgram.SendTable(m_objControl)
        ' The temperature curve set point (101) after its four bytes; the valve's pressure (239) in
        ' the controller's unit (PressureToTransmit: about a hundred times the shown one), its valve
        ' kept.
        Assert.Equal(1.5F, BitConverter.ToSingle(m_objProgram.StoredBytes(101), 4))
        Assert.InRange(BitConverter.ToSingle(m_objProgram.StoredBytes(WATER_ON_DEMAND), 0), 249.0F, 251.0F)
        Assert.Equal(74 Or (1 << 8) Or (1 << 24), BitConverter.ToInt32(m_objProgram.StoredBytes(WATER_ON_DEMAND), 4))
    End Sub

    ''' <summary>
    ''' System Parameters shows the cool pad set point (106, layout 1: flush duration, minimum level,
    ''' flush time, temperature and humidity hysteresis, pad difference) in its rows: the temperature
    ''' hysteresis row its own value, not the humidity's (which a send then wrote into it).
    ''' </summary>
    <Fact>
    Public Sub SystemParametersShowsTheCoolPadsTemperatureHysteresis()
        Dim bytes(1023) As Byte
        BitConverter.GetBytes(0.5F).CopyTo(bytes, 4)
        BitConverter.GetBytes(3.0F).CopyTo(bytes, 8)
        m_objProgram.StandIn.Controllers(ID).Tables(106).Bytes = bytes
        Dim table As DataTable = OpenedTable("System Parameters", "CONTROL")
        Dim row As Func(Of String, String) = Function(key) table.Rows.Cast(Of DataRow)().First(Function(r) r(2).ToString = key)(1).ToString
        Assert.Equal({"0.5", "3"}, {row("Sys_CoolPad_Struct.Cool_Temp_Hyst"), row("Sys_CoolPad_Struct.Cool_Hum_Hyst")})
    End Sub

    ''' <summary>
    ''' A house whose water on demand set point names no valve (-1) shows and sends System
    ''' Parameters; the flush pressure and valve, not edited, go back as read.
    ''' </summary>
    <Fact>
    Public Sub SystemParametersWithNoValveSendsItsUneditedValuesAsRead()
        Dim bytes As Byte() = BitConverter.GetBytes(1.5F).Concat(BitConverter.GetBytes(-1)).ToArray()
        m_objProgram.StandIn.Controllers(ID).Tables(WATER_ON_DEMAND).Bytes = bytes.ToArray()
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("CONTROL", "System Parameters", "System Parameters", New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        m_objProgram.FormMember(Of DataTable)("dt_tables").Rows.Cast(Of DataRow)().First(Function(r) r(2).ToString = "Sys_TempCurve_Struct.Offset")(1) = "1.5"
        m_objProgram.SendTable(m_objControl)
        Assert.Equal(1.5F, BitConverter.ToSingle(m_objProgram.StoredBytes(101), 4))
        Assert.Equal(bytes, m_objProgram.StoredBytes(WATER_ON_DEMAND))
    End Sub

    ''' <summary>
    ''' The water on demand set point (239, the Set window of Water On Demand) naming a valve the
    ''' house does not have (valve 5) shows NONE in its valve row rather than failing the table.
    ''' </summary>
    <Fact>
    Public Sub TheWaterOnDemandSetPointShowsAnUnknownValveAsNone()
        Dim valve5 As Integer = 74 Or (5 << 8) Or (1 << 24)
        m_objProgram.StandIn.Controllers(ID).Tables(WATER_ON_DEMAND).Bytes = BitConverter.GetBytes(1.5F).Concat(BitConverter.GetBytes(valve5)).ToArray()
        Dim factory As Object = GetType(cControl_PlatinumPro).GetField("m_objTablesFactory", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl)
        Dim table As SolnoLio.cTable = CType(factory.CreateTable("SET POINT", "WaterOnDemand"), SolnoLio.cTable)
        m_objControl.InitializeRequestedTableObject(table, "WaterOnDemand")
        Assert.True(table.ReadData(ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal(m_objControl.LanguageControl("PP_NONE").ToString, dg_table(1, 1).ToString)
    End Sub

    ''' <summary>
    ''' In the standard vent mode, memory version 26, the grid's attic rows come from the Ver7 vent
    ''' and curtain set point (110); the stand-in's fans are none (-1): the second pressure fan
    ''' (105, after two floats) and the attic stop fan (110, after the zone inlet and two floats).
    ''' </summary>
    <Fact>
    Public Sub SystemParametersShowsItsStandardVentModeLayout()
        FocusOnTheHouse()
        Dim setup As cProgramConfigData = ProgramConfig
        setup.VentMode = VentMode.STANDARD
        m_objControl.InitiateTablePreferences()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        For Each fan As Tuple(Of Integer, Integer) In {Tuple.Create(105, 8), Tuple.Create(110, 22)}
            Dim bytes(1023) As Byte
            BitConverter.GetBytes(-1).CopyTo(bytes, fan.Item2)
            tables(fan.Item1).Bytes = bytes
        Next
        m_objControl.SetReferenceToRequestedControllerTable("CONTROL", "System Parameters", "System Parameters", New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Dim atticStopFan As Func(Of DataRow) = Function() m_objProgram.FormMember(Of DataTable)("dt_tables").Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) r(2).ToString = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
        ProgramController.WaitFor(Function() atticStopFan() IsNot Nothing)
        Assert.True(atticStopFan() IsNot Nothing, Errors())
        Assert.Equal(m_objControl.LanguageControl("PP_NONE").ToString, atticStopFan()(1).ToString)
    End Sub

    ''' <summary>
    ''' Control / Min/Max Level opens the table its level control (the program configuration's
    ''' byte 12) picks, with the stand-in's values: by day with the curve (1) or by time (2).
    ''' </summary>
    <Fact>
    Public Sub MinMaxLevelOpensTheTableItsLevelControlPicks()
        FocusOnTheHouse()
        Dim setup As cProgramConfigData = ProgramConfig
        ' Record 1 of each (record 0 is not shown): day 8, levels 3 to 7 (31: day, cold minimum,
        ' minimum, maximum, a spare byte); from 06:00, levels 4 to 6 (32: minimum, maximum, from).
        Dim byDay(185) As Byte
        byDay(6) = 8 : byDay(9) = 3 : byDay(10) = 7
        m_objProgram.StandIn.Controllers(ID).Tables(31).Bytes = byDay
        Dim byTime(123) As Byte
        byTime(4) = 4 : byTime(5) = 6 : byTime(6) = 104 : byTime(7) = 1
        m_objProgram.StandIn.Controllers(ID).Tables(32).Bytes = byTime
        For Each level As Tuple(Of LevelControl, String, String) In {Tuple.Create(LevelControl.DayCurve, "MinMaxLevelDay", "8,3,7"), Tuple.Create(LevelControl.TimeCurve, "MinMaxLevelByTime", "06:00,4,6")}
            setup.LevelControl = level.Item1
            m_objControl.SetReferenceToRequestedControllerTable("CONTROL", "Min/Max Level", "Min/Max Level", New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
            Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, level.Item2 & ": " & m_objControl.ReadingTableProcessState().ToString & Errors())
            Assert.Equal(level.Item2, modGlobals.TableObj.GetType.Name)
            ' The table timer shows the table once read (its first row: day or from, minimum, maximum).
            Dim table As DataTable = m_objProgram.FormMember(Of DataTable)("dt_tables")
            Dim firstRow As Func(Of String) = Function() If(table.Rows.Count = 0, "", String.Join(",", table.Rows(0).ItemArray.Take(3)))
            ProgramController.WaitFor(Function() firstRow() = level.Item3)
            Assert.Equal(level.Item3, firstRow())
        Next
    End Sub

    ''' <summary>
    ''' Management / Bird Inventory (12, memory version 26: mortality, culled, moved and initial,
    ''' each male, female and total, an Int32 each) shows each field from its own bytes, and the
    ''' added mortality (male 5, female 3) and male culled (2) go out in their own bytes, the totals
    ''' with them, the rest as read.
    ''' </summary>
    <Fact>
    Public Sub TheBirdInventoryShowsAndSendsEachFieldInItsOwnBytes()
        Dim bytes(1023) As Byte
        Dim values As Integer() = {11, 12, 13, 21, 22, 23, 31, 32, 33, 1000, 2000, 3000}
        Buffer.BlockCopy(values, 0, bytes, 0, 48)
        m_objProgram.StandIn.Controllers(ID).Tables(12).Bytes = bytes.ToArray()
        Dim table As DataTable = OpenedTable("Bird Inventory", "MANAGEMENT")
        Dim shown As Func(Of String) = Function() If(table.Rows.Count < 9, "", String.Join(";", {3, 5, 6, 7, 8}.Select(Function(r) String.Join(",", table.Rows(r).ItemArray.Skip(1)))))
        ProgramController.WaitFor(Function() shown().StartsWith("1000"))
        Assert.Equal("1000,2000,3000;11,12,13;21,22,23;31,32,33;937,1934,2931", shown())
        table.Rows(0)(1) = "5" : table.Rows(0)(2) = "3" : table.Rows(1)(1) = "2"
        m_objProgram.SendTable(m_objControl)
        Buffer.BlockCopy(New Integer() {5, 3, 31, 2, 0, 45, 0, 0, 63}, 0, bytes, 0, 36)
        Assert.Equal(bytes, m_objProgram.StoredBytes(12))
    End Sub

    ''' <summary>
    ''' The History menu's table shown in the grid: its property table gives the controller's
    ''' current record index (3).
    ''' </summary>
    Private Function ShowHistory(key As String, propertyCommand As Integer) As DataTable
        Dim properties As New List(Of Byte)
        properties.AddRange(BitConverter.GetBytes(&H1111I))
        properties.AddRange(BitConverter.GetBytes(&H2222I))
        properties.AddRange(BitConverter.GetBytes(3I))
        m_objProgram.StandIn.Controllers(ID).Tables(propertyCommand).Bytes = properties.ToArray()
        FocusOnTheHouse()
        m_objControl.SetReferenceToRequestedControllerTable("HISTORY", key, key, New List(Of TableGridEventsHandlerDefinition))
        Dim table As DataTable = Nothing
        ProgramController.WaitFor(Function()
                                      table = m_objProgram.FormMember(Of DataTable)("dt_tables")
                                      Return table IsNot Nothing AndAlso table.Rows.Count > 0
                                  End Function)
        Assert.True(table IsNot Nothing AndAlso table.Rows.Count > 0, key & Errors())
        Return table
    End Function

    ''' <summary>
    ''' The site's house in focus, as clsSite sets it once the house is loaded, and the Setting
    ''' button's table screen in place of the main screen.
    ''' </summary>
    Private Sub FocusOnTheHouse()
        Dim site As Object = GetType(modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Dim houses As LinkedList(Of cController) = CType(site.GetType.GetField("controllers_list").GetValue(site), LinkedList(Of cController))
        site.GetType.GetField("m_objHouseInFocus").SetValue(site, houses.AddFirst(m_objControl))
        ' Its settings tab, as the site adds it for a house it has loaded (the table screen lays out
        ' its grid on it).
        Dim addTab As MethodInfo = site.GetType.GetMethod("UpdateSettingTabs", BindingFlags.Instance Or BindingFlags.NonPublic)
        addTab.Invoke(site, {CInt(ID), [Enum].Parse(addTab.GetParameters()(1).ParameterType, "AddTab")})
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
    End Sub

    ''' <summary>
    ''' The house's program configuration (cControl_PlatinumPro.m_objProgramConfigData).
    ''' </summary>
    Private ReadOnly Property ProgramConfig As cProgramConfigData
        Get
            Return CType(GetType(cControl_PlatinumPro).GetField("m_objProgramConfigData", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), cProgramConfigData)
        End Get
    End Property

    Private Shared Function Errors() As String
        Dim text As String = ""
        If IO.Directory.Exists(modConsts.LogsFolder) Then
            For Each f As String In IO.Directory.GetFiles(modConsts.LogsFolder, "*", IO.SearchOption.AllDirectories)
                text &= String.Join(vbLf, IO.File.ReadAllLines(f).Where(Function(l) (l.Contains("ERROR") OrElse l.Contains(" at ")) AndAlso Not l.Contains("MyCol") AndAlso Not l.Contains("KeyNotFound") AndAlso Not l.Contains("get_Item")).Take(40)) & vbLf
            Next
        End If
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objProgram.Dispose()
    End Sub

    ''' <summary>
    ''' Device / Feed Scale Program, Set with advance feed (270 byte 40) and two inter-hopper augers
    ''' (Sys_FeedMixingFilling 298: maximum portion, stop band, each auger's feed rate, tare, each
    ''' auger's first-line and last-line times and gaps, not empty time, valve close, maximum auger
    ''' time, optimizer): each row shows its own bytes, Max Auger Time 7 and Feed Tare 300 go out in
    ''' theirs only, and the window opened again shows them.
    ''' </summary>
    <Fact>
    Public Sub TheFeedMixingFillingSetWindowShowsAndSendsEachFieldInItsBytes()
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        ' New signatures: a group of two inter-hopper augers and advance feed.
        tables(4).Bytes = {0, &H50, &HA1, &H58, &H40, &H50, &HA1, &H58, &H20, &H50, &HA1, &H58}
        tables(270).Bytes(40) = 1
        tables(33).Bytes = tables(33).Bytes.Concat(New Byte() {37, 0, 2, 0, OutputDeviceTypeIs.IS_RELAY}).ToArray()
        Assert.True(m_objControl.GetControllerSignature(True), Errors())
        Assert.True(m_objControl.LoadControllerHardwareMap(), Errors())
        Assert.True(m_objControl.LoadDevicesGroupDefinition(), Errors())
        Assert.True(m_objControl.LoadIOMap(), Errors())
        m_objControl.LoadControlLanguageFromCSV()
        m_objControl.ReceiveOnce()
        ' 15 bytes and 10 an auger: 12, 1.5, 100, 200; 9, 11 ... 17; valve close 3, max auger 4, optimizer 1.
        Dim bytes As List(Of Byte) = {12.0F, 1.5F, 100.0F, 200.0F}.SelectMany(Function(v) BitConverter.GetBytes(v)).Concat({9S, 11S, 12S, 13S, 14S, 15S, 16S, 17S}.SelectMany(Function(v) BitConverter.GetBytes(v))).Concat(New Byte() {3, 4, 1}).ToList()
        tables(298).Bytes = bytes.ToArray()
        Dim table As DataTable = OpenedSetTable("Feed Scale Program")
        Assert.Equal("12,4,17,1.5,3,9,100,11,13,15,200,12,14,16", String.Join(",", {1, 2, 3, 4, 6, 7, 9, 10, 11, 12, 14, 15, 16, 17}.Select(Function(row) table.Rows(row)(1))))
        table.Rows(2)(1) = "7"
        table.Rows(7)(1) = "300"
        Dim setWindow As Form = TheSetWindow()
        CType(setWindow.Controls.Find("cmdSend", True)(0), Button).PerformClick()
        bytes(33) = 7 : bytes(16) = 44 : bytes(17) = 1
        ProgramController.WaitFor(Function() m_objProgram.StoredBytes(298).SequenceEqual(bytes) AndAlso Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.Equal(bytes, m_objProgram.StoredBytes(298))
        setWindow.Close()
        table = OpenedSetTable("Feed Scale Program")
        Assert.Equal("7,300", table.Rows(2)(1).ToString & "," & table.Rows(7)(1).ToString)
        TheSetWindow().Close()
    End Sub

End Class
