Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The whole program with an internet farm of two Platinum 2.23 houses (1 and 2) on the controller
''' stand-in at 127.0.0.1, as a user reaches them: Config.xml names the internet connection (direct IP),
''' FarmList.DB holds the farm; mfrmMain starts, its farm list's Connect dials, the site loads the
''' houses and shows their main screen.
''' </summary>
Public Class ProgramFarm
    Inherits DialogCloser
    Implements IDisposable

    Public Const TEMPERATURE_HISTORY As Integer = 83
    Public Const GROWTH_DAY As Integer = 11
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "farmnet_data_" & Guid.NewGuid().ToString("N")) & "\"
    Public ReadOnly StandIn As ControllerStandIn.StandIn
    Public MainForm As Form
    ''' <summary>The farm's collect folder (its collect preferences in Config.xml).</summary>
    Public ReadOnly Property CollectFolder As String
        Get
            Return Folder & "Collect"
        End Get
    End Property

    ''' <summary>
    ''' A Platinum Pro house for the farm's stand-in: its version table (memory version 26, controller
    ''' type 4, firmware 6.01), its configuration tables empty (the cards, output and input groups, the
    ''' output map), its other tables up to 320 of 1024 bytes.
    ''' </summary>
    Public Shared Function ProHouse(id As Integer) As ControllerStandIn.Controller
        Dim house As New ControllerStandIn.Controller With {.ID = id, .Type = DalnoMex.ControllerType.PLATINUM_PRO, .ProtocolVersion = 515}
        Dim sizes As New Dictionary(Of Integer, Integer) From {{4, 12}, {14, 22}, {33, 10}, {35, 5}, {28, 44}}
        For command As Integer = 2 To 320
            house.Tables(command) = New ControllerStandIn.Table With {.Command = command, .Bytes = New Byte(If(sizes.ContainsKey(command), sizes(command), 1024) - 1) {}}
        Next
        house.Tables(1) = New ControllerStandIn.Table With {.Command = 1, .Bytes = {&H1A, 4, 0, 1, 6, 0}}
        Return house
    End Function

    Public Sub New(ParamArray extraTables As Integer())
        modConsts.LanguageFolder = Folder & "LanguageFiles\"
        modConsts.SettingFolder = Folder & "Setting\"
        modConsts.DBFolder = Folder & "DB\"
        modConsts.HistoryFolder = Folder & "History\"
        modConsts.LogsFolder = Folder & "Logs\"
        modConsts.OfflineFolder = Folder & "Offline\"
        modConsts.SkinFolder = Folder & "Skins\"
        modConsts.SpecialSkinFolder = modConsts.SkinFolder & "Skin"
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"DB", "LanguageFiles", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(Folder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(Folder, strDir, Path.GetFileName(strFile)))
            Next
        Next

        Dim settings = <ControllerStandIn Address="127.0.0.1" Port="0"/>
        For Each id As Integer In {1, 2}
            Dim house = <Controller ID=<%= id %> Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                            <Table Command="1" Size="6" Data="000001170300"/>
                            <Table Command="49" Size="12"/>
                            <Table Command="56" Size="4"/>
                            <Table Command="105" Size="24"/>
                            <Table Command="121" Size="210"/>
                            <Table Command="144" Size="134"/>
                            <Table Command=<%= GROWTH_DAY %> Size="4"/>
                            <Table Command=<%= TEMPERATURE_HISTORY %> Size="960"/>
                        </Controller>
            For Each command As Integer In extraTables
                house.Add(<Table Command=<%= command %> Size="1024"/>)
            Next
            settings.Add(house)
        Next
        StandIn = New ControllerStandIn.StandIn(settings)
        StandIn.Start()

        File.WriteAllText(modConsts.SettingFolder & "Config.xml",
            <Config>
                <comm_set><conn_type>Internet</conn_type><SelectedProtocol>VelvonoNetProtocol</SelectedProtocol></comm_set>
                <main_screen_set><CollectResolution>RESULOTION_1_HOUR</CollectResolution></main_screen_set>
                <global_set><languageIndex>ENGLISH</languageIndex></global_set>
                <CollectSetting>
                    <FarmsNames><string>StandIn</string></FarmsNames>
                    <FarmsCollectSetting><FarmCollectDefinition><FarmName>StandIn</FarmName>
                        <CollectPreferences><SelectedUploadMethod>NONE</SelectedUploadMethod><Seperator>,</Seperator><CollectToAscii>true</CollectToAscii>
                            <CollectToExcel>true</CollectToExcel><CollectDir><%= CollectFolder %></CollectDir></CollectPreferences>
                        <HousesToCollect/></FarmCollectDefinition></FarmsCollectSetting>
                </CollectSetting>
                <Preferences_set><comm_set><internet_comm_params>
                    <DirectInternetConnection>true</DirectInternetConnection>
                    <DirectInternetConnectionActive>true</DirectInternetConnectionActive>
                </internet_comm_params></comm_set></Preferences_set>
            </Config>.ToString())
        Dim farm As New XElement("DirectInternetList")
        For Each field As String() In {({"RecordID", "1"}), ({"Farm_Name", "StandIn"}), ({"DirectIP", "127.0.0.1"}),
                                       ({"DirectPort", CStr(StandIn.Port)}), ({"NumberOfControllersInSite", "2"}),
                                       ({"PRIMARY_controllers_names", String.Join("@", Enumerable.Range(1, 64).Select(Function(i) i & "-" & i))}),
                                       ({"NewRowIndicator", "False"})}
            farm.Add(New XElement(field(0), field(1)))
        Next
        For Each strField As String In {"Account_Name", "Account_Pwd", "iChip_SN", "Baute_Rate", "Controller_Type", "Farm_Phone", "SiteControllersIDImage",
                                        "SiteControllersIDImageAttribute", "RecordDate", "AccountID", "SensorDBServerIP", "SensorDBAccountName", "SensorDBAccountPWD"}
            farm.Add(New XElement(strField, ""))
        Next
        File.WriteAllText(modConsts.DBFolder & "FarmList.DB", New XElement("NewDataSet", farm).ToString())
    End Sub

    ''' <summary>
    ''' Starts the program and connects the farm; returns once both houses are loaded.
    ''' </summary>
    Public Sub Connect()
        CloseDialogs()
        MainForm = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
        MainForm.Show()
        Dim farmList As Form = WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmConnectInternet"), 30)
        Assert.NotNull(farmList)
        farmList.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnDial").PerformClick()
        Assert.True(WaitFor(Function() If(Houses.Count = 2 AndAlso Houses.All(Function(h) h.LoadConfigProcessSucceded) AndAlso ToolButton("btnCollect").Enabled, "", Nothing), 120) IsNot Nothing, "houses loaded")
    End Sub



    Public ReadOnly Property Site As Object
        Get
            Return GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        End Get
    End Property

    Public Function Houses() As List(Of FarmNet.cController)
        If Site Is Nothing Then Return New List(Of FarmNet.cController)
        ' The search adds to controllers_list on its own thread with no lock; the site's own copy walks
        ' the nodes (First, Next), which an add never breaks, where ToList's CopyTo outran a grown list.
        Return Site.SiteControllersList
    End Function

    Public Function ToolButton(name As String) As ToolStripItem
        Return MainForm.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = name)
    End Function

    Public Shared Function OpenForm(name As String) As Form
        Return WaitFor(Function() Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = name AndAlso f.Visible), 20)
    End Function

    Public Shared Function WaitFor(Of T As Class)(find As Func(Of T), seconds As Integer) As T
        Dim stopAt As DateTime = DateTime.Now.AddSeconds(seconds)
        Dim found As T = find()
        Do While found Is Nothing AndAlso DateTime.Now < stopAt
            Application.DoEvents()
            Threading.Thread.Sleep(20)
            found = find()
        Loop
        Return found
    End Function

    Public Function LogText() As String
        Return String.Join(vbLf, Directory.GetFiles(modConsts.LogsFolder).Select(Function(f) File.ReadAllText(f)))
    End Function

    Public Function Logs() As String
        Dim text As String = ""
        If Not Directory.Exists(modConsts.LogsFolder) Then Return ""
        For Each f In Directory.GetFiles(Folder, "*", SearchOption.AllDirectories).Where(Function(n) n.ToLower.Contains("log"))
            text &= f & vbLf & String.Join(vbLf, File.ReadAllLines(f).Where(Function(l) l.Contains("rror") Or l.Contains("xception") Or l.Contains(" at ")).Take(40)) & vbLf
        Next
        Return text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        StopClosing()
        Try
            Site.GetType().GetMethod("DisconnectConnection", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(Site, Nothing)
        Catch ex As Exception
        End Try
        ' The disconnect queues the farm list's reopening on the countdown, which would close the next
        ' test's farm list.
        FarmNet.modGlobals.ApplicationTimersClassObj.CountdownTimer.Stop()
        For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot MainForm).ToList()
            frm.Dispose()
        Next
        If MainForm IsNot Nothing Then
            MainForm.Hide()
            MainForm.Dispose()
        End If
        StandIn.Stop()
        Try
            Directory.Delete(Folder, True)
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' Plays the user at the program's modal boxes while a test runs: each message box is noted and
''' closed; each file or folder dialog is accepted, in DialogFolder or with DialogFile where set.
''' </summary>
Public Class DialogCloser
    ''' <summary>The texts of the message boxes the program showed (each is closed at once).</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The dialogs the program opened (each is accepted at once, in DialogFolder where one is set).</summary>
    Public ReadOnly Dialogs As New List(Of String)
    Public DialogFolder As String
    Public DialogFile As String
    Private WithEvents m_objMessageCloser As New Timer With {.Interval = 200}

    Public Sub CloseDialogs()
        m_objMessageCloser.Start()
    End Sub

    Public Sub StopClosing()
        m_objMessageCloser.Dispose()
    End Sub

    Private Sub CloseMessageBoxes(sender As Object, e As EventArgs) Handles m_objMessageCloser.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Messages.Add(box.Text & ": " & String.Join(" ", box.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(box)))))
            box.Close()
        Next
        ' A file or folder dialog: the folder the test named (else the one the program offers), then OK.
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "DialogForm" AndAlso f.Visible).ToList()
            Dim tree As FieldInfo = GetType(FolderBrowserDialog).GetField("folderBrowserTreeView", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim owner As Object = dialog.GetType().GetField("owner", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(dialog)
            If DialogFolder IsNot Nothing AndAlso TypeOf owner Is FolderBrowserDialog Then
                Dim view As Object = tree.GetValue(owner)
                view.GetType().GetProperty("SelectedPath").SetValue(view, DialogFolder)
                CType(owner, FolderBrowserDialog).SelectedPath = DialogFolder
            End If
            If DialogFile IsNot Nothing AndAlso TypeOf owner Is FileDialog Then
                CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner), ComboBox).Text = DialogFile
            End If
            Dialogs.Add(owner.GetType().Name)
            Dim ok As IButtonControl = If(dialog.AcceptButton, CType(AllControls(dialog).OfType(Of Button)().First(Function(c) c.Text = "OK"), IButtonControl))
            ok.PerformClick()
        Next
    End Sub

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function
End Class
