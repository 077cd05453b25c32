' Drives the FarmNet main form end to end over a TCP connection to a local ControllerStandIn, with
' no real controller. The constructor builds a fresh folder tree, points the static modConsts
' folders at it and copies the program's data files there. It then starts the StandIn with a 2.23
' house's tables and writes Config.xml and FarmList.DB. Each test edits that state, creates
' mfrmMain by reflection and dials the farm. It polls the UI with WaitFor, disconnects
' modGlobals.mySite and then asserts. Dispose stops the program's timers and the StandIn and
' deletes the folder.
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The program reaches a 2.23 house through an internet farm, as a user does: Config.xml names the
''' internet connection (direct IP, the stand-in's protocol), FarmList.DB holds the farm at
''' 127.0.0.1 and the stand-in's port; mfrmMain starts, opens the internet farm list, its Connect
''' button dials, the site pings, creates the house's controller and shows its main screen.
''' </summary>
<Collection("WinForms")>
Public Class InternetFarmMainScreenTests
    Implements IDisposable

    ''' <summary>
    ''' Written into byte 112 of the main screen table; the tests expect the "Growth Day" cell to
    ''' read CStr(21), which is "21".
    ''' </summary>
    Private Const GROWTH_DAY As Byte = 21
    ''' <summary>
    ''' A new GUID per instance, and xUnit builds a new instance for each test, so no two tests
    ''' share files. The trailing backslash is there because the modConsts paths below are joined
    ''' with "&amp;", not Path.Combine.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "farmnet_net_" & Guid.NewGuid().ToString("N")) & "\"
    ''' <summary>
    ''' Started in the constructor and stopped in Dispose; tests change its Controllers dictionary
    ''' before the form dials, so the change is seen at connect time.
    ''' </summary>
    Private ReadOnly m_objStandIn As ControllerStandIn.StandIn

    ''' <summary>
    ''' The steps run in order: folders first, because everything the program reads or writes goes
    ''' through these static modConsts paths; then the StandIn, because FarmList.DB needs its port.
    ''' </summary>
    Public Sub New()
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        modConsts.OfflineFolder = m_strFolder & "Offline\"
        modConsts.SkinFolder = m_strFolder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        ' The Setting folder is not in the copy list below, so it is created here; Config.xml is
        ' written into it later.
        Directory.CreateDirectory(modConsts.SettingFolder)
        ' The built program's data folders lie beside its assembly, found here through its
        ' CodeBase URI.
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        ' Only these four folders are copied. The DB folder is created here too, so FarmList.DB
        ' can be written into it later.
        For Each strDir As String In {"DB", "LanguageFiles", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                ' File.Copy without overwrite throws if the target exists; the GUID folder is new,
                ' so it never does.
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next

        ' Main screen (121, layout 8): the growth day follows the alarms, the states, lights,
        ' curtains, outputs and the flock number.
        Dim mainScreen(209) As Byte
        ' mainScreen(209) holds 210 bytes, matching Size="210". BitConverter.ToString gives
        ' "00-00-…-15-…", and removing the dashes leaves 420 hex digits, with 21 (0x15) at byte
        ' 112.
        mainScreen(112) = GROWTH_DAY
        ' Port="0" leaves the listening port to the system; it is read back through
        ' m_objStandIn.Port for the farm record.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="1" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="1" Size="6" Data="000001170300"/>
                    <Table Command="49" Size="12"/>
                    <Table Command="56" Size="4"/>
                    <Table Command="105" Size="24"/>
                    <Table Command="121" Size="210" Data=<%= BitConverter.ToString(mainScreen).Replace("-", "") %>/>
                    <Table Command="144" Size="134"/>
                </Controller>
            </ControllerStandIn>)
        ' Start comes before the farm list is written, since DirectPort is taken from
        ' m_objStandIn.Port.
        m_objStandIn.Start()

        ' English is chosen so that the main grid's label cell reads exactly "Growth Day", the
        ' text every test searches for.
        File.WriteAllText(modConsts.SettingFolder & "Config.xml",
            <Config>
                <comm_set><conn_type>Internet</conn_type><SelectedProtocol>VelvonoNetProtocol</SelectedProtocol></comm_set>
                <main_screen_set><CollectResolution>RESULOTION_1_HOUR</CollectResolution></main_screen_set>
                <global_set><languageIndex>ENGLISH</languageIndex></global_set>
                <Preferences_set><comm_set><internet_comm_params>
                    <DirectInternetConnection>true</DirectInternetConnection>
                    <DirectInternetConnectionActive>true</DirectInternetConnectionActive>
                </internet_comm_params></comm_set></Preferences_set>
            </Config>.ToString())
        ' One farm record; tests reload it from FarmList.DB and change or copy it before the form
        ' starts.
        Dim farm As New XElement("DirectInternetList")
        ' PRIMARY_controllers_names joins 64 entries with "@": "1-1@2-2@…@64-64".
        For Each field As String() In {({"RecordID", "1"}), ({"Farm_Name", "StandIn"}), ({"DirectIP", "127.0.0.1"}),
                                       ({"DirectPort", CStr(m_objStandIn.Port)}), ({"NumberOfControllersInSite", "1"}),
                                       ({"PRIMARY_controllers_names", String.Join("@", Enumerable.Range(1, 64).Select(Function(i) i & "-" & i))}),
                                       ({"NewRowIndicator", "False"})}
            farm.Add(New XElement(field(0), field(1)))
        Next
        ' These fields are written empty so the record carries each column the list is read with.
        For Each strField As String In {"Account_Name", "Account_Pwd", "iChip_SN", "Baute_Rate", "Controller_Type", "Farm_Phone", "SiteControllersIDImage",
                                        "SiteControllersIDImageAttribute", "RecordDate", "AccountID", "SensorDBServerIP", "SensorDBAccountName", "SensorDBAccountPWD"}
            farm.Add(New XElement(strField, ""))
        Next
        File.WriteAllText(modConsts.DBFolder & "FarmList.DB", New XElement("NewDataSet", farm).ToString())
    End Sub

    ''' <summary>
    ''' Runs after each test, in this order: stop the program's timers, stop the StandIn, then
    ''' remove the folder tree.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        m_objStandIn.Stop()
        ' Any failure to delete is ignored, so cleanup cannot fail a test that passed.
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Polls on the test's own thread: each pass pumps the message queue with DoEvents (the only
    ''' way the form's events and timers run), sleeps 20 ms and calls find. It returns the first
    ''' non-Nothing result, or Nothing once the deadline passes; 30 seconds allows about 1500
    ''' passes.
    ''' </summary>
    Private Shared Function WaitFor(Of T As Class)(find As Func(Of T), seconds As Integer) As T
        Dim stopAt As DateTime = DateTime.Now.AddSeconds(seconds)
        Dim found As T = Nothing
        ' The deadline is checked before every pass, so a find that never succeeds ends after
        ' about "seconds" seconds with Nothing.
        Do While found Is Nothing AndAlso DateTime.Now < stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(20)
            found = find()
        Loop
        Return found
    End Function

    <Fact>
    Public Sub ConnectingTheInternetFarmShowsTheHousesMainScreenValues()
        ' The main form is looked up by name in the program's assembly and created by reflection.
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
            frm.Show()
            ' Showing the main form opens the internet farm list without further input; the test
            ' waits up to 30 s for it.
            Dim farmList As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet"), 30)
            Assert.NotNull(farmList)
            ' Searches only the ToolStrips placed directly on the form; First throws if no item is
            ' named btnDial.
            Dim dial As ToolStripItem = farmList.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial")
            ' PerformClick raises the button's Click as a user's click would.
            dial.PerformClick()

            ' The grid is read through its property by reflection, with public and non-public
            ' flags both given.
            Dim grid As DataGridView = CType(typeMainForm.GetProperty("grdMainShow", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), DataGridView)
            ' Matches a row whose first cell is "Growth Day" and whose second cell is not empty.
            ' Appending "" turns a Nothing value into "", so the CStr calls never see Nothing. On
            ' timeout the result is Nothing and the Assert.Equal below fails.
            Dim growthDay As String = WaitFor(Function() grid.Rows.Cast(Of DataGridViewRow)().
                                                  Where(Function(r) r.Cells.Count > 1 AndAlso CStr(r.Cells(0).Value & "") = "Growth Day" AndAlso CStr(r.Cells(1).Value & "") <> "").
                                                  Select(Function(r) CStr(r.Cells(1).Value)).FirstOrDefault(), 90)
            ' mySite is the static field in modGlobals; disconnecting before the asserts closes
            ' the connection even when an assertion fails.
            Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
            site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
            Assert.Equal(CStr(GROWTH_DAY), growthDay)
            ' Hidden before Using disposes it.
            frm.Hide()
        End Using
    End Sub

    ''' <summary>
    ''' A Dial of a farm whose port answers nothing ("Internet Socket Close"), then of the stand-in's
    ''' farm, row 2 of the list: the second Dial reaches the stand-in (it went to the failed farm's
    ''' address until a restart).
    ''' </summary>
    <Fact>
    Public Sub AFailedDialLeavesTheNextDialToTheFarmDialled()
        ' Binding port 0 on loopback gets a free port. Once stopped, nothing listens there, so a
        ' dial to it finds no answer.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim intDeadPort As Integer = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Dim farmList As XElement = XElement.Load(modConsts.DBFolder & "FarmList.DB")
        ' A copy of the StandIn record with the free port becomes the dead farm.
        Dim dead As New XElement(farmList.Element("DirectInternetList"))
        dead.SetElementValue("DirectPort", CStr(intDeadPort))
        ' The StandIn record is renumbered 2. AddFirst places the dead copy ahead of it, so grid
        ' row 0 is the dead farm and row 1 the StandIn.
        farmList.Element("DirectInternetList").SetElementValue("RecordID", "2")
        farmList.AddFirst(dead)
        farmList.Save(modConsts.DBFolder & "FarmList.DB")
        ' Collects the titles of the message boxes closed below; a non-Nothing value shows the
        ' failed dial raised one.
        Dim failure As String = Nothing
        ' A WinForms timer ticks on the UI thread, including while WaitFor pumps messages or a
        ' box's own modal loop runs, so it can close boxes that would otherwise block the test.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToArray copies the list first, since closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.Contains("MessageBox")).ToArray()
                                        ' Each closed box's title is put in front of the text
                                        ' gathered so far.
                                        failure = box.Text & failure : box.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
            frm.Show()
            ' Row 0 (the dead farm) is dialled first, then row 1 (the StandIn).
            For Each intRow As Integer In {0, 1}
                ' Only a visible list counts, so the second pass waits until the list is shown
                ' again after the failed dial.
                Dim farms As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet" AndAlso f.Visible), 30)
                Dim grid As DataGridView = farms.Controls.Find("FarmListGrid", True).OfType(Of DataGridView)().First()
                ' The protected DataGridView.OnCellClick is invoked with column 1 and the row,
                ' raising CellClick as a click on that row does.
                grid.GetType().GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {New DataGridViewCellEventArgs(1, intRow)})
                farms.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()
            Next
            Dim mainGrid As DataGridView = CType(typeMainForm.GetProperty("grdMainShow", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), DataGridView)
            Dim growthDay As String = WaitFor(Function() mainGrid.Rows.Cast(Of DataGridViewRow)().
                                                  Where(Function(r) r.Cells.Count > 1 AndAlso CStr(r.Cells(0).Value & "") = "Growth Day" AndAlso CStr(r.Cells(1).Value & "") <> "").
                                                  Select(Function(r) CStr(r.Cells(1).Value)).FirstOrDefault(), 90)
            ' Stopped only after the grid shows values, so boxes from both dials are closed.
            closer.Stop()
            Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
            site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
            ' The dead farm's dial must have shown at least one box.
            Assert.NotNull(failure)
            Assert.Equal(CStr(GROWTH_DAY), growthDay)
            frm.Hide()
        End Using
    End Sub

    ''' <summary>
    ''' A pig house (type 46, which the ping takes as not found) comes in from the site image beside
    ''' the 2.23 house: loaded, then validated by its reconnect, it takes its settings tab after the
    ''' 2.23's, and the 2.23 keeps its own. As house 64, the last of the ping list, it still lets
    ''' the houses load (the search ended with none loaded).
    ''' </summary>
    <Theory>
    <InlineData(2)>
    <InlineData(64)>
    Public Sub APigHouseFromTheSiteImageTakesItsTabBesideTheOthers(pigID As Integer)
        ' A pig house under the given ID, answering with the enum's pig type.
        Dim pigs As New ControllerStandIn.Controller With {.ID = pigID, .Type = CInt(ControllerType.Platinum3_23_AC2000Pigs), .ProtocolVersion = 515, .SubType = 4}
        pigs.Tables(1) = New ControllerStandIn.Table With {.Command = 1, .Bytes = {0, 0, 1, 6, 4, 0}}
        Dim commands As New XElement("CommandsSet")
        ' Fills commands with the pig controller's command list; each child gives a table size.
        Utilities.GetControllerCommandsData(commands, ControllerType.Platinum3_23_AC2000Pigs, 4, 6, 1, 0)
        For Each command As XElement In commands.Elements()
            ' Element names carry the command number: "Command_121" gives 121.
            Dim intCommand As Integer = CInt(command.Name.LocalName.Replace("Command_", ""))
            ' New Byte(n - 1) {} gives n zero bytes, so a Size of 134 gives indices 0 to 133.
            pigs.Tables(intCommand) = New ControllerStandIn.Table With {.Command = intCommand, .Bytes = New Byte(CInt(command.<Size>.Value) - 1) {}}
        Next
        ' Added before the main form starts, so the first connect finds it.
        m_objStandIn.Controllers(pigID) = pigs
        Dim farmList As XElement = XElement.Load(modConsts.DBFolder & "FarmList.DB")
        farmList.Element("DirectInternetList").SetElementValue("NumberOfControllersInSite", "2")
        ' The image lists house IDs in order, "1,2" or "1,64". The attribute entries below are
        ' bracketed and separated by ";", one per ID in the same order.
        farmList.Element("DirectInternetList").SetElementValue("SiteControllersIDImage", "1," & pigID)
        farmList.Element("DirectInternetList").SetElementValue("SiteControllersIDImageAttribute", "[PlatinumPlus,3,23,1];[PLATINUM_PIGS,4,6,1]")
        farmList.Save(modConsts.DBFolder & "FarmList.DB")
        ' The notice that not every house has the configured language is answered.
        Dim closer As New Timer With {.Interval = 500}
        ' Closes every box whose type name contains "MessageBox"; ToList copies the open forms
        ' first.
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
            frm.Show()
            Dim farms As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet"), 30)
            farms.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()
            ' The settings tabs are read through the form's property by reflection.
            Dim tabs As TabControl = CType(typeMainForm.GetProperty("HousesSettingTablesTabs", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), TabControl)
            ' Waits up to 120 s for exactly two tab pages and joins their names; any other count
            ' keeps the wait going, and a timeout gives Nothing.
            Dim names As String = WaitFor(Function() If(tabs.TabPages.Count = 2, String.Join(",", tabs.TabPages.Cast(Of TabPage)().Select(Function(t) t.Name)), Nothing), 120)
            Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
            site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
            closer.Stop()
            ' The 2.23's tab "1" comes first and the pig's tab follows, whether the pig is house 2
            ' or 64.
            Assert.Equal("1," & pigID, names)
            ' (A tab asked for the pig house while it still waited for its reconnect went in at -1.)
            Assert.DoesNotContain(Directory.GetFiles(modConsts.LogsFolder, "*", SearchOption.AllDirectories), Function(f) File.ReadAllText(f).Contains("Insertion index was out of range"))
            frm.Hide()
        End Using
    End Sub

    ''' <summary>
    ''' The refused house sits at ID 1, so the 2.23 at ID 2 must still fill the grid.
    ''' </summary>
    <Fact>
    Public Sub AHouseTheProgramRefusesLeavesTheGridToTheOthers()
        ' House 1 answers as an RSC2 (type 10), which the program refuses; the 2.23 is house 2.
        Dim platinum As ControllerStandIn.Controller = m_objStandIn.Controllers(1)
        ' The StandIn's 2.23 house is moved to key 2, with its ID set to match.
        platinum.ID = 2
        m_objStandIn.Controllers(2) = platinum
        ' The house at ID 1 is given no tables.
        m_objStandIn.Controllers(1) = New ControllerStandIn.Controller With {.ID = 1, .Type = 10, .ProtocolVersion = 515}
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        ' The refusal is a message box: closed as the user does.
        Dim refusal As String = Nothing
        ' Ticks every 50 ms and closes any modal form, whatever its type, recording its title.
        Dim timer As New Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                       refusal = box.Text & refusal : box.Close()
                                   Next
                               End Sub
        Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
            frm.Show()
            ' Started after Show, so only boxes raised by the connect are closed.
            timer.Start()
            Dim farms As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet"), 30)
            farms.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()

            ' The 2.23 takes the first column.
            Dim grid As DataGridView = CType(typeMainForm.GetProperty("grdMainShow", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), DataGridView)
            Dim growthDay As String = WaitFor(Function() grid.Rows.Cast(Of DataGridViewRow)().
                                                  Where(Function(r) r.Cells.Count > 1 AndAlso CStr(r.Cells(0).Value & "") = "Growth Day" AndAlso CStr(r.Cells(1).Value & "") <> "").
                                                  Select(Function(r) CStr(r.Cells(1).Value)).FirstOrDefault(), 90)
            ' Disposing the timer also stops it, before the asserts.
            timer.Dispose()
            Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
            site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
            ' A non-Nothing value shows the refusal box appeared.
            Assert.NotNull(refusal)
            Assert.Equal(CStr(GROWTH_DAY), growthDay)
            frm.Hide()
        End Using
    End Sub

    ''' <summary>
    ''' House 2 of the site image is off at one start: it is rebuilt from the image (its version
    ''' unread) and the image is saved again. At the next start, house 2 back, both houses load
    ''' (the saved image gave house 2's attributes without its ID, and the next start's LoadImage threw).
    ''' A Pro (type 20) is in the image by its refined type (1104), which the rebuild refused with a
    ''' box ("not supported"): the Pro took no column at the start it was off.
    ''' </summary>
    <Theory>
    <InlineData(23, "PlatinumPlus,3,23,1")>
    <InlineData(20, "PLATINUM_PLUS_PRO_PRECISION,6,1,0")>
    Public Sub AHouseOffAtOneStartLoadsAtTheNextStart(house2Type As Integer, house2Image As String)
        Dim farmList As XElement = XElement.Load(modConsts.DBFolder & "FarmList.DB")
        farmList.Element("DirectInternetList").SetElementValue("NumberOfControllersInSite", "2")
        ' The image names houses 1 and 2, with house 2's attributes taken from the test data.
        farmList.Element("DirectInternetList").SetElementValue("SiteControllersIDImage", "1,2")
        farmList.Element("DirectInternetList").SetElementValue("SiteControllersIDImageAttribute", "[PlatinumPlus,3,23,1];[" & house2Image & "]")
        farmList.Save(modConsts.DBFolder & "FarmList.DB")
        ' House 2 gets the theory's type and a copy of every table of house 1. Clone gives it its
        ' own byte arrays rather than sharing house 1's.
        Dim house2 As New ControllerStandIn.Controller With {.ID = 2, .Type = house2Type, .ProtocolVersion = 515, .SubType = 4}
        For Each table As ControllerStandIn.Table In m_objStandIn.Controllers(1).Tables.Values
            house2.Tables(table.Command) = New ControllerStandIn.Table With {.Command = table.Command, .Bytes = CType(table.Bytes.Clone(), Byte())}
        Next
        ' For type 20 the house is replaced whole by ProgramFarm.ProHouse(2).
        If house2Type = 20 Then house2 = ProgramFarm.ProHouse(2)
        ' The notice that not every house has the configured language is answered.
        Dim closer As New Timer With {.Interval = 500}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        Dim names As New List(Of String)
        Dim columns As New List(Of String)
        ' Two starts on the same folder: the first without house 2 on the StandIn, the second with
        ' it. The second therefore reads the FarmList.DB the first one saved.
        For Each houseOn As Boolean In {False, True}
            ' House 2 joins the StandIn only for the second start.
            If houseOn Then m_objStandIn.Controllers(2) = house2
            Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
                frm.Show()
                Dim farms As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet"), 30)
                farms.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()
                ' The main screen shows once every house is loaded and the image saved.
                Dim grid As DataGridView = CType(typeMainForm.GetProperty("grdMainShow", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), DataGridView)
                ' Waits up to 240 s; a timeout is not asserted here and shows up in the lists
                ' compared below.
                WaitFor(Function() grid.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) r.Cells.Count > 1 AndAlso CStr(r.Cells(0).Value & "") = "Growth Day" AndAlso CStr(r.Cells(1).Value & "") <> ""), 240)
                Dim tabs As TabControl = CType(typeMainForm.GetProperty("HousesSettingTablesTabs", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), TabControl)
                ' A Pro's tab comes with the main timer's next pass.
                WaitFor(Function() If(tabs.TabPages.Count > If(houseOn, 1, 0), tabs, Nothing), 30)
                ' Tab names at this start, such as "1" or "1,2".
                names.Add(String.Join(",", tabs.TabPages.Cast(Of TabPage)().Select(Function(t) t.Name)))
                ' Tooltips of every grid column after the label column, such as "1 (1),2 (2)".
                columns.Add(String.Join(",", grid.Columns.Cast(Of DataGridViewColumn)().Skip(1).Select(Function(c) c.ToolTipText)))
                Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
                site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
                ' Stopped at each start too, since Dispose runs only once, after both starts.
                If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
                frm.Hide()
            End Using
        Next
        ' Stopped after both starts, since the boxes can appear at either one.
        closer.Stop()
        ' House 1 alone with house 2 off, both once it is back.
        Assert.Equal({"1", "1,2"}, names)
        ' House 2 has its column at both starts: rebuilt from the image, then loaded.
        Assert.Equal({"1 (1),2 (2)", "1 (1),2 (2)"}, columns)
    End Sub

    <Fact>
    Public Sub ReconnectingWithTheSiteImageGivesTheHouseItsSettingsTab()
        ' FarmList.DB as the first Connect leaves it: the found house and its type and version.
        Dim farmList As XElement = XElement.Load(modConsts.DBFolder & "FarmList.DB")
        ' The image already holds house 1 alone, with its attributes.
        farmList.Element("DirectInternetList").SetElementValue("SiteControllersIDImage", "1")
        farmList.Element("DirectInternetList").SetElementValue("SiteControllersIDImageAttribute", "[PlatinumPlus,3,23,1]")
        farmList.Save(modConsts.DBFolder & "FarmList.DB")
        Dim typeMainForm As Type = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")
        Using frm As Form = CType(Activator.CreateInstance(typeMainForm), Form)
            frm.Show()
            Dim farms As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet"), 30)
            farms.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()
            Dim tabs As TabControl = CType(typeMainForm.GetProperty("HousesSettingTablesTabs", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm), TabControl)
            ' Waits up to 90 s for a tab named "1"; a timeout gives Nothing, which the
            ' Assert.NotNull below rejects.
            Dim tab As TabPage = WaitFor(Function() tabs.TabPages.Cast(Of TabPage)().FirstOrDefault(Function(t) t.Name = "1"), 90)
            Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
            site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(site, Nothing)
            Assert.NotNull(tab)
            frm.Hide()
        End Using
    End Sub

End Class
