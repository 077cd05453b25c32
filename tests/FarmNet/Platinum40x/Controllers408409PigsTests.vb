Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Communication
Imports DalnoMex
Imports Xunit

''' <summary>
''' The program's own controller classes for the 4.08, 4.09 and pig controllers against the
''' controller stand-in: the main form runs, and the house is made as clsSite makes it (a
''' cControl2_23 on the communication's MessageAssembly, its version read, the Platinum class the
''' site picks for it, the commands data, ReceiveOnce and the rest of LoadControllerSucceded). The
''' jobs then run as the main form asks for them: the main screen read, a settings table opened
''' from its menu, edited in the grid and sent, a history table shown and charted.
''' </summary>
Public MustInherit Class PlatinumHouseRun
    Implements IDisposable

    Protected Const CONTROLLER_ID As Byte = 7
    ''' <summary>
    ''' The 4.0x history reads its property table first (cControl_403's DailyHistoryPropertyTable,
    ''' command 178: master and table signatures, the controller's current record index).
    ''' </summary>
    Protected Const HISTORY_PROPERTY As Integer = 178
    Protected Const MAIN_SCREEN As Integer = 121
    Protected Const MAIN_SCREEN_SIZE As Integer = 224

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "p40x_" & Guid.NewGuid().ToString("N")) & "\"
    Private ReadOnly m_objEventManager As New clsEventsManager
    Protected m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    Private m_frmMain As Form
    Protected Control As FarmNet.cController

    ''' <summary>
    ''' The stand-in holds the tables the program's DB (ControllersCommands.DB) gives the
    ''' controller's version, with their sizes.
    ''' </summary>
    Protected Sub New(controllerType As ControllerType, version As Integer())
        Start(controllerType, version)
    End Sub

    ''' <summary>For a test class that picks the model in each test (Start).</summary>
    Protected Sub New()
    End Sub

    Protected Sub Start(controllerType As ControllerType, version As Integer())
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        modConsts.OfflineFolder = m_strFolder & "Offline\"
        modConsts.SkinFolder = m_strFolder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        For Each strDir As String In {modConsts.SettingFolder, modConsts.HistoryFolder, modConsts.LogsFolder}
            Directory.CreateDirectory(strDir)
        Next
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", "DB", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        File.WriteAllText(modConsts.SettingFolder & "Config.xml",
            "<?xml version=""1.0""?><Config><global_set><languageIndex>ENGLISH</languageIndex></global_set></Config>")
        m_frmMain = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
        m_frmMain.Show()
        Application.DoEvents()

        ' Version table (1): the communication version, then the software version (major, minor,
        ' revision in its upper bytes).
        Dim versionBytes As Byte() = {0, 0, CByte(version(2)), CByte(version(1)), CByte(version(0)), 0}
        Dim standIn As XElement = <Controller ID=<%= CONTROLLER_ID %> Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                                      <Table Command="1" Size="6" Data=<%= BitConverter.ToString(versionBytes).Replace("-", "") %>/>
                                  </Controller>
        Dim commands As New XElement("CommandsSet")
        Utilities.GetControllerCommandsData(commands, controllerType, CShort(version(0)), CShort(version(1)), CShort(version(2)), 0)
        For Each command As XElement In commands.Elements()
            standIn.Add(<Table Command=<%= command.Name.LocalName.Replace("Command_", "") %> Size=<%= command.<Size>.Value %>/>)
        Next
        m_objStandIn = New ControllerStandIn.StandIn(<ControllerStandIn Address="127.0.0.1" Port="0"><%= standIn %></ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)

        ' clsSite.CreateControllerObject
        Control = New FarmNet.cControl2_23(m_objCommunication.MessageAssembly)
        If controllerType = ControllerType.Platinum3_23_AC2000Pigs Then Control = New FarmNet.cControl_PlatinumPigs(Control)
        Control.ControlNumber = CONTROLLER_ID
        Control.ColumnIndexInMainScreenGrid = 1
        Control.ControlType = controllerType
        Control.IsBigEndian = False
        ' clsSite.SetControllerVersion
        Assert.True(Control.SetControllerVersion(False))
        Control.InitTablePreferencesBasicData()
        ' clsSite.InitController
        Dim args As Object() = {Control}
        Site.GetType().GetMethod("SetPlatinumSupportObject", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Site, args)
        Control = CType(args(0), FarmNet.cController)
        ' clsSite.LoadControllerCommandsData
        Dim root As New XElement("CommandsSet")
        With Control.ControllerInfo
            Utilities.GetControllerCommandsData(root, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        Control.CommandsData = root
        Control.CreateMainScreenObject()
        Control.DefaultMainScreen(New clsMainScreenParametersManager(modConsts.LanguageFolder & "LanguageMainScreen.CSV", Lang.ENGLISH))
        Control.SetReferenceOFSensorsDBManager(FarmNet.modGlobals.g_objSensorsDBManager)
        ' LoadControllerData, then LoadControllerSucceded
        Control.CheckPassword()
        Control.ReceiveOnce()
        Control.LoadControlLanguageFromCSV()
        Control.InitiateTablePreferences()
        Control.ReadControllerExtraConfigurationData()
        Control.InitControlerSpecailMembers()
        Control.InitMainScreenTableData()
        Control.BuildMenu()
        ' The farm's one house in the site's list and in focus, with its settings tab, as the site
        ' adds them for a house it has loaded (the table screen lays out its grid on the tab).
        Dim houses As LinkedList(Of FarmNet.cController) = CType(Site.GetType.GetField("controllers_list").GetValue(Site), LinkedList(Of FarmNet.cController))
        houses.Clear()
        Site.m_objHouseInFocus = houses.AddFirst(Control)
        Dim addTab As MethodInfo = Site.GetType.GetMethod("UpdateSettingTabs", BindingFlags.Instance Or BindingFlags.NonPublic)
        addTab.Invoke(Site, {CInt(CONTROLLER_ID), [Enum].Parse(addTab.GetParameters()(1).ParameterType, "AddTab")})
    End Sub

    Protected Shared ReadOnly Property Site As Object
        Get
            Return GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        End Get
    End Property

    ''' <summary>The grid's table of the main form's settings tab (mfrmMain.dt_tables).</summary>
    Protected ReadOnly Property ShownTable As DataTable
        Get
            Return CType(m_frmMain.GetType().GetField("dt_tables", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(m_frmMain), DataTable)
        End Get
    End Property

    Protected Function Bytes(command As Integer) As Byte()
        Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    Protected Sub SetBytes(command As Integer, data As Byte())
        Dim bytesNow As Byte() = Bytes(command)
        data.CopyTo(bytesNow, 0)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes = bytesNow
    End Sub

    ''' <summary>Lets the main form's timers run until the condition holds.</summary>
    Protected Shared Function RunUntil(condition As Func(Of Boolean)) As Boolean
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(20)
        Loop While watch.ElapsedMilliseconds < 15000
        Return False
    End Function

    ''' <summary>
    ''' The menu click (clsSite.ShowControllerTable): the table read and shown in the settings tab.
    ''' </summary>
    Protected Sub OpenTable(menu As String, key As String)
        Control.SetReferenceToRequestedControllerTable(menu, key, key, New List(Of TableGridEventsHandlerDefinition))
        Assert.True(RunUntil(Function() ShownTable.Rows.Count > 0), "the table is shown")
    End Sub

    ''' <summary>
    ''' Opens a menu's table as the tree does, on the main window's settings screen, shown (its grids
    ''' take clicks and edits only when shown), with the window's grid-event requests; returns the window.
    ''' </summary>
    Protected Function OpenOnTheSettingsScreen(menu As String, table As String) As Object
        Dim frmMain As Object = GetType(FarmNet.modGlobals).GetField("g_frmMainForm", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        CType(frmMain.GetType().GetProperty("SettingTablesScreenPanel", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frmMain), System.Windows.Forms.Control).Visible = True
        Dim requests As List(Of TableGridEventsHandlerDefinition) = CType(frmMain.GetType().GetField("m_objListSettingTablesGridEventRequest", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frmMain), List(Of TableGridEventsHandlerDefinition))
        Control.SetReferenceToRequestedControllerTable(menu, table, table, requests)
        Return frmMain
    End Function

    ''' <summary>The Set button on the table open (Set_Refernce), until the Set window shows the table read.</summary>
    Protected Function OpenTheSetWindow(table As String) As Form
        Control.Set_Refernce(table)
        Dim setForm As Form = Nothing
        Assert.True(RunUntil(Function()
                                 setForm = CType(GetType(FarmNet.modGlobals).GetField("set_form", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Form)
                                 Return setForm IsNot Nothing AndAlso setForm.Visible AndAlso Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled
                             End Function), "the set window is shown")
        Return setForm
    End Function

    ''' <summary>
    ''' A cell edited in the grid, checked, then the table's Send button, until the main form's
    ''' timer has ended the send (the menu is enabled again only then).
    ''' </summary>
    Protected Sub EditAndSend(row As Integer, col As Integer, value As String, command As Integer)
        Dim before As Byte() = CType(Bytes(command).Clone(), Byte())
        ShownTable.Rows(row)(col) = value
        Control.CheckValAll(row, col)
        Control.TransmitAll()
        Assert.True(RunUntil(Function() Not Bytes(command).SequenceEqual(before) AndAlso Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled), "the edit is sent")
    End Sub

    ''' <summary>
    ''' The controller's history: its property table (two signatures, the index of its last record)
    ''' and the history's records, read a record a step.
    ''' </summary>
    Protected Sub SetHistory(command As Integer, recordSize As Integer, records As Byte(), Optional propertyCommand As Integer = HISTORY_PROPERTY)
        Dim tables As Dictionary(Of Integer, ControllerStandIn.Table) = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        Dim properties As Byte() = {&H11, &H11, 0, 0, &H22, &H22, 0, 0, CByte(records.Length \ recordSize), 0, 0, 0}
        tables(propertyCommand) = New ControllerStandIn.Table With {.Command = propertyCommand, .Bytes = properties}
        tables(command) = New ControllerStandIn.Table With {.Command = command, .RecordSize = recordSize, .Bytes = records}
    End Sub

    ''' <summary>
    ''' The history menu: the site's history manager reads the table, keeps it and shows it; the
    ''' Graph button charts it.
    ''' </summary>
    Protected Function OpenHistoryAndChart(key As String) As Form
        Dim fieldManager As FieldInfo = GetType(FarmNet.cController).GetField("m_objHistoryDBManager", BindingFlags.Instance Or BindingFlags.NonPublic)
        If fieldManager.GetValue(Control) Is Nothing Then
            fieldManager.SetValue(Control, New FarmNet.clsHistoryTableReadManager(Control, False))
        End If
        Dim boxes As New List(Of String)
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If f.GetType().Name.Contains("MessageBox") Then boxes.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f))) : f.Close()
                                    Next
                                End Sub
        closer.Start()
        Control.SetReferenceToRequestedControllerTable("HISTORY", key, key, New List(Of TableGridEventsHandlerDefinition))
        Dim shown As Boolean = RunUntil(Function() ShownTable.Rows.Count > 0 OrElse boxes.Count > 0)
        closer.Stop()
        Assert.True(shown AndAlso boxes.Count = 0, "the history is shown " & String.Join(";", boxes) & String.Join(vbLf, Directory.GetFiles(modConsts.LogsFolder, "*", SearchOption.AllDirectories).Select(Function(f2) File.ReadAllText(f2))))
        Dim formsBefore As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Control.LoadChart()
        Application.DoEvents()
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not formsBefore.Contains(f))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        If m_objStandIn Is Nothing Then Return
        Try
            Site.m_objHouseInFocus = Nothing
            m_frmMain.Hide()
            m_frmMain.Dispose()
            m_objCommunication.Disconnect()
        Catch ex As Exception
        End Try
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' History / Temperature through each 4.0x model's own class (cControl_403's history, which the
''' 4.05, 4.06 and 4.08 classes keep): three days read, shown and charted.
''' </summary>
<Collection("WinForms")>
Public Class Platinum40xHistoryTests
    Inherits PlatinumHouseRun

    Private Const HISTORY_TEMPERATURE As Integer = 83

    <Theory>
    <InlineData(3, "cControl_403")>
    <InlineData(5, "cControl_405")>
    <InlineData(6, "cControl_406")>
    <InlineData(8, "cControl_408")>
    Public Sub TemperatureHistoryIsShownAndCharted(minor As Integer, className As String)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        Assert.Equal(className, Control.GetType().Name)
        ' Three days, each average, minimum, maximum (SolnoLio's ControllerHistorySensorData).
        SetHistory(HISTORY_TEMPERATURE, 12, {21.0F, 20.0F, 22.0F, 22.5F, 21.0F, 23.0F, 23.5F, 22.0F, 25.0F}.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
        Dim chart As Form = OpenHistoryAndChart("Temperature")
        Assert.Equal(3, ShownTable.Rows.Count)
        Assert.Equal(23.5, CDbl(ShownTable.Rows(2)(2)), 1)
        Assert.NotNull(chart)
        chart.Dispose()
    End Sub
End Class

''' <summary>
''' The Hot Keys drop-down on each model (clsSite.CreateHotKey asks the house's CreateHotKey): the
''' Scales, Light, Analog output, Water and feed and Feed bin hot keys (the pig house also its
''' temperature, curve and curtains keys, and no scales) are read with the sizes ControllersCommands.DB
''' gives that model (the 4.09 also its Feed Scale); a table it lacks read 0 bytes and showed
''' "Failed To Read HotKey!!".
''' </summary>
<Collection("WinForms")>
Public Class Platinum40xHotKeysTests
    Inherits PlatinumHouseRun

    <Theory>
    <InlineData(ControllerType.Classic_Platinum_23, 5, "3,4,5,6,8")>
    <InlineData(ControllerType.Classic_Platinum_23, 9, "3,4,5,6,8,11")>
    <InlineData(ControllerType.Platinum3_23_AC2000Pigs, 6, "0,1,2,4,5,6,8")>
    Public Sub TheHotKeysAreReadFromTheHouse(controllerType As ControllerType, minor As Integer, keys As String)
        Start(controllerType, {4, minor, 1})
        For Each key As Byte In keys.Split(","c).Select(Function(k) CByte(k))
            Dim reads As New List(Of Integer)
            Dim fails As New List(Of Integer)
            Dim table As Object = Control.CreateHotKey(key, Sub(data) reads.Add(data(0)), Sub(data) fails.Add(data(0)), Sub(data) Return)
            Assert.True(RunUntil(Function() reads.Count > 0 OrElse fails.Count > 0), "hot key " & key)
            Assert.True(fails.Count = 0, "hot key " & key & " " & table.ToString & " failed")
            Control.RemoveHotKeyTable(table.ToString, CONTROLLER_ID, key)
        Next
        ' Each table made whole (the 4.06's analog output names once threw on a number the list held).
        Assert.DoesNotContain("Failed to initialize", String.Join("", Directory.GetFiles(modConsts.LogsFolder, "*", SearchOption.AllDirectories).Select(Function(f) File.ReadAllText(f))))
    End Sub

    ''' <summary>
    ''' A house on level control by weight (receive once 144's LevelControl, a Short after the PCI
    ''' bytes) lists the Air Status hot key (7); a reconnect reads the receive once again
    ''' (clsSite.GetReconnectedControllerReceiveOnceData) and the house loads as it did the first
    ''' time, with its eight analog outputs.
    ''' </summary>
    <Theory>
    <InlineData(3, 130)>
    <InlineData(8, 131)>
    <InlineData(9, 132)>
    Public Sub AByWeightHouseLoadsAgainOnAReconnect(minor As Integer, levelControlByte As Integer)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        Dim once(levelControlByte) As Byte
        once(levelControlByte) = CByte(Controller_403_Tables.modConsts.LevelControl.by_weight)
        SetBytes(144, once)
        Control.ReceiveOnce()
        Control.ReceiveOnce()
        Assert.True(Control.LoadConfigProcessSucceded)
        Assert.True(CType(MenuTablesWalk.Field("m_listStrHotHeysCaptionKeys").GetValue(Control), SortedList(Of Integer, String)).ContainsKey(7))
        Assert.Equal(8, CInt(CType(MenuTablesWalk.Field("m_objTablesConfigurator").GetValue(Control), Object).AnalogOutputs.Length))
    End Sub
End Class

''' <summary>
''' Tools > Silo Events Log > Display Silo Events Table on a 4.06 house: its property table (the
''' first Short of table 169, the last record's index) and the records are read and shown.
''' </summary>
<Collection("WinForms")>
Public Class Controller406SiloEventsTests
    Inherits PlatinumHouseRun

    Private Const SILO_EVENTS As Integer = 169

    Public Sub New()
        MyBase.New(ControllerType.Classic_Platinum_23, {4, 6, 1})
    End Sub

    <Fact>
    Public Sub TheMenuItemShowsTheSiloEvents()
        ' Three records of 24 bytes: event code (the first one's, 3, is the index), growth day,
        ' silo, the record's own index (1-3).
        Dim records(71) As Byte
        For intRecord As Integer = 0 To 2
            BitConverter.GetBytes(CShort(If(intRecord = 0, 3, 1))).CopyTo(records, intRecord * 24)
            BitConverter.GetBytes(CShort(5 + intRecord)).CopyTo(records, intRecord * 24 + 2)
            BitConverter.GetBytes(1S).CopyTo(records, intRecord * 24 + 4)
            BitConverter.GetBytes(CShort(intRecord + 1)).CopyTo(records, intRecord * 24 + 6)
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SILO_EVENTS) = New ControllerStandIn.Table With {.Command = SILO_EVENTS, .RecordSize = 24, .Bytes = records}
        GetType(FarmNet.cController).GetField("m_objHistoryDBManager", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Control, New FarmNet.clsHistoryTableReadManager(Control, False))
        ' The site as a connection leaves it (no collect running), with the house in focus.
        Site.SetClassMainMembersToThereDefaults()
        Site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(Control)
        Dim main As Object = GetType(FarmNet.modGlobals).GetField("g_frmMainForm", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        main.GetType().GetMethod("DisplaySiloEventsTableToolStripMenuItem_Click", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(main, {Nothing, EventArgs.Empty})
        Assert.True(RunUntil(Function() ShownTable.Rows.Count = 3), "the silo events are shown")
        Assert.Equal("7", ShownTable.Rows(2)("GrowthDay").ToString())
    End Sub
End Class

<Collection("WinForms")>
Public Class Controller408HouseTests
    Inherits PlatinumHouseRun

    Private Const EGG_ROOM As Integer = 174

    Public Sub New()
        MyBase.New(ControllerType.Classic_Platinum_23, {4, 8, 1})
    End Sub

    <Fact>
    Public Sub TheSiteMakesA408AndItsMainScreenShowsTheEggRoom()
        Assert.IsType(Of FarmNet.cControl_408)(Control)
        Dim bytes(MAIN_SCREEN_SIZE - 1) As Byte
        bytes(114) = 65
        BitConverter.GetBytes(2350S).CopyTo(bytes, 194)
        SetBytes(MAIN_SCREEN, bytes)

        Assert.Equal(MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED, Control.ReadAndDisplayMainScreenData())
        Assert.Equal("65", Control.GetMainScreenItemValueByKey(MainScreenParametersKeys.EggRoom_Humidity))
        Assert.Equal(23.5, CDbl(Control.GetMainScreenItemValueByKey(MainScreenParametersKeys.EggRoom_Temperature)), 1)
    End Sub

    <Fact>
    Public Sub EggRoomOpensFromTheControlMenuAndSendsTheEdit()
        Dim points As New List(Of Byte)
        For Each value As Single In {20.0F, 22.0F, 25.0F, 24.0F, 27.0F, 26.0F, 30.0F, 28.0F}
            points.AddRange(BitConverter.GetBytes(value))
        Next
        SetBytes(EGG_ROOM, points.ToArray())
        OpenTable("CONTROL", "Egg Room")
        Assert.Equal(25.0, CDbl(ShownTable.Rows(1)(1)), 1)

        EditAndSend(0, 1, "23", EGG_ROOM)
        Assert.Equal(23.0F, BitConverter.ToSingle(Bytes(EGG_ROOM), 0), 3)
        ' The heater's off point keeps its gap above the on point.
        Assert.Equal(23.2F, BitConverter.ToSingle(Bytes(EGG_ROOM), 4), 3)
    End Sub

    ''' <summary>
    ''' The Alarms history reads the alarm property table (175), not the egg room's history (167)
    ''' or hot key (168), then its records (87: day, index, source, state, DOS time); the source
    ''' names its text in Alarm.csv.
    ''' </summary>
    <Fact>
    Public Sub AlarmsHistoryIsReadBesideTheEggRoomTables()
        Dim records As New List(Of Byte)
        For Each alarm As UShort() In {New UShort() {5, 1, 3, 1}, New UShort() {6, 2, 4, 1}}
            records.AddRange(alarm.SelectMany(Function(v) BitConverter.GetBytes(v)))
            records.AddRange(BitConverter.GetBytes(&H5A216000UI))
        Next
        SetHistory(87, 12, records.ToArray(), 175)
        Dim chart As Form = OpenHistoryAndChart("Alarms")
        Assert.Equal(2, ShownTable.Rows.Count)
        Assert.Equal("6", CStr(ShownTable.Rows(1)(2)))
        Assert.Equal("Alarm 4", CStr(ShownTable.Rows(1)(1)))
        If chart IsNot Nothing Then chart.Dispose()
    End Sub
End Class

<Collection("WinForms")>
Public Class Controller409HouseTests
    Inherits PlatinumHouseRun

    Private Const FEEDING_PLAN As Integer = 173
    Private Const HISTORY_EGG_ROOM As Integer = 167

    Public Sub New()
        MyBase.New(ControllerType.Classic_Platinum_23, {4, 9, 2})
    End Sub

    <Fact>
    Public Sub TheSiteMakesA409AndItsMainScreenShowsTheEggRoom()
        Assert.IsType(Of FarmNet.cControl_409)(Control)
        Dim bytes(MAIN_SCREEN_SIZE - 1) As Byte
        bytes(114) = 58
        BitConverter.GetBytes(2150S).CopyTo(bytes, 194)
        SetBytes(MAIN_SCREEN, bytes)

        Assert.Equal(MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED, Control.ReadAndDisplayMainScreenData())
        Assert.Equal("58", Control.GetMainScreenItemValueByKey(MainScreenParametersKeys.pp_egg_room_humidity))
        Assert.Equal(21.5, CDbl(Control.GetMainScreenItemValueByKey(MainScreenParametersKeys.pp_egg_room_temp)), 1)
    End Sub

    <Fact>
    Public Sub FeedingPlanOpensFromTheDeviceMenuAndSendsTheEdit()
        Dim data As New List(Of Byte)
        data.AddRange(BitConverter.GetBytes(7S))
        data.AddRange(BitConverter.GetBytes(0.125F))
        data.AddRange({CByte(60), CByte(40), CByte(0)})
        SetBytes(FEEDING_PLAN, data.ToArray())
        OpenTable("DEVICE", "Feeding Plan")
        Assert.Equal("60", ShownTable.Rows(0)(2).ToString)

        EditAndSend(0, 3, "30", FEEDING_PLAN)
        Assert.Equal(CByte(30), Bytes(FEEDING_PLAN)(7))
        Assert.Equal(0.125F, BitConverter.ToSingle(Bytes(FEEDING_PLAN), 2))
    End Sub

    ''' <summary>History / Egg Room (the 4.08 class's, which the 4.09 keeps): two days.</summary>
    <Fact>
    Public Sub EggRoomHistoryIsShownAndCharted()
        SetHistory(HISTORY_EGG_ROOM, 16, {1S, 1S, 2300S, 2100S, 2500S, 655S, 600S, 700S, 2S, 2S, 2400S, 2200S, 2600S, 600S, 550S, 650S}.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
        Dim chart As Form = OpenHistoryAndChart("Egg Room")
        Assert.Equal(2, ShownTable.Rows.Count)
        Assert.NotNull(chart)
        chart.Dispose()
    End Sub
End Class

<Collection("WinForms")>
Public Class PlatinumPigsHouseTests
    Inherits PlatinumHouseRun

    Private Const GROWTH_DAY As Integer = 11
    Private Const FLOCK_NUMBER As Integer = 13
    Private Const HISTORY_TEMPERATURE As Integer = 83
    Private Const SETUP As Integer = 49

    Public Sub New()
        MyBase.New(ControllerType.Platinum3_23_AC2000Pigs, {4, 6, 1})
    End Sub

    <Fact>
    Public Sub TheSiteKeepsThePigsClassAndItsMainScreenShowsTheDay()
        Assert.IsType(Of FarmNet.cControl_PlatinumPigs)(Control)
        Dim bytes(117) As Byte
        BitConverter.GetBytes(33S).CopyTo(bytes, 116)
        SetBytes(MAIN_SCREEN, bytes)

        Assert.Equal(MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED, Control.ReadAndDisplayMainScreenData())
        Assert.Equal("33", Control.GetMainScreenItemValueByKey(MainScreenParametersKeys.GROWTH_DAY))
    End Sub

    ''' <summary>
    ''' Installation > Setup: the house takes the units and growing zone it read (the site's timers
    ''' call UpdateVariables after the read; it threw on a list that nothing made, and the pig's
    ''' list left the growing zone out).
    ''' </summary>
    <Fact>
    Public Sub SetupIsReadAndTheHouseTakesItsUnits()
        Dim setupBytes(11) As Byte
        setupBytes(4) = 3
        setupBytes(5) = 1
        setupBytes(11) = CByte(WeightUnits.LB)
        SetBytes(SETUP, setupBytes)
        OpenTable("INSTALLATION", "Setup")
        Control.UpdateVariables()
        Assert.Equal(WeightUnits.LB, Control.WeightUnit)
        ' The list is read by place, as the 4.03's Setup gives it: the growing zone after the units.
        Dim configurator As Object = GetType(FarmNet.cController).GetField("m_objTablesConfigurator", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Control)
        Assert.Equal(3, CInt(configurator.GrowingZone))
    End Sub

    <Fact>
    Public Sub GrowthDayAndGroupOpenFromTheManagementMenuAndSendTheEdit()
        SetBytes(GROWTH_DAY, BitConverter.GetBytes(12S))
        SetBytes(FLOCK_NUMBER, BitConverter.GetBytes(41))
        OpenTable("MANAGEMENT", "Growth Day And Group")
        Assert.Equal("12", ShownTable.Rows(0)(1).ToString)

        EditAndSend(0, 1, "20", GROWTH_DAY)
        Assert.Equal(20S, BitConverter.ToInt16(Bytes(GROWTH_DAY), 0))
    End Sub

    ''' <summary>
    ''' Control > System Parameters in the precision vent mode: a row for each of the house's four
    ''' feed bins (the table took the two-bin list of the preferences' base class after the house's own).
    ''' </summary>
    <Fact>
    Public Sub SystemParametersShowsEveryFeedBinAndSendsAnEdit()
        OpenTable("CONTROL", "System Parameters")
        Assert.Contains("Sys_FeedInv_Struct.Total_Feed_In_Bin4", ShownTable.Rows.Cast(Of DataRow)().Select(Function(r) r(2).ToString))
        EditAndSend(1, 1, "2.5", 101)
    End Sub

    ''' <summary>History / Temperature (cControl_403's, as every 4.0x model): three days.</summary>
    <Fact>
    Public Sub TemperatureHistoryIsShownAndCharted()
        SetHistory(HISTORY_TEMPERATURE, 12, {20.0F, 21.0F, 22.0F, 21.0F, 22.5F, 23.0F, 22.0F, 23.5F, 25.0F}.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
        Dim chart As Form = OpenHistoryAndChart("Temperature")
        Assert.Equal(3, ShownTable.Rows.Count)
        Assert.NotNull(chart)
        chart.Dispose()
    End Sub
End Class

''' <summary>
''' The pig controller's menu file (PP_PIGS_MENU.CSV, which cControl_PlatinumPigs.BuildMenu loads):
''' its main menus hold the keys that the class opens tables by, for the pig controller type.
''' </summary>
Public Class PigsMenuFileTests
    <Fact>
    Public Sub TheMenuFileGivesThePigsTablesUnderTheirMenus()
        Dim strFile As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(PigsMenuFileTests).Assembly.CodeBase).LocalPath),
                                             "..", "..", "..", "017_PlatinumPigs", "LanguageFiles", "PP_PIGS_MENU.CSV")
        Dim menu As New SolnoLio.clsControllerMenu(strFile)

        Assert.True(menu.BuildMenu(ControllerType.Platinum3_23_AC2000Pigs, {4, 6, 1}, CType(0, VentMode).ToString))
        Assert.Equal("CONTROL", menu.MainMenuFirstItemKey)
        Assert.Equal(3, CInt(menu.NumberOfMenuItems("MANAGEMENT")))
        Assert.Equal("Growth Day And Group", menu.MenuItemKey("MANAGEMENT", 2))
        Assert.Equal("Temperature", menu.MenuItemKey("HISTORY", 0))
    End Sub
End Class
