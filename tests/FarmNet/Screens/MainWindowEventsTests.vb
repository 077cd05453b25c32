Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The program connected, as a user connects it, to a 2.23 house of an internet farm on the
''' controller stand-in (127.0.0.1): the farm list's Connect, the site's ping and load, the house in
''' focus on the main screen.
''' </summary>
Public Class ConnectedProgram
    Implements IDisposable

    Public ReadOnly StandIn As ControllerStandIn.StandIn
    Public ReadOnly Program As ProgramWindow
    ''' <summary>
    ''' The program's module-level mySite, read by reflection once the window exists; typed Object,
    ''' so its members are reached by reflection or late binding.
    ''' </summary>
    Public ReadOnly Site As Object

    Public Sub New()
        Dim settings = <ControllerStandIn Address="127.0.0.1" Port="0">
                           <Controller ID="1" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                               <Table Command="1" Size="6" Data="000001170300"/>
                               <Table Command="49" Size="12"/>
                               <Table Command="56" Size="4"/>
                               <Table Command="121" Size="210"/>
                               <Table Command="144" Size="134"/>
                           </Controller>
                       </ControllerStandIn>
        For intCommand As Integer = 2 To 255
            If Not {49, 56, 121, 144}.Contains(intCommand) Then settings.<Controller>(0).Add(<Table Command=<%= intCommand %> Size="1024"/>)
        Next
        StandIn = New ControllerStandIn.StandIn(settings)
        StandIn.Start()
        Program = New ProgramWindow(
            <Config>
                <comm_set><conn_type>Internet</conn_type><SelectedProtocol>VelvonoNetProtocol</SelectedProtocol></comm_set>
                <main_screen_set><CollectResolution>RESULOTION_1_HOUR</CollectResolution></main_screen_set>
                <global_set><languageIndex>ENGLISH</languageIndex></global_set>
                <Preferences_set><comm_set><internet_comm_params>
                    <DirectInternetConnection>true</DirectInternetConnection>
                    <DirectInternetConnectionActive>true</DirectInternetConnectionActive>
                </internet_comm_params></comm_set></Preferences_set>
            </Config>.ToString())
        Site = GetType(FarmNet.modGlobals).GetField("mySite", ProgramWindow.FLAGS).GetValue(Nothing)
        Dim farms As FarmNet.clsFarmListDB = FarmNet.modGlobals.g_objFarmListDBManager
        farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.DirectInternetList
        farms.SetCurrentRecord(-1)
        farms.FarmName = "StandIn"
        farms.DirectIP = "127.0.0.1"
        farms.DirectPort = CStr(StandIn.Port)
        farms.SaveRecord()
        ' A farm list already open is disposed first, so the list found after btnInternet is the
        ' one that click opens with the saved record.
        Dim list As Form = ProgramWindow.OpenForm("frmConnectInternet")
        list.Dispose()
        Program.Click("btnInternet")
        list = ProgramWindow.OpenForm("frmConnectInternet")
        list.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()
        ' Both conditions must hold: a house in focus and btnRelay enabled. "" is only a
        ' non-Nothing result that ends the wait; Nothing keeps it waiting, up to the limit of 90.
        ProgramWindow.WaitFor(Function() If(Site.GetType().GetField("m_objHouseInFocus").GetValue(Site) IsNot Nothing AndAlso
                                            Program.Member(Of ToolStripItem)(Program.Main, "btnRelay").Enabled, "", Nothing), 90)
    End Sub

    Public ReadOnly Property House As FarmNet.cController
        Get
            ' m_objHouseInFocus holds a LinkedListNode, not the house itself; Value is the
            ' cController.
            Return CType(Site.GetType().GetField("m_objHouseInFocus").GetValue(Site), LinkedListNode(Of FarmNet.cController)).Value
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Site.GetType().GetMethod("DisconnectConnection", ProgramWindow.FLAGS).Invoke(Site, Nothing)
        Catch ex As Exception
        End Try
        Program.Dispose()
        StandIn.Stop()
    End Sub

End Class

''' <summary>
''' The main window's tool bar, hot keys and tray, clicked as a user clicks them with a house in
''' focus.
''' </summary>
<Collection("WinForms")>
Public Class MainWindowEventsTests
    Implements IClassFixture(Of ConnectedProgram)

    Private ReadOnly m_objProgram As ConnectedProgram

    Public Sub New(program As ConnectedProgram)
        m_objProgram = program
        ' Each test class instance checks that the shared fixture did reach a house in focus.
        Assert.NotNull(program.Site.GetType().GetField("m_objHouseInFocus").GetValue(program.Site))
    End Sub

    Private Shared Function Shown(typeName As String) As Form
        Return ProgramWindow.OpenForm(typeName)
    End Function

    ''' <summary>
    ''' Each hot key item opens the hot key its Tag names (cController.SetHotKeysCaption); an item
    ''' with no Tag opens none.
    ''' </summary>
    <Fact>
    Public Sub AHotKeyItemOpensTheHotKeyOfItsTag()
        Dim items As ToolStripItemCollection = m_objProgram.Program.Member(Of ToolStripDropDownButton)(m_objProgram.Program.Main, "btnHotKeys").DropDownItems
        ' The last drop-down item loses its Tag to act as the untagged case; this stays changed
        ' for later tests on the fixture.
        Dim untagged As ToolStripItem = items.Cast(Of ToolStripItem)().Last()
        untagged.Tag = Nothing
        untagged.PerformClick()
        Assert.Null(Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "FrmHotKeys"))

        ' HotKey0 is looked up by its item name and must carry a Tag.
        Dim item As ToolStripItem = items("HotKey0")
        Assert.NotNull(item.Tag)
        item.PerformClick()
        Dim frm As Form = Shown("FrmHotKeys")
        Assert.NotNull(frm)
        ' The window's HotKeyNumber must equal the clicked item's Tag.
        Assert.Equal(CInt(item.Tag), m_objProgram.Program.Member(Of Integer)(frm, "HotKeyNumber"))
        ' The house's reading is laid out in the window's grid.
        Dim grid As DataGridView = ProgramWindow.Find(Of DataGridView)(frm, "datagrid")
        ' The reading has arrived once the grid has rows and more than one column.
        Assert.NotNull(ProgramWindow.WaitFor(Function() If(grid.Rows.Count > 0 AndAlso grid.Columns.Count > 1, grid, Nothing), 15))
        frm.Close()
    End Sub

    <Fact>
    Public Sub TheRelayButtonOpensTheHousesRelayTestAndItsCloseEndsIt()
        m_objProgram.Program.Click("btnRelay")
        Dim frm As Form = Shown("frmRelays")
        Assert.NotNull(frm)
        ProgramWindow.Find(Of Button)(frm, "btnClose").PerformClick()
        Assert.False(frm.Visible)
    End Sub

    <Fact>
    Public Sub DownloadAndUploadOpenTheirOwnForms()
        m_objProgram.Program.Click("btnDownloadSettings")
        Dim download As Form = Shown("frmNewSaveSetting")
        Assert.NotNull(download)
        ' Download must not also show the upload form.
        Assert.Null(Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmUploadSettingToController" AndAlso f.Visible))
        download.Close()
        m_objProgram.Program.Click("btnUploadSettings")
        Dim upload As Form = Shown("frmUploadSettingToController")
        Assert.NotNull(upload)
        upload.Close()
    End Sub

    <Fact>
    Public Sub TheTrayOpenShowsTheWindowAgain()
        ' The window is hidden first, so only the tray's Open item can make it visible again.
        m_objProgram.Program.Main.Hide()
        m_objProgram.Program.Click("OpenToolStripMenuItem")
        Assert.True(m_objProgram.Program.Main.Visible)
    End Sub

    ''' <summary>
    ''' The connection to the site lost, the status bar says so; back, the text goes.
    ''' </summary>
    <Fact>
    Public Sub TheStatusBarShowsTheLostConnectionUntilItComesBack()
        Dim main As Form = m_objProgram.Program.Main
        Dim status As StatusBarPanel = m_objProgram.Program.Member(Of StatusBarPanel)(main, "StatusBarPanel1")
        ' The main screen's house tab, which the end of the lost mode names, is made once the site has loaded.
        Dim tabs As TabControl = m_objProgram.Program.Member(Of TabControl)(main, "TabMainScreen")
        Assert.NotNull(ProgramWindow.WaitFor(Function() If(tabs.TabCount > 0, "", Nothing), 40))
        ' Entering the mode puts the language's lost-connection text on the first status panel;
        ' leaving it must leave the panel empty.
        main.GetType().GetMethod("EnterLostConnectionToSiteMode", ProgramWindow.FLAGS).Invoke(main, Nothing)
        Assert.Equal(CStr(FarmNet.modGlobals.Language("COMMON_LostConnectionToSite")), status.Text)
        main.GetType().GetMethod("LeaveLostConnectionToSiteMode", ProgramWindow.FLAGS).Invoke(main, Nothing)
        Assert.Equal("", status.Text)
    End Sub

End Class
