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
        WriteLanguageFile()
    End Sub

    Private Sub StartStandIn(type As Integer, major As Integer, minor As Integer)
        Dim controller = <Controller ID="1" Type=<%= type %> ProtocolVersion="1" SubType="0" BigEndian="false"/>
        For Each command As Integer In [Enum].GetValues(GetType(AC2000_Broiler.Tablesi))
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
        control.CommandsData = CommandsSet
        control.CreateMainScreenObject()
        control.SetReferenceOFSensorsDBManager(FarmNet.modGlobals.g_objSensorsDBManager)
        control.ReceiveOnce()
        Assert.True(control.LoadConfigProcessSucceded)
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        control.InitControlerSpecailMembers()
        control.InitMainScreenTableData()
        Dim manager As New clsMainScreenParametersManager(modConsts.LanguageFolder & "LanguageMainScreen.CSV", Lang.ENGLISH)
        control.DefaultMainScreen(manager)
        Return control
    End Function

    ''' <summary>
    ''' The tables' sizes and layout versions of an 8.13 AC2000, as clsSite hands them over from
    ''' DB\ControllersCommands.DB (which holds no AC2000 section yet).
    ''' </summary>
    Private Shared ReadOnly Property CommandsSet As XElement
        Get
            Return <Version_08.13>
                       <Command_2><Size>12</Size><Version>1</Version></Command_2>
                       <Command_17><Size>80</Size><Version>1</Version></Command_17>
                       <Command_18><Size>31</Size><Version>4</Version></Command_18>
                       <Command_21><Size>56</Size><Version>1</Version></Command_21>
                       <Command_23><Size>224</Size><Version>2</Version></Command_23>
                       <Command_25><Size>1</Size><Version>1</Version></Command_25>
                       <Command_50><Size>60</Size><Version>5</Version></Command_50>
                       <Command_52><Size>2</Size><Version>2</Version></Command_52>
                       <Command_56><Size>4</Size><Version>1</Version></Command_56>
                   </Version_08.13>
        End Get
    End Property

    ''' <summary>
    ''' The AC2000 language file the program reads from its language folder (LANGUAGE_AC.CSV, not in
    ''' the repository yet): relay names by code between the device group marks, then the words.
    ''' </summary>
    Private Sub WriteLanguageFile()
        Dim columns As Integer = [Enum].GetValues(GetType(Lang)).Length + 2
        Dim row = Function(key As String, english As String) String.Join(vbTab, {key}.Concat(Enumerable.Repeat(english, columns)))
        File.WriteAllLines(modConsts.LanguageFolder & "LANGUAGE_AC.CSV", {
            "START_OF_DEVICE_GROUP",
            row("AC_RelayCode0", "None"), row("AC_RelayCode1", "Heat 1 Low"), row("AC_RelayCode2", "Cool Pad"),
            "END_OF_DEVICE_GROUP",
            row("Ac2_On", "On"), row("Ac2_Off", "Off")})
    End Sub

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
    <Fact(Skip:="the breeder's MainScreen_* keys have no main-screen rows (issue 10)")>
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
    ''' The relay test: the relays' layout names each relay by its code, and the relays' status shows
    ''' which is on (the first relay is the top bit of the 28).
    ''' </summary>
    <Fact>
    Public Sub BroilerRelayTest()
        StartStandIn(ControllerType.AC2000_BROILER, 8, 13)
        Dim control = Connected(New FarmNet.cControl_AC2000Broiler(m_objCommunication.MessageAssembly), ControllerType.AC2000Broiler)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        site.m_objHouseInFocus = New LinkedListNode(Of FarmNet.cController)(control)
        Bytes(AC2000_Broiler.Tablesi.InstRelayLayout)(0) = 1                     ' relay 1: Heat 1 Low
        Bytes(AC2000_Broiler.Tablesi.InstRelayLayout)(2) = 2                     ' relay 2: Cool Pad
        BitConverter.GetBytes(CUInt(1 << 27)).CopyTo(Bytes(AC2000_Broiler.Tablesi.RelaysStatus), 0)

        For Each strIcon As String In {"Relay On.ico", "Relay Off.ico"}            ' the skin's relay icons
            File.Copy(Path.Combine(m_strFolder, "Skins", "CommonIcons", "NetworkIcon0.ico"), Path.Combine(m_strFolder, "Skins", "CommonIcons", strIcon))
        Next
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
        Assert.Equal("Heat 1 Low", test.RelayName(1))
        Assert.Equal("Cool Pad", test.RelayName(2))
        Assert.Equal(CByte(1), test.RelayLight(1))
        Assert.Equal(CByte(0), test.RelayLight(2))
        control.CloseRelayTestForm()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            m_frmMain.Hide()
            m_frmMain.Dispose()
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
