Imports System.IO
Imports System.Reflection
Imports Communication
Imports DalnoMex
Imports Xunit

''' <summary>
''' The jobs of the program's 2.82 controller class (cControl2_82, as clsSite creates it for a
''' Platinum3_082_AC2000CO2 controller) against the controller stand-in set to a 2.82 controller,
''' with the program's main window up (it sets the globals the class reads).
''' </summary>
<Collection("WinForms")>
Public Class Control282Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 9
    Private Const MAIN_SCREEN As Integer = 126
    Private Const MAIN_SCREEN_SIZE As Integer = 164
    Private Const TEMPERATURE_CURVE As Integer = 30
    Private Const CURVE_SIZE As Integer = 242
    Private Const CURVE_RECORD As Integer = 22
    Private Const HISTORY_TEMPERATURE As Integer = 83

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c282_" & Guid.NewGuid().ToString("N")) & "\"
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private ReadOnly m_objStandIn As ControllerStandIn.StandIn
    Private ReadOnly m_objCommunication As CommunicationManager
    Private ReadOnly m_frmMain As Form

    Public Sub New()
        modConsts.LanguageFolder = m_strFolder & "LanguageFiles\"
        modConsts.SettingFolder = m_strFolder & "Setting\"
        modConsts.DBFolder = m_strFolder & "DB\"
        modConsts.HistoryFolder = m_strFolder & "History\"
        modConsts.LogsFolder = m_strFolder & "Logs\"
        Directory.CreateDirectory(modConsts.DBFolder)
        Directory.CreateDirectory(modConsts.SettingFolder)
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        For Each strDir As String In {"LanguageFiles", Path.Combine("Skins", "Skin", "Icons"), Path.Combine("Skins", "CommonIcons")}
            Directory.CreateDirectory(Path.Combine(m_strFolder, strDir))
            For Each strFile As String In Directory.GetFiles(Path.Combine(strProgram, strDir))
                File.Copy(strFile, Path.Combine(m_strFolder, strDir, Path.GetFileName(strFile)))
            Next
        Next
        ' The 2.82 controller's language file: its menu (none here) and the texts its screens ask for.
        File.WriteAllLines(modConsts.LanguageFolder & "Language282.CSV", {"END_OF_MENU_ITEMS", String.Join(vbTab, {"PPE_House_Mode0", "Brooding", "Brooding", "Brooding", "Brooding", "Brooding", "Brooding", "Brooding", "Brooding"})})
        m_frmMain = CType(Activator.CreateInstance(GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.mfrmMain")), Form)
        m_frmMain.Show()
        Application.DoEvents()

        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="9" Type=<%= CInt(ControllerType.Platinum3_082_AC2000CO2) %> ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="126" Size=<%= MAIN_SCREEN_SIZE %>/>
                    <Table Command="30" Size=<%= CURVE_SIZE %>/>
                    <Table Command="11" Size="2"/>
                    <Table Command="13" Size="2"/>
                    <Table Command="83" Size="960"/>
                    <Table Command="39" Size="6"/>
                    <Table Command="31" Size="66"/>
                    <Table Command="22" Size="11"/>
                    <Table Command="123" Size="56"/>
                    <Table Command="120" Size="106"/>
                    <Table Command="121" Size="1"/>
                    <Table Command="7" Size="18"/>
                    <Table Command="129" Size="768"/>
                    <Table Command="130" Size="34"/>
                    <Table Command="132" Size="24"/>
                    <Table Command="60" Size="82"/>
                    <Table Command="65" Size="80"/>
                    <Table Command="21" Size="8"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program stops its timers when it closes; a reading timer left running would show the next
        ' test's table once more.
        If FarmNet.modGlobals.ApplicationTimersClassObj IsNot Nothing Then FarmNet.modGlobals.ApplicationTimersClassObj.StopAllTimers()
        m_frmMain.Hide()
        m_frmMain.Dispose()
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The controller as clsSite creates and loads it: its number and type, the configurator's
    ''' basic data, the commands set (sizes and versions), the main screen object and the language.
    ''' </summary>
    Private Function Controller282() As FarmNet.cControl2_82
        Dim control As New FarmNet.cControl2_82(m_objCommunication.MessageAssembly)
        control.ControlNumber = CONTROLLER_ID
        control.ControlType = ControllerType.Platinum3_082_AC2000CO2
        control.InitTablePreferencesBasicData()
        control.CommandsData = <CommandsSet>
                                   <Command_126><Size><%= MAIN_SCREEN_SIZE %></Size><Version>6</Version></Command_126>
                                   <Command_30><Size><%= CURVE_SIZE %></Size><Version>1</Version></Command_30>
                               </CommandsSet>
        control.CreateMainScreenObject()
        ' The site hands the program's sensors manager on; with no sensors account it is not registered.
        control.SetReferenceOFSensorsDBManager(If(FarmNet.modGlobals.g_objSensorsDBManager, New SensorsDBManager.clsSensorDBManager()))
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        control.InitMainScreenTableData()
        Return control
    End Function

    Private Function MainFormField(name As String) As Object
        Return m_frmMain.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(m_frmMain)
    End Function

    ''' <summary>
    ''' The house the user went into setting mode in: the site's house in focus, whose read and send
    ''' states the application's table timer steps through.
    ''' </summary>
    Private Shared Sub FocusOn(control As FarmNet.cControl2_82)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)
        control.ColumnIndexInMainScreenGrid = 1
        site.m_objHouseInFocus = site.controllers_list.AddLast(control)
        ' The house's setting tab, as the site adds it once the house is loaded.
        Dim addTab As MethodInfo = site.GetType().GetMethod("UpdateSettingTabs", BindingFlags.Instance Or BindingFlags.NonPublic)
        addTab.Invoke(site, {CInt(CONTROLLER_ID), [Enum].ToObject(addTab.GetParameters()(1).ParameterType, 0)})
    End Sub

    ''' <summary>Pumps the window messages (the timer's ticks) until the condition holds.</summary>
    Private Shared Function Pumped(condition As Func(Of Boolean), Optional seconds As Integer = 15) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        While Now < until
            Application.DoEvents()
            If condition() Then Return True
            Threading.Thread.Sleep(20)
        End While
        Return False
    End Function

    ''' <summary>
    ''' The Hot Keys list of a 2.82 shows each hot key's caption.
    ''' </summary>
    <Fact>
    Public Sub HotKeysListShowsTheCaptions()
        ' The shipped language file in place of the fixture's.
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        Dim control As FarmNet.cControl2_82 = Controller282()
        control.InitControlerSpecailMembers()
        control.SetHotKeysCaption()
        Dim hotKeys As ToolStripDropDownButton = CType(CType(m_frmMain.Controls.Find("ToolStrip1", True)(0), ToolStrip).Items("btnHotKeys"), ToolStripDropDownButton)
        Dim shown = hotKeys.DropDownItems.Cast(Of ToolStripItem)().Where(Function(i) i.Available).Select(Function(i) i.Text).ToList()
        Assert.Equal(9, shown.Count)
        Assert.Equal("Temperature and Humidity", shown(0))
        Assert.DoesNotContain("", shown)
    End Sub

    ''' <summary>
    ''' The main screen as the site lays it out for its houses (LoadMainScreenData: the rows
    ''' relevant to the 2.82, each house's defaults) and the house reads it: the growth day, the
    ''' tunnel reference and each of the 13 temperature sensors are shown in rows of their own.
    ''' </summary>
    <Fact>
    Public Sub MainScreenShowsTheControllersValues()
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(MAIN_SCREEN).Bytes
        BitConverter.GetBytes(21S).CopyTo(bytes, 74)
        BitConverter.GetBytes(2550S).CopyTo(bytes, 90)
        ' Temperature sensor 6 (of 13 from byte 94).
        BitConverter.GetBytes(3010S).CopyTo(bytes, 104)
        Dim control As FarmNet.cControl2_82 = Controller282()
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)
        site.controllers_list.AddLast(control)
        site.LoadMainScreenData()
        Dim manager As clsMainScreenParametersManager = CType(site.GetType().GetField("m_objMainScreenParametersManager", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(site), clsMainScreenParametersManager)

        Assert.Equal(MainScreenTableReadProcessStates.SUCCESSS, control.ReadAndDisplayMainScreenData())
        For Each key As MainScreenParametersKeys In {MainScreenParametersKeys.Growth_Day, MainScreenParametersKeys.TunnelReferenceTemperature, MainScreenParametersKeys.TemperatureSensor6}
            Assert.Contains(key, manager.DisplayedItemsKeys)
        Next
        Assert.Equal("21", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.Growth_Day, CONTROLLER_ID)))
        Assert.Equal("25.5", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.TunnelReferenceTemperature, CONTROLLER_ID)))
        Assert.Equal("(30.1)", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.TemperatureSensor6, CONTROLLER_ID)))
    End Sub

    ''' <summary>
    ''' Control > Temperature Curve as the menu opens it: the curve read from the controller fills the
    ''' main window's table grid; an edit there goes back with Send.
    ''' </summary>
    <Fact>
    Public Sub TemperatureCurveOpensInTheTableGridAndSendsTheEdit()
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMPERATURE_CURVE).Bytes
        BitConverter.GetBytes(1S).CopyTo(bytes, CURVE_RECORD)
        For i As Integer = 0 To 4
            BitConverter.GetBytes(30.0F + i).CopyTo(bytes, CURVE_RECORD + 2 + 4 * i)
        Next
        Dim control As FarmNet.cControl2_82 = Controller282()
        FocusOn(control)
        ' The Setting button: the table screen in place of the main screen.
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        control.SetReferenceToRequestedControllerTable("CONTROL", "Temperature Curve", "Temperature Curve", New List(Of TableGridEventsHandlerDefinition))
        Dim dt_tables As DataTable = CType(MainFormField("dt_tables"), DataTable)
        Assert.True(Pumped(Function() dt_tables.Rows.Count > 1), "state " & control.ReadingTableProcessState().ToString)
        Assert.IsType(Of Belrirel.TemperatureCurve)(FarmNet.modGlobals.TableObj)
        Assert.Equal(31.0, CDbl(dt_tables.Rows(0)(2)), 1)
        Dim dogGrid As DataGridView = CType(MainFormField("_dogGrid"), DataGridView)
        Assert.True(Pumped(Function() dogGrid.Columns.Count = 6), "columns " & dogGrid.Columns.Count & " state " & control.ReadingTableProcessState().ToString)
        ' Laid out in the house's tab: the grid is shown.
        Assert.True(dogGrid.Visible, "state " & control.ReadingTableProcessState().ToString)

        dt_tables.Rows(0)(2) = "28"
        control.TransmitAll()
        Assert.True(Pumped(Function() BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMPERATURE_CURVE).Bytes, CURVE_RECORD + 2 + 4) = 28.0F), "state " & control.ReadingTableProcessState().ToString)
        Assert.True(Pumped(Function() control.ReadingTableProcessState() = ReadWriteTablesStates.TRANSMIT_PROCESS_COMPLETED), "state " & control.ReadingTableProcessState().ToString)
    End Sub

    ''' <summary>
    ''' Control > Min/Max Level as the menu opens it, with the sizes the program's DB gives: the mode
    ''' (by day) picks the day table (31), whose records fill the table grid.
    ''' </summary>
    <Fact>
    Public Sub MinMaxLevelOpensItsDayTable()
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(31).Bytes
        BitConverter.GetBytes(7S).CopyTo(bytes, 6)
        bytes(10) = 90
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB")
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        control.SetReferenceToRequestedControllerTable("CONTROL", "Min/Max Level", "Min/Max Level", New List(Of TableGridEventsHandlerDefinition))
        Dim dt_tables As DataTable = CType(MainFormField("dt_tables"), DataTable)
        Assert.True(Pumped(Function() dt_tables.Rows.Count > 1), "state " & control.ReadingTableProcessState().ToString)
        Assert.Equal({"7", "90"}, dt_tables.Rows(0).ItemArray.Select(Function(o) CStr(o)).Where(Function(v) v = "7" OrElse v = "90"))
    End Sub

    ''' <summary>
    ''' Device > Curtain Levels, Set, with the shipped DB: the table's note (the window's lblNote, which the table
    ''' looks up by name) shows under the grid and above Send, and the window is laid out under its caption.
    ''' </summary>
    <Fact>
    Public Sub CurtainLevelsSetWindowShowsTheTablesNote()
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB")
        Dim commands As XElement = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        control.CommandsData = commands
        For Each command As Integer In {42, 104, 110}
            m_objStandIn.Controllers(CONTROLLER_ID).Tables(command) = New ControllerStandIn.Table With {.Command = command, .Bytes = New Byte(CInt(commands.Element("Command_" & command).<Size>.Value) - 1) {}}
        Next
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True
        control.SetReferenceToRequestedControllerTable("DEVICE", "Curtain Levels", "Curtain Levels", New List(Of TableGridEventsHandlerDefinition))
        Assert.True(Pumped(Function() CType(MainFormField("dt_tables"), DataTable).Rows.Count > 0), "state " & control.ReadingTableProcessState().ToString)
        control.Set_Refernce("Curtain Levels")
        Dim setForm As Form = Nothing
        Assert.True(Pumped(Function()
                               setForm = CType(GetType(FarmNet.modGlobals).GetField("set_form", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), Form)
                               Return setForm IsNot Nothing AndAlso setForm.Visible AndAlso Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled
                           End Function), "the set window is shown")
        Dim note As Control = setForm.Controls("lblNote")
        Assert.True(note IsNot Nothing AndAlso note.Visible, "no note")
        Assert.InRange(note.Top, setForm.Controls("datagrid").Bottom, setForm.Controls("cmdSend").Top - note.Height)
        Assert.NotEqual("", setForm.Controls("lblGridCaption").Text)
    End Sub

    ''' <summary>
    ''' Control > System Parameters opened after another table (whose layout gave the grid the table
    ''' font), with the shipped DB and language: the first section's title, in the grid's first row
    ''' (it has a top border where the column headers are hidden), is drawn.
    ''' </summary>
    <Fact>
    Public Sub SystemParametersDrawsItsFirstTitleAfterAnotherTable()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        For Each size As Integer() In {({40, 162}), ({131, 8}), ({52, 4})}
            tables(size(0)) = New ControllerStandIn.Table With {.Command = size(0), .Bytes = New Byte(size(1) - 1) {}}
        Next
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        File.Copy(Path.Combine(strProgram, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        Dim control As FarmNet.cControl2_82 = Controller282()
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True
        Dim dogGrid As DataGridView = CType(MainFormField("_dogGrid"), DataGridView)
        For Each key As String In {"Temperature Curve", "System Parameters"}
            control.SetReferenceToRequestedControllerTable("CONTROL", key, key, New List(Of TableGridEventsHandlerDefinition))
            Assert.True(Pumped(Function() FarmNet.modGlobals.TableObj.GetType().Name = key.Replace(" ", "") AndAlso CBool(MainFormField("m_boolFinishLoadTable")) AndAlso
                                   dogGrid.Visible AndAlso dogGrid.Rows.Count > 0 AndAlso dogGrid.Rows.Count = FarmNet.modGlobals.TableObj.TableTotalRows), key & " state " & control.ReadingTableProcessState().ToString)
        Next
        ' Inside the title cell's borders: more colours than its background's are the text.
        Dim cell As Drawing.Rectangle = dogGrid.GetCellDisplayRectangle(0, 0, False)
        Dim colours As New HashSet(Of Integer)
        Using bmp As New Drawing.Bitmap(dogGrid.Width, dogGrid.Height)
            dogGrid.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, dogGrid.Width, dogGrid.Height))
            For x As Integer = cell.Left + 3 To cell.Right - 3
                For y As Integer = cell.Top + 3 To cell.Bottom - 3
                    colours.Add(bmp.GetPixel(x, y).ToArgb())
                Next
            Next
        End Using
        Assert.True(colours.Count > 1, "'" & CStr(dogGrid.Rows(0).Cells(0).Value) & "' is not drawn")
    End Sub

    ''' <summary>
    ''' Test > Analog Sensors as the menu opens it, with the sizes the program's DB gives: the two
    ''' cards' readings fill the table grid, and the refresh timer shows the next reading.
    ''' </summary>
    <Fact>
    Public Sub AnalogSensorsTestShowsAndRefreshesTheReadings()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        ' Both analog cards plugged in (plug and play, layout 6: alarm, digital, five slots, the cards).
        tables(22).Bytes(7) = 1
        tables(22).Bytes(8) = 1
        BitConverter.GetBytes(42S).CopyTo(tables(123).Bytes, 0)
        BitConverter.GetBytes(250S).CopyTo(tables(123).Bytes, 28)
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB")
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True
        Try
            control.SetReferenceToRequestedControllerTable("TEST", "Analog Sensors", "Analog Sensors", New List(Of TableGridEventsHandlerDefinition))
            Dim dt_tables As DataTable = CType(MainFormField("dt_tables"), DataTable)
            Assert.True(Pumped(Function() dt_tables.Rows.Count = 11), "state " & control.ReadingTableProcessState().ToString)
            Assert.Equal({"1", "42", "250"}, dt_tables.Rows(0).ItemArray.Select(Function(o) CStr(o)))

            BitConverter.GetBytes(43S).CopyTo(tables(123).Bytes, 0)
            Assert.True(Pumped(Function() CStr(dt_tables.Rows(0)(1)) = "43"), "shows " & CStr(dt_tables.Rows(0)(1)))
        Finally
            FarmNet.modGlobals.ApplicationTimersClassObj.m_timerRefreshTables.Stop()
            Pumped(Function() FarmNet.modGlobals.testTablesThread Is Nothing OrElse Not FarmNet.modGlobals.testTablesThread.IsAlive)
        End Try
    End Sub

    ''' <summary>
    ''' Test > Switches And Relays as the menu opens it, with the shipped DB and language: the relay
    ''' test reads the relays' names and states, and follows a state the controller changes.
    ''' </summary>
    <Fact>
    Public Sub RelayTestShowsAndFollowsTheRelays()
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        File.Copy(Path.Combine(strProgram, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        ' Relay 1 (its layout record's first byte) is the first heater, on the first card, closed.
        tables(60).Bytes(2) = Belrirel.modConsts.Relays.HEAT1
        tables(21).Bytes(0) = RelayCardType.BIPOLAR_TYPE1
        tables(MAIN_SCREEN).Bytes(33) = RelayStatus.CLOSED
        Dim control As FarmNet.cControl2_82 = Controller282()
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        control.SetReferenceToRequestedControllerTable("TEST", "Switches And Relays", "Switches And Relays", New List(Of TableGridEventsHandlerDefinition))
        Dim card As Control = Nothing
        Assert.True(Pumped(Function()
                               Dim relays As Form = Application.OpenForms.OfType(Of FarmNet.frmRelays)().FirstOrDefault()
                               If relays Is Nothing OrElse Not relays.Visible Then Return False
                               card = relays.Controls("MainPanel").Controls("GroupBox1")
                               Return card.Controls("lblName1").Text = "HEAT1"
                           End Function), "status " & control.RelayTestStatus.ToString)
        Assert.True(card.Controls("PB1").Visible)
        ' The relay's state is no more known: its picture goes.
        tables(MAIN_SCREEN).Bytes(33) = RelayStatus.NOT_EXIST
        Assert.True(Pumped(Function() Not card.Controls("PB1").Visible))
        control.CloseRelayTestForm()
    End Sub

    ''' <summary>
    ''' The natural vents (COOL_PAD1-4) have the vision items Natural1-4: vent 3, the only one in the
    ''' layout, is written to its own item, and vent 1's stays unwritten.
    ''' </summary>
    <Fact>
    Public Sub VisionWritesNaturalVent3ToItsOwnItem()
        Dim control As FarmNet.cControl2_82 = Controller282()
        Dim layout = CType(GetType(FarmNet.cController).GetField("_RelaysLayout", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(control), Object())
        layout(1) = Belrirel.modConsts.Relays.COOL_PAD3
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)
        site.controllers_list.AddLast(control)
        site.LoadMainScreenData()
        modConsts.VisionFolder = m_strFolder
        Dim vision As FarmNet.cVision = FarmNet.modGlobals.g_objVision
        FarmNet.modGlobals.g_objVision = New FarmNet.cVision
        Try
            control.UpdateVision()
            Assert.Equal({Nothing, "0"}, {FarmNet.modGlobals.g_objVision(VISION_ITEMS.Natural1), FarmNet.modGlobals.g_objVision(VISION_ITEMS.Natural3)})
        Finally
            FarmNet.modGlobals.g_objVision = vision
        End Try
    End Sub

    ''' <summary>
    ''' History > Temperature as the menu opens it: the site's history manager reads the days up to
    ''' the growth day into the table grid; the Graph button charts them.
    ''' </summary>
    <Fact>
    Public Sub TemperatureHistoryIsShownAndCharted()
        BitConverter.GetBytes(2S).CopyTo(m_objStandIn.Controllers(CONTROLLER_ID).Tables(13).Bytes, 0)
        Dim history As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(HISTORY_TEMPERATURE).Bytes
        ' A day's record: average, minimum, maximum (SolnoLio's ControllerHistorySensorData).
        For i As Integer = 0 To 5
            BitConverter.GetBytes({21.0F, 20.0F, 22.0F, 24.0F, 23.0F, 25.0F}(i)).CopyTo(history, 4 * i)
        Next
        Dim control As FarmNet.cControl2_82 = Controller282()
        FocusOn(control)

        control.SetReferenceToRequestedControllerTable("HISTORY", "Temperature", "Temperature", New List(Of TableGridEventsHandlerDefinition))
        Assert.True(Pumped(Function() CType(MainFormField("dt_tables"), DataTable).Rows.Count > 1))
        Assert.Equal("24.0", CType(MainFormField("dt_tables"), DataTable).Rows(1)(2).ToString)
        Dim formsBefore As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        control.LoadChart()
        Dim chart As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) Not formsBefore.Contains(f))
        Assert.NotNull(chart)
        chart.Close()
        chart.Dispose()
    End Sub

    ''' <summary>
    ''' History > History View as the menu opens it: its History Setup (55) is read whole with it, and
    ''' the view shows a column for each item ticked there (growth day, time, target temperature), with
    ''' the controller's records (82: a Short an item, the first one's day its index, in Shorts).
    ''' </summary>
    <Fact>
    Public Sub HistoryViewShowsTheColumnsItsHistorySetupTicks()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        Dim setup(125) As Byte
        setup(0) = 1 : setup(2) = 1 : setup(6) = 1
        tables(55) = New ControllerStandIn.Table With {.Command = 55, .Bytes = setup}
        tables(82) = New ControllerStandIn.Table With {.Command = 82, .Bytes = {6S, 660S, 201S, 7S, 720S, 202S}.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray()}
        Dim control As FarmNet.cControl2_82 = Controller282()
        FocusOn(control)
        Dim shown As Func(Of DataTable) = Function() CType(MainFormField("dt_tables"), DataTable)
        ' A refused read's message is closed: the view is then not shown.
        Using closer As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList().ForEach(Sub(f) f.Close())
            closer.Start()
            control.SetReferenceToRequestedControllerTable("HISTORY", "History View", "History View", New List(Of TableGridEventsHandlerDefinition))
            Assert.True(Pumped(Function() shown().Columns.Count = 3 AndAlso shown().Rows.Count = 2), "columns " & shown().Columns.Count & ", rows " & shown().Rows.Count)
        End Using
        Assert.Equal({"007", "12:00", "20.2"}, shown().Rows(0).ItemArray.Select(Function(v) v.ToString()))
    End Sub

    ''' <summary>
    ''' The index of a day history (temperature, humidity...) is the controller's growth day: on the
    ''' 2.82 that is table 13, while its table 11 holds the run time.
    ''' </summary>
    <Fact>
    Public Sub DayHistoryIndexIsTheGrowthDay()
        BitConverter.GetBytes(35S).CopyTo(m_objStandIn.Controllers(CONTROLLER_ID).Tables(13).Bytes, 0)
        BitConverter.GetBytes(400S).CopyTo(m_objStandIn.Controllers(CONTROLLER_ID).Tables(11).Bytes, 0)
        Dim control As FarmNet.cControl2_82 = Controller282()
        Dim index As SolnoLio.cTable = Nothing

        control.SetReferenceToHistoryDBPropertyCommand(index, "Temperature")
        Assert.True(index.ReadData(CONTROLLER_ID))
        index.CopyData(DataDirection.FromController)
        Assert.Equal(35UI, CType(index, SolnoLio.HistoryPropertyBaseTable).CurrentControllerTableIndex)
    End Sub

    ''' <summary>
    ''' The hot key as the house makes it (CreateRequestedHotKey, with the shipped DB's sizes), read
    ''' and shown as the hot keys manager and the site do.
    ''' </summary>
    Private Function HotKeyGrid(hotKey As Byte) As DataTable
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        Dim args As Object() = {hotKey, Nothing}
        GetType(FarmNet.cControl2_82).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, args)
        Dim table As SolnoLio.cTable = CType(args(1), SolnoLio.cTable)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromController)
        Return ProgramController.GridOf(table)
    End Function

    ''' <summary>
    ''' Light Status (4): the lights by their relays' names, the relay's state (the shipped language
    ''' file), the dimmed light's new and present intensity, its analog output set to light 1
    ''' (function 5).
    ''' </summary>
    <Fact>
    Public Sub LightStatusShowsTheLightsIntensity()
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        BitConverter.GetBytes(75.0F).CopyTo(tables(132).Bytes, 4)
        BitConverter.GetBytes(60.5F).CopyTo(tables(132).Bytes, 8)
        tables(65).Bytes(0) = 5
        tables(60).Bytes(2) = Belrirel.modConsts.Relays.light1
        Dim light As DataTable = HotKeyGrid(4)
        Assert.Equal("LIGHT1", light.Rows(0)(0).ToString)
        ' Light 1 is laid on relay 1, whose output is off.
        Assert.Equal("Off", light.Rows(0)(1).ToString)
        Assert.Equal("75%", light.Rows(0)(2).ToString)
        Assert.Equal("60.5%", light.Rows(0)(3).ToString)
        Assert.Equal("-----", light.Rows(1)(2).ToString)
    End Sub

    ''' <summary>
    ''' Weather Station (7): the station's house and humidity.
    ''' </summary>
    <Fact>
    Public Sub WeatherStationShowsTheStationsReadings()
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(7).Bytes
        bytes(0) = 2
        BitConverter.GetBytes(653S).CopyTo(bytes, 14)
        Dim weather As DataTable = HotKeyGrid(7)
        Assert.Equal("2", weather.Rows(0)(1).ToString)
        Assert.Equal("65.3", weather.Rows(2)(1).ToString)
    End Sub

    ''' <summary>
    ''' Water (9) and Feed Consumption (10) read one table: the water's set, then the feed's.
    ''' </summary>
    <Fact>
    Public Sub WaterAndFeedConsumptionShowTheirHours()
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(129).Bytes
        BitConverter.GetBytes(40.0F).CopyTo(bytes, 0)
        BitConverter.GetBytes(12.0F).CopyTo(bytes, 384)
        Assert.Equal("40", HotKeyGrid(9).Rows(0)(2).ToString)
        Assert.Equal("12", HotKeyGrid(10).Rows(0)(2).ToString)
    End Sub

    ''' <summary>
    ''' Natural Status (6) from the hot keys block (120), Analog Output (5) from its own table (130).
    ''' </summary>
    <Fact>
    Public Sub NaturalStatusAndAnalogOutputShowTheControllersValues()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        ' Min_Vent(2): after the curtains, twelve Shorts and the four brooding temperatures.
        BitConverter.GetBytes(25S).CopyTo(tables(120).Bytes, 64)
        ' The eight outputs' percentages close the table.
        tables(130).Bytes(26) = 42
        Assert.Equal("25%", HotKeyGrid(6).Rows(0)(1).ToString)
        Assert.Equal("42%", HotKeyGrid(5).Rows(0)(2).ToString)
    End Sub

    ''' <summary>
    ''' Temperature and Humidity (0) and Curve Status (1) read the hot keys block, the setup (59), zero
    ''' pressure (16) and the main screen: they are read while the controller answers them all, and a
    ''' table it doesn't answer (here zero pressure) fails the read.
    ''' </summary>
    <Fact>
    Public Sub TempAndCurveHotKeysFailWhenATableIsNotAnswered()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        tables(59) = New ControllerStandIn.Table With {.Command = 59, .Bytes = New Byte(12) {}}
        tables(16) = New ControllerStandIn.Table With {.Command = 16, .Bytes = New Byte(3) {}}
        For Each hotKey As Byte In {0, 1}
            HotKeyGrid(hotKey)
        Next
        tables.Remove(16)
        For Each hotKey As Byte In {0, 1}
            Dim control As FarmNet.cControl2_82 = Controller282()
            control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
            Dim args As Object() = {hotKey, Nothing}
            GetType(FarmNet.cControl2_82).GetMethod("CreateRequestedHotKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, args)
            Assert.False(CType(args(1), SolnoLio.cTable).ReadData(CONTROLLER_ID, 0US))
        Next
    End Sub

    ''' <summary>
    ''' Light Status (4) as the Hot Keys list opens it (clsSite.CreateHotKey): its window's grid, shown
    ''' once read, keeps the column headers the table gives it.
    ''' </summary>
    <Fact>
    Public Sub HotKeyWindowKeepsTheTablesColumnHeaders()
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        Dim control As FarmNet.cControl2_82 = Controller282()
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        control.InitControlerSpecailMembers()
        control.SetHotKeysCaption()
        FocusOn(control)
        Dim site As Object = GetType(FarmNet.modGlobals).GetField("mySite", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)

        site.CreateHotKey(4, 4)
        Dim window As FarmNet.FrmHotKeys = Nothing
        Assert.True(Pumped(Function()
                               window = Application.OpenForms.OfType(Of FarmNet.FrmHotKeys)().FirstOrDefault()
                               Return window IsNot Nothing AndAlso window.Controls("datagrid").Visible
                           End Function))
        ' A few reads more.
        Pumped(Function() False, 2)
        Dim grid As DataGridView = CType(window.Controls("datagrid"), DataGridView)
        Assert.Equal("Relay", grid.Columns(1).HeaderText)
        window.Close()
    End Sub

    ''' <summary>
    ''' Scale > Feed Conversion as the menu opens it, with the shipped DB's sizes, on a sexed scale: a
    ''' day's average weight (the fifth block of scale history 97), its feed (86) over its birds (89).
    ''' </summary>
    <Fact>
    Public Sub FeedConversionShowsTheAverageWeights()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        For Each size As Integer() In {({97, 4000}), ({133, 5}), ({86, 960}), ({89, 2880})}
            tables(size(0)) = New ControllerStandIn.Table With {.Command = size(0), .Bytes = New Byte(size(1) - 1) {}}
        Next
        BitConverter.GetBytes(2.5F).CopyTo(tables(97).Bytes, 3206)
        BitConverter.GetBytes(10.0F).CopyTo(tables(86).Bytes, 0)
        BitConverter.GetBytes(4).CopyTo(tables(89).Bytes, 24)
        Dim control As FarmNet.cControl2_82 = Controller282()
        control.GrowthDay = 2
        control.InitiateTablePreferences()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        control.SetReferenceToRequestedControllerTable("SCALE", "Feed Conversion", "Feed Conversion", New List(Of TableGridEventsHandlerDefinition))
        Dim dt_tables As DataTable = CType(MainFormField("dt_tables"), DataTable)
        Assert.True(Pumped(Function() dt_tables.Rows.Count = 2 AndAlso Not IsDBNull(dt_tables.Rows(0)(3))), "state " & control.ReadingTableProcessState().ToString)
        Assert.Equal({"1", "2.50", "10", "1.00"}, dt_tables.Rows(0).ItemArray.Select(Function(o) CStr(o)))
    End Sub

    ''' <summary>
    ''' With the 2.82 in focus (an AC2000 column, say, having hidden them) the main window shows the Relay
    ''' and Hot Keys buttons: modMain's Platinum case is the 2.82's type.
    ''' </summary>
    <Fact>
    Public Sub RelayAndHotKeysButtonsShowFor282InFocus()
        FocusOn(Controller282())
        Dim items As ToolStripItemCollection = CType(m_frmMain.Controls.Find("ToolStrip1", True)(0), ToolStrip).Items
        items("btnRelay").Visible = False
        items("btnHotKeys").Visible = False
        GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.modMain").GetMethod("EnableDisableMainScreenMenuButton", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(Nothing, Nothing)
        Assert.True(items("btnRelay").Available AndAlso items("btnHotKeys").Available)
    End Sub

    ''' <summary>
    ''' Installation > Relay Layout as the menu opens it, with the shipped DB's sizes and language file: a
    ''' relay's function is its code's own name (relay 1 HEAT1, relay 2 TUN_FAN1).
    ''' </summary>
    <Fact>
    Public Sub RelayLayoutNamesTheRelaysByTheirCodes()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        tables(59) = New ControllerStandIn.Table With {.Command = 59, .Bytes = New Byte(12) {}}
        tables(60).Bytes(2) = 1
        tables(60).Bytes(4) = 41
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        control.SetReferenceToRequestedControllerTable("INSTALLATION", "Relay Layout", "Relay Layout", New List(Of TableGridEventsHandlerDefinition))
        Dim dt_tables As DataTable = CType(MainFormField("dt_tables"), DataTable)
        Assert.True(Pumped(Function() dt_tables.Rows.Count > 1 AndAlso Not IsDBNull(dt_tables.Rows(1)(1))), "state " & control.ReadingTableProcessState().ToString)
        Assert.Equal({"HEAT1", "TUN FAN1"}, {CStr(dt_tables.Rows(0)(1)), CStr(dt_tables.Rows(1)(1))})
    End Sub

    ''' <summary>
    ''' Installation > Relay Layout sent back as it was read: the grid shows the relays' names (HEAT1,
    ''' TUN FAN1), and the controller gets their codes (1, 41) with relay 0's fixed code 10.
    ''' </summary>
    <Fact>
    Public Sub RelayLayoutSendsTheCodesOfTheNamesItShows()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        tables(59) = New ControllerStandIn.Table With {.Command = 59, .Bytes = New Byte(12) {}}
        tables(60).Bytes(2) = 1
        tables(60).Bytes(4) = 41
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        control.SetReferenceToRequestedControllerTable("INSTALLATION", "Relay Layout", "Relay Layout", New List(Of TableGridEventsHandlerDefinition))
        Dim dogGrid As DataGridView = CType(MainFormField("_dogGrid"), DataGridView)
        Assert.True(Pumped(Function() dogGrid.Visible AndAlso dogGrid.Rows.Count = 40), "state " & control.ReadingTableProcessState().ToString)
        Assert.Equal("HEAT1", CStr(dogGrid.Rows(0).Cells(1).Value))

        control.TransmitAll()
        Assert.True(Pumped(Function() control.ReadingTableProcessState() = ReadWriteTablesStates.TRANSMIT_PROCESS_COMPLETED), "state " & control.ReadingTableProcessState().ToString)
        Assert.Equal(New Byte() {10, 1, 41}, {tables(60).Bytes(0), tables(60).Bytes(2), tables(60).Bytes(4)})
    End Sub

    ''' <summary>
    ''' Relay Layout's lower grid shows the card type of the relay selected in the table grid
    ''' (switch cards 1-3 Cooling, Heating, Stage Relay): the main window raises the cell's entry to
    ''' the table's registration (SelectionChanged), whether a click or a key moved it there.
    ''' </summary>
    <Fact>
    Public Sub RelayLayoutsCardGridFollowsTheSelectedRelay()
        Dim tables = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        tables(59) = New ControllerStandIn.Table With {.Command = 59, .Bytes = New Byte(12) {}}
        tables(21).Bytes = {RelayCardType.Cooling, RelayCardType.Heating, RelayCardType.Stage_Relay, 0, 0, 0, 0, 0}
        Dim strProgram As String = Path.GetDirectoryName(New Uri(GetType(FarmNet.modGlobals).Assembly.CodeBase).LocalPath)
        File.Copy(Path.Combine(strProgram, "LanguageFiles", "Language282.CSV"), modConsts.LanguageFolder & "Language282.CSV", True)
        Dim control As FarmNet.cControl2_82 = Controller282()
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "ControllersCommands.DB"), modConsts.DBFolder & "ControllersCommands.DB", True)
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        FocusOn(control)
        CType(MainFormField("_SettingTablesScreenPanel"), Panel).Visible = True

        ' The main window's list of the table's grid events, as its tables menu hands it on.
        control.SetReferenceToRequestedControllerTable("INSTALLATION", "Relay Layout", "Relay Layout", CType(MainFormField("m_objListSettingTablesGridEventRequest"), List(Of TableGridEventsHandlerDefinition)))
        Dim dogGrid As DataGridView = CType(MainFormField("_dogGrid"), DataGridView)
        Dim cards As DataGridView = CType(MainFormField("_doggrid2"), DataGridView)
        Assert.True(Pumped(Function() dogGrid.Visible AndAlso dogGrid.Rows.Count = 40 AndAlso cards.Visible), "state " & control.ReadingTableProcessState().ToString)
        Dim shown As New List(Of String)
        For Each relay As Integer In {6, 11, 12}
            dogGrid.CurrentCell = dogGrid.Rows(relay - 1).Cells(1)
            shown.Add(CStr(cards.Rows(0).Cells(0).Value))
        Next
        Assert.Equal({"Heating", "Stage Relay (1, 3)", "Stage Relay (2, 4)"}, shown)
    End Sub

End Class
