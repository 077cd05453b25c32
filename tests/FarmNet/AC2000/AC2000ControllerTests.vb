Imports System.IO
Imports System.Windows.Forms
Imports Communication
Imports DalnoMex
Imports Xunit

''' <summary>
''' The AC2000 broiler and breeder as the program runs them: clsSite creates cControl_AC2000Broiler
''' or cControl_AC2000Breeder on the house's message assembly, reads its version, hands it the commands
''' set, runs its receive-once and table preferences, then reads the main screen; the main window
''' opens tables through it. The controller stand-in plays the house's controller.
''' </summary>
<Collection("WinForms")>
Public Class AC2000ControllerTests
    Implements IDisposable

    Private Const HOUSE As Byte = 1
    Private Const EGGS As Integer = 77, FEED_CYCLE As Integer = &H51, SKIP As Integer = &H52
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "ac2000c_" & Guid.NewGuid().ToString("N")) & "\"
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    Private m_frmMain As Form

    Public Sub New()
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        modConsts.OfflineFolder = m_strFolder & "Offline\"
        modConsts.SkinFolder = m_strFolder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", "DB", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        File.WriteAllText(modConsts.SettingFolder & "Config.xml",
            "<?xml version=""1.0""?><Config><global_set><languageIndex>ENGLISH</languageIndex></global_set></Config>")
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        m_frmMain = CType(Activator.CreateInstance(typeMainForm), Form)
        m_frmMain.Show()
        Application.DoEvents()
    End Sub

    Private Sub StartStandIn(type As Integer, major As Integer, minor As Integer)
        Dim controller = <Controller ID="1" Type=<%= type %> ProtocolVersion="1" SubType="0" BigEndian="false"/>
        For Each command As Integer In [Enum].GetValues(GetType(AC2000_Broiler.Tablesi)).Cast(Of AC2000_Broiler.Tablesi).Select(Function(c) CInt(c)).Concat({EGGS, FEED_CYCLE, SKIP})
            controller.Add(<Table Command=<%= command %> Size="2048"/>)
        Next
        m_objStandIn = New ControllerStandIn.StandIn(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        Dim version As Byte() = Bytes(1)
        BitConverter.GetBytes(CUShort(type << 8)).CopyTo(version, 0)
        BitConverter.GetBytes(CUInt(major << 16 Or minor << 8)).CopyTo(version, 2)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, FarmNet.modGlobals.EventManagerObj, m_strFolder)
    End Sub

    Private Function Bytes(command As Integer) As Byte()
        Return m_objStandIn.Controllers(HOUSE).Tables(command).Bytes
    End Function

    ''' <summary>
    ''' clsSite's steps for a found house: version, commands set, main screen object, receive once,
    ''' language, table preferences, main screen layout.
    ''' </summary>
    Private Function Connected(control As FarmNet.cController, type As ControllerType) As FarmNet.cController
        control.ControlNumber = HOUSE
        control.ControlType = type
        Assert.True(control.SetControllerVersion(False))
        control.InitTablePreferencesBasicData()
        ' clsSite.LoadControllerCommandsData: the tables' sizes and layouts from DB\ControllersCommands.DB
        Dim root As New XElement("CommandsSet")
        With control.ControllerInfo
            Utilities.GetControllerCommandsData(root, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        control.CommandsData = root
        control.CreateMainScreenObject()
        control.SetReferenceOFSensorsDBManager(FarmNet.modGlobals.g_objSensorsDBManager)
        control.ReceiveOnce()
        Assert.True(control.LoadConfigProcessSucceded)
        control.LoadControlLanguageFromCSV()
        Assert.True(control.BuildMenu())
        control.InitiateTablePreferences()
        control.InitControlerSpecailMembers()
        control.InitMainScreenTableData()
        Dim manager As New clsMainScreenParametersManager(modConsts.LanguageFolder & "LanguageMainScreen.CSV", Lang.ENGLISH)
        control.DefaultMainScreen(manager)
        Return control
    End Function

    <Fact>
    Public Sub BroilerMainScreen()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        Dim screen As Byte() = Bytes(AC2000_Broiler.Tablesi.MainScreen)
        BitConverter.GetBytes(12S).CopyTo(screen, 9)                    ' growth day
        screen(1) = 3                                                   ' vent level
        BitConverter.GetBytes(2347S).CopyTo(screen, 41)                 ' sensor 1, hundredths
        control.ReadAndDisplayMainScreenData()
        Dim manager = CType(GetType(FarmNet.cController).GetField("m_objMainScreenParametersManager", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(control), clsMainScreenParametersManager)
        Assert.Equal("12", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.GROWTH_DAY, HOUSE)))
        Assert.Equal("3", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.VENT_LEVEL, HOUSE)))
        Assert.Equal(23.5, CDbl(manager.GetItemValueByKey(MainScreenParametersKeys.TEMPERATURE_SENSOR_1, HOUSE)))
    End Sub

    ''' <summary>
    ''' A breeder before 8.11 reads the main screen its own way: the weights are male, female and
    ''' mixed, and the growth day goes to its own key.
    ''' </summary>
    <Fact>
    Public Sub BreederMainScreen()
        StartStandIn(ControllerType.AC2000_BREEDER, 8, 10)
        Dim control = Connected(New FarmNet.cControl_AC2000Breeder(m_objCommunication.MessageAssembly), ControllerType.AC2000Breeder)
        Dim screen As Byte() = Bytes(AC2000_Broiler.Tablesi.MainScreen)
        BitConverter.GetBytes(12S).CopyTo(screen, 9)                    ' growth day
        Dim state = control.ReadAndDisplayMainScreenData()
        Dim manager = CType(GetType(FarmNet.cController).GetField("m_objMainScreenParametersManager", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(control), clsMainScreenParametersManager)
        Assert.Equal(MainScreenTableReadProcessStates.EXIT_WITH_SUCCESS, state)
        Assert.Equal("12", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.MainScreen_GrowthDay, HOUSE)))
    End Sub

    ''' <summary>
    ''' Pumps the main window's timers until the house's table job leaves its read or send states.
    ''' </summary>
    Private Shared Sub WaitForTableJob(control As FarmNet.cController)
        Dim until As Date = Now.AddSeconds(10)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop Until Now > until OrElse (FarmNet.modGlobals.g_objPortCommThread Is Nothing OrElse Not FarmNet.modGlobals.g_objPortCommThread.IsAlive) AndAlso Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled
    End Sub

    ''' <summary>
    ''' The user is on the settings tab of the house, where the main window's table grid stands.
    ''' </summary>
    Private Sub ShowSettingsTab()
        Dim grid = CType(m_frmMain.GetType().GetProperty("dogGrid", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(m_frmMain), Control)
        Dim parent As Control = grid
        Do While parent IsNot Nothing
            If TypeOf parent Is TabPage Then CType(parent.Parent, TabControl).SelectedTab = CType(parent, TabPage)
            parent = parent.Parent
        Loop
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub BroilerFeedingTableOpensEditsAndSends()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        Dim feeding As Byte() = Bytes(AC2000_Broiler.Tablesi.Control_Feeding)
        BitConverter.GetBytes(Utilities.FromTimeToNum("07:30")).CopyTo(feeding, 0)
        BitConverter.GetBytes(12.5F).CopyTo(feeding, 4)

        ShowSettingsTab()
        control.SetReferenceToRequestedControllerTable("CONTROL", "Feeding", "Feeding", Nothing)
        WaitForTableJob(control)
        Dim shown = CType(m_frmMain.GetType().GetField("dt_tables", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(m_frmMain), DataTable)
        Assert.Equal("07:30", shown.Rows(0)(1))
        Assert.Equal(12.5, CDbl(shown.Rows(0)(3)))

        shown.Rows(0)(3) = "20"
        control.CheckValAll(0, 3)
        control.TransmitAll()
        WaitForTableJob(control)
        Assert.Equal(20.0F, BitConverter.ToSingle(Bytes(AC2000_Broiler.Tablesi.Control_Feeding), 4))
    End Sub

    ''' <summary>
    ''' Control > Temperature: a day's vent temperature edited in the grid reaches the controller.
    ''' </summary>
    <Fact>
    Public Sub BroilerTemperatureTableSends()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        Dim temperature As Byte() = Bytes(AC2000_Broiler.Tablesi.Control_Temperature)
        BitConverter.GetBytes(1US).CopyTo(temperature, 0)                     ' day 1: vent, heat, cool
        BitConverter.GetBytes(30.0F).CopyTo(temperature, 2)
        BitConverter.GetBytes(28.0F).CopyTo(temperature, 6)
        BitConverter.GetBytes(33.0F).CopyTo(temperature, 10)

        ShowSettingsTab()
        control.SetReferenceToRequestedControllerTable("CONTROL", "Temperature", "Temperature", Nothing)
        WaitForTableJob(control)
        Assert.Equal(30.0, CDbl(ShownTable().Rows(0)(1)))

        ShownTable().Rows(0)(1) = "31"
        control.CheckValAll(0, 1)
        control.TransmitAll()
        WaitForTableJob(control)
        Assert.Equal(31.0F, BitConverter.ToSingle(Bytes(AC2000_Broiler.Tablesi.Control_Temperature), 2))
    End Sub

    ''' <summary>
    ''' The relay test: the relays' layout names each relay by its code, and the relays' status shows
    ''' which is on (the first relay is the top bit of the 28).
    ''' </summary>
    <Fact>
    Public Sub BroilerRelayTest()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        Bytes(AC2000_Broiler.Tablesi.InstRelayLayout)(0) = 1                     ' relay 1: function 1
        Bytes(AC2000_Broiler.Tablesi.InstRelayLayout)(2) = 2                     ' relay 2: function 2
        BitConverter.GetBytes(CUInt(1 << 27)).CopyTo(Bytes(AC2000_Broiler.Tablesi.RelaysStatus), 0)

        control.LoadRelayTest(False, False)
        Dim test As AC2000_Broiler.RelaysTest = Nothing
        ' The timer's ticks (a second apart): read the layout, then show the form and the relays.
        Dim until As Date = Now.AddSeconds(3.5)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop Until Now > until
        test = CType(FarmNet.modGlobals.g_objRelaysTest, AC2000_Broiler.RelaysTest)
        FarmNet.modGlobals.ApplicationTimersClassObj.relaysTableTimer.Stop()
        Assert.Equal("Relay Code1", test.RelayName(1))
        Assert.Equal("Relay Code2", test.RelayName(2))
        Assert.Equal(CByte(1), test.RelayLight(1))
        Assert.Equal(CByte(0), test.RelayLight(2))
        control.CloseRelayTestForm()
    End Sub

    ''' <summary>
    ''' Test > Relays opens the relay test in its own window: no table is initialized after it.
    ''' </summary>
    <Fact>
    Public Sub BroilerRelaysFromTheTestMenuOpenNoTable()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        control.SetReferenceToRequestedControllerTable("TEST", "Relays", "Relays", Nothing)
        FarmNet.modGlobals.ApplicationTimersClassObj.relaysTableTimer.Stop()
        Assert.DoesNotContain(Directory.GetFiles(modConsts.LogsFolder, "*", SearchOption.AllDirectories), Function(f) File.ReadAllText(f).Contains("NullReferenceException"))
    End Sub

    Private Function ShownTable() As DataTable
        Return CType(m_frmMain.GetType().GetField("dt_tables", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(m_frmMain), DataTable)
    End Function

    ''' <summary>
    ''' The house in focus at the growth day given (3 by default; its main screen read): the history
    ''' menu's table is read through the day index, shown, and the Graph button charts it.
    ''' </summary>
    Private Function HistoryChart(control As FarmNet.cController, key As String, Optional growthDay As Short = 3) As Form
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        BitConverter.GetBytes(growthDay).CopyTo(Bytes(AC2000_Broiler.Tablesi.MainScreen), 9)
        BitConverter.GetBytes(growthDay).CopyTo(Bytes(AC2000_Broiler.Tablesi.ManagementGrowthDay), 0)
        control.ReadAndDisplayMainScreenData()
        ShowSettingsTab()
        control.SetReferenceToRequestedControllerTable("HISTORY", key, key, Nothing)
        Dim until As Date = Now.AddSeconds(15)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop Until Now > until OrElse ShownTable().Rows.Count > 0
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        control.LoadChart()
        Application.DoEvents()
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not before.Contains(f))
    End Function

    <Fact>
    Public Sub BroilerMortalityHistoryIsShownAndCharted()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        For day As Integer = 0 To 2                                             ' mortality, culled a day
            BitConverter.GetBytes(CShort(5 + day)).CopyTo(Bytes(AC2000_Broiler.Tablesi.History_Mortality), day * 4)
        Next
        Dim chart As Form = HistoryChart(control, "Mortality")
        Assert.Equal({"5", "6", "7"}, ShownTable().AsEnumerable().Select(Function(r) CStr(r(1))).ToArray())
        Assert.NotNull(chart)
        chart.Dispose()
    End Sub

    ''' <summary>
    ''' History > Humidity: each day's minimum, average and maximum (three Shorts a day) are shown.
    ''' </summary>
    <Fact>
    Public Sub BroilerHumidityHistoryIsShown()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        For day As Integer = 0 To 2
            BitConverter.GetBytes(CShort(60 + day)).CopyTo(Bytes(AC2000_Broiler.Tablesi.History_Humidity), day * 6 + 2)
        Next
        HistoryChart(control, "Humidity").Dispose()
        Assert.Equal({"60", "61", "62"}, ShownTable().AsEnumerable().Select(Function(r) CStr(r(2))).ToArray())
    End Sub

    ''' <summary>
    ''' From 8.13, History > Temperature reads every 20-byte day record of command 40 up to the growth
    ''' day: with 8 days in the controller (160 bytes, more than a history table's default buffer of
    ''' 80) every day is shown once.
    ''' </summary>
    <Fact>
    Public Sub BroilerTemperatureHistoryFrom813ShowsEveryDay()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        For day As Integer = 1 To 8
            BitConverter.GetBytes(CShort(day)).CopyTo(Bytes(AC2000_Broiler.Tablesi.History_Temperature), (day - 1) * 20)
        Next
        HistoryChart(control, "Temperature", 8).Dispose()
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8"}, ShownTable().AsEnumerable().Select(Function(r) CStr(r(0))).ToArray())
    End Sub

    <Fact>
    Public Sub BreederEggsHistoryIsShownAndCharted()
        StartStandIn(ControllerType.AC2000_BREEDER, 8, 10)
        Dim control = Connected(New FarmNet.cControl_AC2000Breeder(m_objCommunication.MessageAssembly), ControllerType.AC2000Breeder)
        For day As Integer = 0 To 2                                             ' eggs a day
            BitConverter.GetBytes(CShort(100 + day)).CopyTo(Bytes(EGGS), day * 2)
        Next
        For day As Integer = 0 To 2                                             ' hatches a day (78)
            BitConverter.GetBytes(CShort(30 + day)).CopyTo(Bytes(AC2000_Broiler.Tablesi.WeightPointer), day * 2)
        Next
        Dim chart As Form = HistoryChart(control, "Eggs")
        Assert.Equal({"100", "101", "102"}, ShownTable().AsEnumerable().Select(Function(r) CStr(r(1))).ToArray())
        Assert.Equal({"30", "31", "32"}, ShownTable().AsEnumerable().Select(Function(r) CStr(r(3))).ToArray())
        Assert.NotNull(chart)
        chart.Dispose()
    End Sub

    ''' <summary>
    ''' A breeder before 8.13: heater 1's days with heaters 2 to 6 (their own tables) as columns.
    ''' </summary>
    <Fact>
    Public Sub BreederHeatersHistoryIsShown()
        StartStandIn(ControllerType.AC2000_BREEDER, 8, 10)
        Dim control = Connected(New FarmNet.cControl_AC2000Breeder(m_objCommunication.MessageAssembly), ControllerType.AC2000Breeder)
        For day As Integer = 0 To 2
            BitConverter.GetBytes(CShort(20 + day)).CopyTo(Bytes(AC2000_Broiler.Tablesi.History_Heater2), day * 2)
        Next
        HistoryChart(control, "Heaters").Dispose()
        Assert.Equal({"20", "21", "22"}, ShownTable().AsEnumerable().Select(Function(r) CStr(r(2))).ToArray())
    End Sub

    ''' <summary>
    ''' Management > Egg Inventory reads the growth day's eggs only: one record, after it steps back
    ''' to that day.
    ''' </summary>
    <Fact>
    Public Sub BreederEggInventoryReadsTheGrowthDay()
        StartStandIn(ControllerType.AC2000_BREEDER, 8, 10)
        Dim control = Connected(New FarmNet.cControl_AC2000Breeder(m_objCommunication.MessageAssembly), ControllerType.AC2000Breeder)
        BitConverter.GetBytes(3S).CopyTo(Bytes(AC2000_Broiler.Tablesi.MainScreen), 9)
        control.ReadAndDisplayMainScreenData()
        Dim table As SolnoLio.cTable = Nothing
        GetType(FarmNet.cController).GetMethod("ClearTableRelatedObjectsList", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, Nothing)
        control.SetReferenceToHistoryCommand(table, "Management Egg Inventory")
        Assert.Equal(1, CType(table, SolnoLio.cHistoryTable).TotalNofRecordsToComplete)
    End Sub

    ''' <summary>
    ''' The breeder's Feed Cycle (control menu): the skip days with the cycle length as their related
    ''' table; the length edited in the grid is sent to its own table.
    ''' </summary>
    <Fact>
    Public Sub BreederFeedCycleOpensEditsAndSends()
        StartStandIn(ControllerType.AC2000_BREEDER, 8, 10)
        Dim control = Connected(New FarmNet.cControl_AC2000Breeder(m_objCommunication.MessageAssembly), ControllerType.AC2000Breeder)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        Bytes(FEED_CYCLE)(0) = 3
        ShowSettingsTab()
        control.SetReferenceToRequestedControllerTable("CONTROL", "Feed Cycle", "Feed Cycle", Nothing)
        WaitForTableJob(control)
        Assert.Equal(3, CInt(ShownTable().Rows(0)(1)))

        ShownTable().Rows(0)(1) = "2"
        control.CheckValAll(0, 1)
        control.TransmitAll()
        WaitForTableJob(control)
        Assert.Equal(CByte(2), Bytes(FEED_CYCLE)(0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        Try
            m_frmMain.Hide()
            m_frmMain.Dispose()
            ' The forms the test's jobs opened (relay test, communication info, charts) go with it.
            For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToList()
                frm.Dispose()
            Next
            If m_objCommunication IsNot Nothing Then m_objCommunication.Disconnect()
        Catch ex As Exception
        End Try
        If m_objStandIn IsNot Nothing Then m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
