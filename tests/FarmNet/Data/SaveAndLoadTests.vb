Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' Save and load settings as a user runs them: the main window's Download Settings saves a house's
''' setting tables (those DB/SaveAndLoad.DB names for its family) to a .set file, Upload Settings
''' loads that file's house into another house. Two AC2000 broiler houses (the family whose
''' controller enables save and load) on the stand-in, loaded as clsSite loads them.
''' </summary>
<Collection("WinForms")>
Public Class SaveAndLoadTests

    Private Const FEEDING As Integer = 17

    ''' <summary>
    ''' The AC2000 language file (LANGUAGE_AC.CSV, not in the repository yet) as the program reads
    ''' it: the CONTROL menu with the tables the family saves, then the words.
    ''' </summary>
    Private Shared Sub WriteLanguageFile()
        Dim words = Function(text As String) String.Join(vbTab, Enumerable.Repeat(text, 10)) & New String(CChar(vbTab), 16)
        ' The menu columns as the program's language files lay them out (Language223.CSV's header).
        Dim lines As New List(Of String) From {File.ReadLines(modConsts.LanguageFolder & "Language223.CSV").First()}
        Dim items As String() = {"Control", "Temperature", "Min/Max Level", "Humidity", "Cooling", "Light", "Feeding", "Extra Systems", "Pressure", "Foggers"}
        For i As Integer = 0 To items.Length - 1
            lines.Add("Menu_Item_" & (i + 1) & vbTab & words(items(i)) & String.Join(vbTab, New Integer() {i + 1, If(i = 0, 0, 1), If(i = 0, 0, 1), Math.Max(i, 1), 0, 0}.Select(Function(n) CStr(n))) & vbTab & "ALL" & vbTab & "ALL" & vbTab & "0" & vbTab & vbTab & "ALL")
        Next
        ' A History menu, as every controller menu has (the collect lists its tables).
        lines.Add("Menu_Item_11" & vbTab & words("History") & String.Join(vbTab, {"11", "0", "0", "2", "0", "0", "ALL", "ALL", "0", "", "ALL"}))
        lines.Add("Menu_Item_12" & vbTab & words("Alarms") & String.Join(vbTab, {"12", "11", "1", "1", "0", "0", "ALL", "ALL", "0", "", "ALL"}))
        lines.AddRange({"END_OF_MENU_ITEMS", "START_OF_DEVICE_GROUP", "AC_RelayCode0" & vbTab & words("None"), "END_OF_DEVICE_GROUP",
                        "Ac2_On" & vbTab & words("On"), "Ac2_Off" & vbTab & words("Off")})
        File.WriteAllLines(modConsts.LanguageFolder & "LANGUAGE_AC.CSV", lines)
    End Sub

    Private Shared Function Button(form As Form, name As String) As Button
        Return CType(form.Controls.Find(name, True)(0), Button)
    End Function

    ''' <summary>
    ''' Two AC2000 broiler houses on the stand-in, loaded as clsSite loads them.
    ''' </summary>
    Private Shared Function TwoHouses() As XElement
        Dim settings = <ControllerStandIn Address="127.0.0.1" Port="0"/>
        For Each id As Integer In {1, 2}
            Dim controller = <Controller ID=<%= id %> Type=<%= CInt(ControllerType.AC2000_BROILER) %> ProtocolVersion="1" SubType="0" BigEndian="false"/>
            For Each command As Integer In [Enum].GetValues(GetType(AC2000_Broiler.Tablesi))
                controller.Add(<Table Command=<%= command %> Size="2048"/>)
            Next
            settings.Add(controller)
        Next
        Return settings
    End Function

    Private Shared Sub LoadHouses(program As ProgramController)
        WriteLanguageFile()
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing)
        Dim houses = CType(site.GetType().GetField("controllers_list").GetValue(site), LinkedList(Of FarmNet.cController))
        For Each id As Byte In {1, 2}
            Dim version As Byte() = program.StandIn.Controllers(id).Tables(1).Bytes
            BitConverter.GetBytes(CUShort(ControllerType.AC2000_BROILER << 8)).CopyTo(version, 0)
            BitConverter.GetBytes(CUInt(8 << 16 Or 13 << 8)).CopyTo(version, 2)
            ' clsSite's steps for a found house.
            Dim control As New FarmNet.cControl_AC2000Broiler(program.Communication.MessageAssembly)
            control.ControlNumber = id
            control.ControlType = ControllerType.AC2000Broiler
            Assert.True(control.SetControllerVersion(False))
            control.InitTablePreferencesBasicData()
            ' clsSite.LoadControllerCommandsData: the sizes DB\ControllersCommands.DB gives an 8.13 broiler.
            Dim commands As New XElement("CommandsSet")
            Utilities.GetControllerCommandsData(commands, ControllerType.AC2000Broiler, 8, 13, 0, 0)
            control.CommandsData = commands
            control.CreateMainScreenObject()
            control.ReceiveOnce()
            control.LoadControlLanguageFromCSV()
            control.InitiateTablePreferences()
            Assert.True(control.BuildMenu())
            houses.AddLast(control)
        Next
    End Sub

    ''' <summary>
    ''' Download Settings' window for house 1, saving to "Saved.set" in the folder.
    ''' </summary>
    Private Shared Function SaveWindow(program As ProgramController, folder As String) As Form
        CType(program.FormMember(Of Object)("btnDownloadSettings"), ToolStripItem).PerformClick()
        Dim save As Form = ProgramFarm.OpenForm("frmNewSaveSetting")
        Dim houseList As CheckedListBox = CType(save.Controls.Find("clbHouses", True)(0), CheckedListBox)
        Assert.Equal({1, 2}, houseList.Items.Cast(Of Integer)().ToArray())
        houseList.SetItemChecked(1, False)
        save.Controls.Find("txtFolder", True)(0).Text = folder
        save.Controls.Find("txtFileName", True)(0).Text = "Saved"
        Return save
    End Function

    ''' <summary>
    ''' Start until the window shows Done: each text its house and table labels showed, with the
    ''' bar's value then.
    ''' </summary>
    Private Shared Function Run(form As Form) As List(Of String)
        Dim texts As New List(Of String)
        Dim bar As ProgressBar = CType(form.Controls.Find("prgTables", True)(0), ProgressBar)
        Dim table As Control = form.Controls.Find("lblTableInProcess", True)(0)
        Dim show As EventHandler = Sub(label, e) texts.Add(CType(label, Control).Text & " " & bar.Value)
        AddHandler table.TextChanged, show
        AddHandler form.Controls.Find("lblHouseInProcess", True)(0).TextChanged, show
        Button(form, "btnStart").PerformClick()
        Assert.NotNull(ProgramFarm.WaitFor(Function() If(Button(form, "btnStart").Enabled AndAlso table.Text = "Done", "", Nothing), 60))
        RemoveHandler table.TextChanged, show
        RemoveHandler form.Controls.Find("lblHouseInProcess", True)(0).TextChanged, show
        Return texts
    End Function

    ''' <summary>
    ''' What Run gives for a house: its name, each table of DB/SaveAndLoad.DB's AC list with the
    ''' tables done before it, then Done with all.
    ''' </summary>
    Private Shared Function Shown(house As String) As String()
        Dim tables As String() = {"Temperature", "Min/Max Level", "Humidity", "Cooling", "Light", "Feeding", "Extra Systems", "Pressure", "Foggers", "Done"}
        Return {house & " 0"}.Concat(tables.Select(Function(table, done) table & " " & done)).ToArray()
    End Function

    <Fact>
    Public Sub SettingsOfOneHouseSavedToAFileAreLoadedIntoAnother()
        Dim closer As New DialogCloser
        Using program As New ProgramController(TwoHouses())
            closer.CloseDialogs()
            LoadHouses(program)
            ' Feeding (17): 80 bytes.
            Dim saved As Byte() = program.StandIn.Controllers(1).Tables(FEEDING).Bytes
            For i As Integer = 0 To 79
                saved(i) = CByte(i + 1)
            Next

            ' Download: house 1 to "Saved.set" in the folder given.
            Dim folder As String = Path.Combine(Path.GetTempPath(), "farmnet_set_" & Guid.NewGuid().ToString("N"))
            FarmNet.modGlobals.config_set.global_set(FarmNet.modGlobals.config_set.comm_set.conn_type) = "North"
            Dim save As Form = SaveWindow(program, folder)
            Run(save)
            Dim file As String = Path.Combine(folder, "Saved.set")
            Assert.Contains("<Table TableName=""Feeding"" TableCommand=""17""", IO.File.ReadAllText(file))
            ' The file names the farm.
            Assert.Contains("FarmName=""North""", IO.File.ReadAllText(file))
            save.Close()

            ' Upload: the file's house 1 into house 2.
            CType(program.FormMember(Of Object)("btnUploadSettings"), ToolStripItem).PerformClick()
            Dim load As Form = ProgramFarm.OpenForm("frmUploadSettingToController")
            closer.DialogFile = file
            Button(load, "btnBrowse").PerformClick()
            Dim map As DataGridView = CType(load.Controls.Find("grdUploadMap", True)(0), DataGridView)
            Dim row As DataGridViewRow = map.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "2")
            row.Cells(1).Value = "1"
            map.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "1").Cells(1).Value = "-"
            ' The window shows the house and each table as it is sent, the bar a step a table.
            Assert.Equal(Shown("House 2"), Run(load).Where(Function(text) Shown("House 2").Contains(text)))
            Dim loaded As Byte() = program.StandIn.Controllers(2).Tables(FEEDING).Bytes
            Assert.Equal(saved.Take(80), loaded.Take(80))
            load.Close()
            closer.StopClosing()
            Directory.Delete(folder, True)
        End Using
    End Sub

    ''' <summary>
    ''' Both houses (same type and version) saved to one file: the file holds each house (the second
    ''' took the first's place under its number).
    ''' </summary>
    <Fact>
    Public Sub TwoHousesOfOneTypeSavedToAFileAreBothKept()
        Dim closer As New DialogCloser
        Using program As New ProgramController(TwoHouses())
            closer.CloseDialogs()
            LoadHouses(program)
            Dim folder As String = Path.Combine(Path.GetTempPath(), "farmnet_set_" & Guid.NewGuid().ToString("N"))
            Dim save As Form = SaveWindow(program, folder)
            CType(save.Controls.Find("clbHouses", True)(0), CheckedListBox).SetItemChecked(1, True)
            Run(save)
            save.Close()
            Dim houses = XDocument.Load(Path.Combine(folder, "Saved.set")).Root.Elements().Select(Function(el) el.@HouseNumber & ":" & el.Elements().Count())
            Assert.Equal({"1:9", "2:9"}, houses.OrderBy(Function(h) h).ToArray())
            closer.StopClosing()
            Directory.Delete(folder, True)
        End Using
    End Sub

    ''' <summary>
    ''' The save window shows the house and each table as it is read, the bar a step a table, in a
    ''' first save and in a second one in the same window.
    ''' </summary>
    <Fact>
    Public Sub TheSaveWindowShowsEachTableAsItIsRead()
        Dim closer As New DialogCloser
        Using program As New ProgramController(TwoHouses())
            closer.CloseDialogs()
            LoadHouses(program)
            Dim folder As String = Path.Combine(Path.GetTempPath(), "farmnet_set_" & Guid.NewGuid().ToString("N"))
            Dim save As Form = SaveWindow(program, folder)
            Assert.Equal(Shown("House 1"), Run(save).Where(Function(text) Shown("House 1").Contains(text)))
            Assert.Equal(Shown("House 1").Skip(1), Run(save).Where(Function(text) Shown("House 1").Contains(text)))
            save.Close()
            closer.StopClosing()
            Directory.Delete(folder, True)
        End Using
    End Sub
End Class
