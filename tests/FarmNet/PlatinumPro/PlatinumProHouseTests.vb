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
    Private Const MORTALITY_HISTORY As Integer = 88
    Private Const HISTORY_VIEW_PROPERTY As Integer = 177
    Private Const HISTORY_SETUP As Integer = 45
    Private Const HISTORY_VIEW As Integer = 151

    Private ReadOnly m_objProgram As ProgramController
    Private ReadOnly m_objControl As cControl_PlatinumPro
    Private ReadOnly m_objMainScreen As clsMainScreenParametersManager

    Public Sub New()
        ' The cards (14), output and input groups (33, 35) and the output map (28) of the
        ' configuration download test; the rest 1024 bytes.
        Dim sizes As New Dictionary(Of Integer, Integer) From {{4, 12}, {14, 22}, {33, 10}, {35, 5}, {28, 22}, {NIPPLE_FLUSH, 80}, {HISTORY_PROPERTY, 12}, {HISTORY_VIEW_PROPERTY, 12}}
        ' The history records: temperature 16 bytes, mortality 60 (layout 2), History View 10 (the
        ' index and the three items History Setup selects).
        Dim recordSizes As New Dictionary(Of Integer, Integer) From {{TEMPERATURE_HISTORY, 16}, {MORTALITY_HISTORY, 60}, {HISTORY_VIEW, 10}}
        Dim controller As XElement = <Controller ID=<%= ID %> Type="20" ProtocolVersion="515" SubType="0" BigEndian="false"/>
        For intCommand As Integer = 2 To 300
            Dim intSize As Integer = If(sizes.ContainsKey(intCommand), sizes(intCommand), 1024)
            controller.Add(<Table Command=<%= intCommand %> Size=<%= intSize %> RecordSize=<%= If(recordSizes.ContainsKey(intCommand), recordSizes(intCommand), 1) %>/>)
        Next
        m_objProgram = New ProgramController(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        Dim tables = m_objProgram.StandIn.Controllers(ID).Tables
        tables(4).Bytes = {1, 0, 0, 0, 2, 0, 0, 0, 3, 0, 0, 0}
        tables(14).Bytes = {1, 0, 0, 0, CARD_KIND.RELAY_CARD, 0, 1, 0, 8, RelayCardType.MULTI_RELAY, 0,
                            9, 0, 0, 0, CARD_KIND.RELAY_CARD, 1, 1, 1, 8, RelayCardType.NORMALY_CLOSE, 0}
        tables(33).Bytes = {3, 0, 10, 0, OutputDeviceTypeIs.IS_RELAY, 4, 0, 2, 0, OutputDeviceTypeIs.IS_RELAY_OR_ANALOG_OUT}
        tables(35).Bytes = {0, 0, 6, 0, InputDeviceTypeIs.IS_ANALOG_IN}

        ' clsSite: CreateControllerObject, the version, InitController.
        m_objControl = New cControl_PlatinumPro(m_objProgram.Communication.MessageAssembly)
        m_objControl.ControlNumber = ID
        m_objControl.ColumnIndexInMainScreenGrid = 1
        m_objControl.ControlType = ControllerType.PLATINUM_PRO
        m_objControl.IsBigEndian = False
        m_objControl.CtrlMemoryVersion = 26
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
    ''' Installation / Setup takes its layout version from the shipped file (version 3: one row a
    ''' setting, the feed area included) and shows the controller's units.
    ''' </summary>
    <Fact>
    Public Sub TheSetupTableShowsItsRows()
        FocusOnTheHouse()
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
        m_objControl.SetReferenceToRequestedControllerTable("INSTALLATION", "Setup", "Setup", New List(Of TableGridEventsHandlerDefinition))
        ProgramController.WaitFor(Function() Not modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled)
        Assert.True(m_objControl.ReadingTableProcessState() = ReadWriteTablesStates.READING_DATA_DONE, m_objControl.ReadingTableProcessState().ToString & Errors())
        Assert.Equal(12, m_objProgram.FormMember(Of DataTable)("dt_tables").Rows.Count)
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
        m_objProgram.FormMember(Of Control)("SettingTablesScreenPanel").Visible = True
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
                text &= String.Join(vbLf, IO.File.ReadAllLines(f).Where(Function(l) (l.Contains("ERROR") OrElse l.Contains(" at ")) AndAlso Not l.Contains("MyCol") AndAlso Not l.Contains("KeyNotFound") AndAlso Not l.Contains("get_Item")).Take(40)) & vbLf
            Next
        End If
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objProgram.Dispose()
    End Sub

End Class
