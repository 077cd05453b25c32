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
    Private Const WATER_ON_DEMAND As Integer = 239

    Private ReadOnly m_objProgram As ProgramController
    Private ReadOnly m_objControl As cControl_PlatinumPro
    Private ReadOnly m_objMainScreen As clsMainScreenParametersManager

    Public Sub New()
        ' The cards (14), output and input groups (33, 35) and the output map (28) of the
        ' configuration download test; the rest 1024 bytes.
        Dim sizes As New Dictionary(Of Integer, Integer) From {{4, 12}, {14, 22}, {33, 15}, {35, 5}, {28, 22}, {NIPPLE_FLUSH, 80}, {HISTORY_PROPERTY, 12}, {WATER_ON_DEMAND, 8}}
        Dim controller As XElement = <Controller ID=<%= ID %> Type="20" ProtocolVersion="515" SubType="0" BigEndian="false"/>
        For intCommand As Integer = 2 To 320
            Dim intSize As Integer = If(sizes.ContainsKey(intCommand), sizes(intCommand), 1024)
            controller.Add(<Table Command=<%= intCommand %> Size=<%= intSize %> RecordSize=<%= If(intCommand = TEMPERATURE_HISTORY, 16, 1) %>/>)
        Next
        ' The version table: memory version 26, controller type 4, firmware 6.01.
        controller.Add(<Table Command="1" Size="6" Data="1A0400010600"/>)
        m_objProgram = New ProgramController(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {1, 0, 0, 0, 2, 0, 0, 0, 3, 0, 0, 0}
        tables(14).Bytes = {1, 0, 0, 0, CARD_KIND.RELAY_CARD, 0, 1, 0, 8, RelayCardType.MULTI_RELAY, 0,
                            9, 0, 0, 0, CARD_KIND.RELAY_CARD, 1, 1, 1, 8, RelayCardType.NORMALY_CLOSE, 0}
        ' Output groups 3 and 4 and the water on demand valves (74, the DeviceGroup_ row of WaterOnDemand).
        tables(33).Bytes = {3, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, 4, 0, 2, 0, OutputDeviceTypeIs.IS_RELAY_OR_ANALOG_OUT, 74, 0, 2, 0, OutputDeviceTypeIs.IS_DEVICE}
        ' The output map: valve 1 of water on demand on a valves card; the set point names it.
        Dim valve As Integer = 74 Or (1 << 8) Or (1 << 24)
        Dim map As New List(Of Byte)(BitConverter.GetBytes(valve))
        For Each value As Short In {1, 2, 3, 0}
            map.AddRange(BitConverter.GetBytes(value))
        Next
        map.AddRange({CByte(2), CByte(CARD_KIND.VALVES_CARD)})
        map.AddRange(New Byte(7) {})
        tables(28).Bytes = map.ToArray()
        tables(WATER_ON_DEMAND).Bytes = BitConverter.GetBytes(1.5F).Concat(BitConverter.GetBytes(valve)).ToArray()
        tables(35).Bytes = {0, 0, 6, 0, InputDeviceTypeIs.IS_ANALOG_IN}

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
        Dim commands As New XElement("CommandsSet")
        With m_objControl.ControllerInfo
            Utilities.GetControllerCommandsData(commands, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        m_objControl.CommandsData = commands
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
        FocusOnTheHouse()

        ' The house in focus: the program's table timer shows the table once read
        ' (READING_NONE_HISTROY_DONE is READING_DATA_DONE).
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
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
        ' The History button: the table screen in place of the main screen.
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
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
    ''' Control / Temperature Curve and Humidity Treatment and the Curve hot key read and convert
    ''' with the sizes of the shipped DB\ControllersCommands.DB (each table's structure).
    ''' </summary>
    <Fact>
    Public Sub TheControlTablesAndAHotKeyReadWithTheShippedSizes()
        FocusOnTheHouse()
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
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
    ''' Control / System Parameters in the precision vent mode (the program configuration's 0):
    ''' its set points read and shown (memory version 26: the Ver7 vent and curtain levels, the
    ''' water on demand valve), the offset and the flush pressure edited and the set points sent.
    ''' </summary>
    <Fact>
    Public Sub SystemParametersShowsAndSendsItsSetPoints()
        FocusOnTheHouse()
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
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
    ''' Control / Min/Max Level opens the table its level control (the program configuration's
    ''' byte 12) picks, with the stand-in's values: by day with the curve (1) or by time (2).
    ''' </summary>
    <Fact>
    Public Sub MinMaxLevelOpensTheTableItsLevelControlPicks()
        FocusOnTheHouse()
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
        Dim setup As cProgramConfigData = CType(GetType(cControl_PlatinumPro).GetField("m_objProgramConfigData", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(m_objControl), cProgramConfigData)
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
    ''' The site's house in focus, as clsSite sets it once the house is loaded.
    ''' </summary>
    Private Sub FocusOnTheHouse()
        Dim site As Object = GetType(modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Dim houses As LinkedList(Of cController) = CType(site.GetType.GetField("controllers_list").GetValue(site), LinkedList(Of cController))
        site.GetType.GetField("m_objHouseInFocus").SetValue(site, houses.AddFirst(m_objControl))
        ' Its settings tab, as the site adds it for a house it has loaded (the table screen lays out
        ' its grid on it).
        Dim addTab As MethodInfo = site.GetType.GetMethod("UpdateSettingTabs", BindingFlags.Instance Or BindingFlags.NonPublic)
        addTab.Invoke(site, {CInt(ID), [Enum].Parse(addTab.GetParameters()(1).ParameterType, "AddTab")})
    End Sub

    Private Shared Function Errors() As String
        Dim text As String = ""
        If IO.Directory.Exists(modConsts.LogsFolder) Then
            For Each f As String In IO.Directory.GetFiles(modConsts.LogsFolder, "*", IO.SearchOption.AllDirectories)
                text &= String.Join(vbLf, IO.File.ReadAllLines(f).Where(Function(l) l.Contains("ERROR") OrElse l.Contains(" at ")).Take(40)) & vbLf
            Next
        End If
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objProgram.Dispose()
    End Sub

End Class
