Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Communication
Imports DalnoMex

Imports Xunit

''' <summary>
''' The Platinum 4.03, 4.05 and 4.06 controllers through the program's own controller classes: the
''' main form is up (it makes the site and the main form's grid), the house's controller is made as
''' clsSite makes it (a cControl2_23 that reads its version, then the site's SetPlatinumSupportObject
''' turns it into cControl_403/405/406) and loaded as LoadControllerSucceded loads it, against the
''' controller stand-in set to that model.
''' </summary>
<Collection("WinForms")>
Public Class Platinum40xTests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 3
    Private Const MAIN_SCREEN As Integer = 121
    Private Const TEMP_TIMER_SETTINGS As Integer = 27
    Private Const STD_TABLE As Integer = 28
    Private Const SETUP As Integer = 49
    ' The first curtain's position on the main screen (after the alarms, flags and lights).
    Private Const CURTAIN_1 As Integer = 21
    ' The Setup grid's growing zone row (Setups.Growing_Zone_pos).
    Private Const GROWING_ZONE_ROW As Integer = 6
    ' The pressure unit (Setup's 4th byte): the 4.05 Setup's combo lists PressureUnits.InWCol to
    ' MmHG and sends the entry's index, so the list starts at unit 0.
    Private Const PRESSURE_UNIT As Byte = 2

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "p40a_fn_" & Guid.NewGuid().ToString("N")) & "\"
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
        Directory.CreateDirectory(modConsts.LogsFolder)
        Directory.CreateDirectory(modConsts.HistoryFolder)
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
    End Sub

    ''' <summary>
    ''' The stand-in as a Platinum of that version: the version table (command 1) and the tables the
    ''' jobs read, with the sizes the commands set gives.
    ''' </summary>
    Private Sub StartStandIn(minor As Byte)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID=<%= CONTROLLER_ID %> Type=<%= CInt(ControllerType.Classic_Platinum_23) %> ProtocolVersion="2" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data=<%= "0000" & "00" & minor.ToString("X2") & "0400" %>/>
                    <Table Command=<%= MAIN_SCREEN %> Size="1024"/>
                    <Table Command=<%= TEMP_TIMER_SETTINGS %> Size="1360"/>
                    <Table Command=<%= STD_TABLE %> Size="20"/>
                    <Table Command=<%= SETUP %> Size="12"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, FarmNet.modGlobals.EventManagerObj, m_strFolder)
    End Sub

    Private Shared Function Site() As Object
        Return GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
    End Function

    ''' <summary>
    ''' As clsSite.CreateControllerObject, SetControllerVersion, InitController and
    ''' LoadControllerSucceded do it, in that order.
    ''' </summary>
    Private Function LoadedController(minor As Byte) As FarmNet.cController
        StartStandIn(minor)
        Dim control As FarmNet.cController = New FarmNet.cControl2_23(m_objCommunication.MessageAssembly)
        control.ControlNumber = CONTROLLER_ID
        control.ControlType = ControllerType.Classic_Platinum_23
        control.ProtocolVersion = 2
        control.IsBigEndian = False
        Assert.True(control.SetControllerVersion(False))
        control.InitTablePreferencesBasicData()
        Dim args As Object() = {control}
        Site().GetType().GetMethod("SetPlatinumSupportObject", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Site(), args)
        control = CType(args(0), FarmNet.cController)
        ' clsSite.LoadControllerCommandsData
        Dim root As New XElement("CommandsSet")
        With control.ControllerInfo
            Utilities.GetControllerCommandsData(root, .ControllerType, .ControllerVersionMajor, .ControllerVersionMinor, .ControllerVersionRevision, .ControllerMemoryVersion)
        End With
        control.CommandsData = root
        control.CreateMainScreenObject()
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        control.ReadControllerExtraConfigurationData()
        control.InitControlerSpecailMembers()
        control.InitMainScreenTableData()
        control.DefaultMainScreen(New clsMainScreenParametersManager(modConsts.LanguageFolder & "LanguageMainScreen.CSV", Lang.ENGLISH))
        control.SetReferenceOFSensorsDBManager(FarmNet.modGlobals.g_objSensorsDBManager)
        Return control
    End Function

    ''' <summary>
    ''' The main screen read shows the growth day the controller sends (after the alarms, flags,
    ''' lights, curtains and 81 relays; the 4.06 puts four humidity bytes before flock and day).
    ''' </summary>
    <Theory>
    <InlineData(3, "cControl_403", 112)>
    <InlineData(5, "cControl_405", 112)>
    <InlineData(6, "cControl_406", 116)>
    Public Sub MainScreenShowsTheControllersGrowthDay(minor As Byte, className As String, dayOffset As Integer)
        Dim control As FarmNet.cController = LoadedController(minor)
        Assert.Equal(className, control.GetType().Name)
        Dim bytes(1023) As Byte
        BitConverter.GetBytes(CShort(23)).CopyTo(bytes, dayOffset)
        bytes(CURTAIN_1) = 40
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(MAIN_SCREEN).Bytes = bytes

        Assert.Equal(MainScreenTableReadProcessStates.READ_MAIN_SCREEN_TABLE_SUCCEED, control.ReadAndDisplayMainScreenData())
        Assert.Equal("23", control.GetMainScreenItemValueByKey(MainScreenParametersKeys.GROWTH_DAY))
        ' The 4.03's curtain level (the 4.05/4.06 write Curtain_Position_* keys of their own).
        If minor = 3 Then Assert.Equal("40", control.GetMainScreenItemValueByKey(MainScreenParametersKeys.Curtain1Level))
    End Sub

    ''' <summary>
    ''' Waits with the main form's message loop running (its timers step the table's read and send).
    ''' </summary>
    Private Shared Function PumpUntil(done As Func(Of Boolean)) As Boolean
        Dim stopAt As Date = Now.AddSeconds(15)
        While Not done() AndAlso Now < stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    Private Function MainGridTable() As DataTable
        Return CType(m_frmMain.GetType().GetField("dt_tables", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(m_frmMain), DataTable)
    End Function

    ''' <summary>
    ''' The Setup table from the installation menu, as the main form's menu asks the house in focus
    ''' for it: read into the main grid, the growing zones edited there and sent back with the Set
    ''' button's TransmitAll.
    ''' </summary>
    <Theory>
    <InlineData(3)>
    <InlineData(5)>
    <InlineData(6)>
    Public Sub SetupOpensInTheMainGridAndSendsTheEdit(minor As Byte)
        Dim control As FarmNet.cController = LoadedController(minor)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes = New Byte() {0, 0, 0, PRESSURE_UNIT, 2, 0, 0, 0, 0, 0, 0, 0}
        Site().GetType().GetField("m_objHouseInFocus").SetValue(Site(), New LinkedListNode(Of FarmNet.cController)(control))

        control.SetReferenceToRequestedControllerTable("INSTALLATION", "Setup", "Setup", New List(Of TableGridEventsHandlerDefinition))

        Assert.True(PumpUntil(Function() MainGridTable().Rows.Count > GROWING_ZONE_ROW))
        Assert.Equal("2", MainGridTable().Rows(GROWING_ZONE_ROW)(1).ToString())
        MainGridTable().Rows(GROWING_ZONE_ROW)(1) = "3"
        control.TransmitAll()
        Assert.True(PumpUntil(Function() m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes(4) = 3))
        ' The pressure unit the user did not change goes back as it was read.
        Assert.Equal(PRESSURE_UNIT, m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes(3))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        If m_objCommunication IsNot Nothing Then m_objCommunication.Disconnect()
        If m_objStandIn IsNot Nothing Then m_objStandIn.Stop()
        m_frmMain.Hide()
        m_frmMain.Dispose()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class
