Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The settings screens run as a user runs them from the main window's menus; each change is read
''' back as the next start reads Setting\Config.xml.
''' </summary>
<Collection("WinForms")>
Public Class SettingsScreensTests

    Private Const LOCAL_CONFIG As String = "<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><comm_set><conn_type>LocalSerial</conn_type></comm_set></Config>"

    <Fact>
    Public Sub TheChosenLanguageIsKept()
        Using program As New ProgramWindow
            program.Click("LanguageToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmLanguage")
            frm.Controls.OfType(Of ComboBox)().First().SelectedItem = Lang.SPANISH
            frm.Controls.OfType(Of Button)().First().PerformClick()
            Assert.Equal(Lang.SPANISH, ProgramWindow.Restart().global_set.languageIndex)
        End Using
    End Sub

    ''' <summary>
    ''' An English start (the configuration reads it as French) shows the controllers' menus in
    ''' that language: the 2.23 family's and the pig controller's menu files, as their English reads.
    ''' </summary>
    <Fact>
    Public Sub AnEnglishStartShowsTheControllerMenusInItsLanguage()
        Using program As New ProgramWindow
            Dim lng As Lang = FarmNet.modGlobals.config_set.global_set.languageIndex
            Dim menu As New SolnoLio.clsControllerMenu(modConsts.LanguageFolder & "Language223.CSV")
            Assert.True(menu.BuildMenu(ControllerType.PLATINUM_PLUS, {3, 23, 1}, VentMode.PRECISION.ToString))
            Assert.Equal("Temperature Curve", menu.MenuItemName("Control", CByte(0), lng))
            Dim pigs As New SolnoLio.clsControllerMenu(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(ProgramWindow).Assembly.CodeBase).LocalPath),
                                                                       "..", "..", "..", "017_PlatinumPigs", "LanguageFiles", "PP_PIGS_MENU.CSV"))
            Assert.True(pigs.BuildMenu(ControllerType.Platinum3_23_AC2000Pigs, {4, 6, 1}, CType(0, VentMode).ToString))
            Assert.Equal("Growth Day And Group", pigs.MenuItemName("MANAGEMENT", CByte(2), lng))
        End Using
    End Sub

    ''' <summary>
    ''' The prompts and messages whose keys end in a number read as English, not as the key: the
    ''' program's (delete a farm, unsent changes, the collect's end, the tray balloon) and a
    ''' controller's value-out-of-range message.
    ''' </summary>
    <Fact>
    Public Sub MessagesReadAsEnglishNotAsTheirKey()
        Using program As New ProgramWindow
            For Each key As String In {"COMMON_Question7", "COMMON_Question8", "COMMON_Message3", "COMMON_Tray_Msg0"}
                Assert.DoesNotMatch("\d$", CStr(FarmNet.modGlobals.Language(key)))
            Next
            Dim range As String = IO.File.ReadAllLines(modConsts.LanguageFolder & "LANGUAGE_RSW2.CSV").First(Function(l) l.StartsWith("RSW2_Msg0" & vbTab))
            Assert.DoesNotMatch("\d$", range.Split(CChar(vbTab))(FarmNet.modGlobals.config_set.global_set.languageIndex))
        End Using
    End Sub

    ''' <summary>
    ''' A 2.82 history table as the house makes it: the house loaded as the site loads it (its
    ''' version's commands set, its language file), the history's key requested (its index table,
    ''' as the history manager asks first), the table initialized.
    ''' </summary>
    Private Shared Function History282(Of T As SolnoLio.cHistoryTable)(table As T, key As String) As T
        Dim control As New FarmNet.cControl2_82(Nothing)
        control.ControlType = ControllerType.Platinum3_082_AC2000CO2
        control.InitTablePreferencesBasicData()
        control.CommandsData = Utilities.GetControllerCommandsData(New XElement("CommandsSet"), control.ControlType, 2, 82, 5, -1)
        control.LoadControlLanguageFromCSV()
        control.InitiateTablePreferences()
        Dim index As SolnoLio.cTable = Nothing
        control.SetReferenceToHistoryDBPropertyCommand(index, key)
        control.InitializeRequestedTableObject(table, key)
        Return table
    End Function

    ''' <summary>
    ''' The 2.82's History > Alarms and Table Of Events name their columns (their header keys had
    ''' no row in Language282.CSV: blank, KeyNotFound logged) and an event's message reads Event,
    ''' its source and the record's number (events 42 and 43 give it as high.low): it was empty.
    ''' </summary>
    <Fact>
    Public Sub The282AlarmsAndEventsNameTheirColumnsAndEvents()
        Using program As New ProgramWindow
            Dim alarms As Belrirel.NewHistoryAlarm = History282(New Belrirel.NewHistoryAlarm, "Alarms")
            Dim events As Belrirel.NewHistoryEvent = History282(New Belrirel.NewHistoryEvent, "Table Of Events")
            Assert.Equal({"", "Message", "On Day", "On Time", "Off Day", "Off Time"}, alarms.TableLanguagesColumn.Values(0))
            Assert.Equal({"", "Message", "Day", "Time"}, events.TableLanguagesColumn.Values(0))
            Dim message As Reflection.MethodInfo = GetType(SolnoLio.PlatinumHistoryMessages).GetMethod("GetEventMessage", ProgramWindow.FLAGS)
            Assert.Equal("Event 42 #3.5", message.Invoke(events, {42, "53", "PPE_Event_list"}))
        End Using
    End Sub

    ''' <summary>
    ''' The 2.82's History > Heaters (as Radiant Heaters, on the same base) and Digital Counters name
    ''' each column: a heater's low and high with its number, each counter's daily and total, not the
    ''' key spelled out ("Rad Heaters Column Header Low1") nor one name twice ("Counter Daily").
    ''' </summary>
    <Fact>
    Public Sub The282HeatersAndDigitalCountersNameEachColumn()
        Using program As New ProgramWindow
            Dim heaters As Belrirel.NewHistoryHeaters = History282(New Belrirel.NewHistoryHeaters, "Heaters")
            Dim counters As Belrirel.NewHistoryDigitalCounters = History282(New Belrirel.NewHistoryDigitalCounters, "Digital Counters")
            Assert.Equal({"Day", "Low 1", "High 1", "Low 2"}, heaters.TableLanguagesColumn.Values(0).Take(4))
            Assert.Equal({"Day", "Counter 1 Daily", "Counter 1 Total", "Counter 2 Daily", "Counter 2 Total"}, counters.TableLanguagesColumn.Values(0))
        End Using
    End Sub

    ''' <summary>
    ''' Setup > Collect Main Screen names each resolution by its text (COMMON_CollectResulotion_ and
    ''' the value's name), not by the enum's name, shows the one set and keeps the one chosen.
    ''' </summary>
    <Fact>
    Public Sub TheCollectMainScreenResolutionIsNamedAndKept()
        Using program As New ProgramWindow
            program.Click("CollectMainScreenToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmCollectMainScreen")
            Dim cmb As ComboBox = frm.Controls.OfType(Of ComboBox)().First()
            Assert.Equal("One Hour", cmb.Text)
            Assert.All(cmb.Items.Cast(Of String)(), Sub(text) Assert.DoesNotMatch("_|[A-Z]{2}|^$", text))
            cmb.SelectedItem = "Two Hours"
            frm.AcceptButton.PerformClick()
            Assert.Equal(COLLECT_RESULOTION.Two_Hours, ProgramWindow.Restart().main_screen_set.CollectResolution)
            Assert.Equal("Two_Hours", XElement.Load(modConsts.SettingFolder & "Config.xml").<main_screen_set>.<CollectResolution>.Value)
        End Using
    End Sub

    <Fact>
    Public Sub TheNetworkSetupIsKept()
        Using program As New ProgramWindow(LOCAL_CONFIG)
            program.Click("NetworkSetupToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmNetworkSetup")
            ProgramWindow.Find(Of ComboBox)(frm, "cmbConnection").SelectedIndex = 1
            ProgramWindow.Find(Of Button)(frm, "btnOk").PerformClick()
            Assert.NotNull(ProgramWindow.OpenForm("frmModemDial"))
            Dim config As FarmNet.Config = ProgramWindow.Restart()
            Assert.Equal(Utilities.TransportDevices.Modem, CType(config.comm_set.conn_type, Utilities.TransportDevices))
            Assert.Equal("", CStr(config.global_set(CType(config.comm_set.conn_type, Utilities.TransportDevices))))
        End Using
    End Sub

    <Fact>
    Public Sub TheCustomizedMainScreenIsKept()
        Using program As New ProgramWindow
            ProgramWindow.WhenShown("frmScreenSetup", Sub(frm)
                                                          frm.Controls.OfType(Of CheckBox)().First().Checked = True
                                                          frm.Controls.OfType(Of Button)().First().BackColor = Color.Red
                                                          frm.AcceptButton.PerformClick()
                                                      End Sub)
            program.Member(Of ToolStripItem)(program.Main, "CustomizeMainScreenToolStripMenuItem").Enabled = True
            program.Click("CustomizeMainScreenToolStripMenuItem")
            Dim config As FarmNet.Config = ProgramWindow.Restart()
            Dim ct As Integer = config.comm_set.conn_type
            Assert.True(config.main_screen_set.cust_main_screen(ct))
            Assert.Equal(Color.Red.ToArgb, config.AppColorsSettings.MainFirstBackColor(ct))
        End Using
    End Sub

    ''' <summary>
    ''' No menu item opens the preferences any more (the designer holds none for its handler); the
    ''' form is made as mfrmMain.ShowPreferences makes it.
    ''' </summary>
    <Fact>
    Public Sub AnEditedPreferenceIsKeptAndAWrongValueRefused()
        Using program As New ProgramWindow
            Using frm As Form = CType(Activator.CreateInstance(ProgramWindow.ProgramType("frmNewPreferences")), Form)
                frm.Show()
                Dim grid As DataGridView = frm.Controls.OfType(Of DataGridView)().First()
                Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value).EndsWith("DirectInternetConnectionActive"))
                row.Cells(1).Value = "abc"
                Dim refused As Boolean = False
                ProgramWindow.WhenShown("MessageBoxForm", Sub(box)
                                                              refused = True
                                                              box.Close()
                                                          End Sub)
                frm.AcceptButton.PerformClick()
                Assert.True(refused)
                row.Cells(1).Value = "True"
                Application.DoEvents()
                frm.AcceptButton.PerformClick()
            End Using
            Assert.True(ProgramWindow.Restart().Preferences_set.comm_set.internet_comm_params.DirectInternetConnectionActive)
        End Using
    End Sub

    ''' <summary>
    ''' Set Block Size opens behind the technician password; the size is saved when the program
    ''' closes (mfrmMain.DoApplicationCloseAction, as its shutdown countdown runs it).
    ''' </summary>
    <Fact>
    Public Sub TheBlockSizeIsSetBehindTheTechnicianPassword()
        Using program As New ProgramWindow
            ProgramWindow.WhenShown("frmPassword", Sub(pwd)
                                                       ProgramWindow.Find(Of TextBox)(pwd, "txtPassword").Text = "wrong"
                                                       ProgramWindow.WhenShown("MessageBoxForm", Sub(box) box.Close())
                                                       ProgramWindow.Find(Of Button)(pwd, "btnOK").PerformClick()
                                                   End Sub)
            program.Click("SetBlockSizeToolStripMenuItem")
            Assert.Null(Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "frmBlockSize"))

            ProgramWindow.WhenShown("frmPassword", Sub(pwd)
                                                       ProgramWindow.Find(Of TextBox)(pwd, "txtPassword").Text = "farmnet1969"
                                                       ProgramWindow.Find(Of Button)(pwd, "btnOK").PerformClick()
                                                   End Sub)
            program.Click("SetBlockSizeToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmBlockSize")
            ProgramWindow.Find(Of TextBox)(frm, "txtBlockSize").Text = "128"
            ProgramWindow.Find(Of Button)(frm, "btnSave").PerformClick()
            program.Main.GetType().GetMethod("DoApplicationCloseAction", ProgramWindow.FLAGS).Invoke(program.Main, Nothing)
            Assert.Equal(128, CInt(ProgramWindow.Restart().comm_set.block_size))
        End Using
    End Sub

    ''' <summary>
    ''' Set Block Size while the farm is connected shows its disconnect prompt; its Cancel closes
    ''' the form as the block size editor's Cancel does (the form is not modal, so a button's
    ''' DialogResult alone closes nothing).
    ''' </summary>
    <Fact>
    Public Sub TheDisconnectPromptsCancelClosesSetBlockSize()
        Using program As New ProgramWindow
            ProgramWindow.WhenShown("frmPassword", Sub(pwd)
                                                       ProgramWindow.Find(Of TextBox)(pwd, "txtPassword").Text = "farmnet1969"
                                                       ProgramWindow.Find(Of Button)(pwd, "btnOK").PerformClick()
                                                   End Sub)
            program.Click("SetBlockSizeToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmBlockSize")
            ProgramWindow.Find(Of GroupBox)(frm, "grpBlockValue").Visible = False
            ProgramWindow.Find(Of GroupBox)(frm, "grpDisconnect").Visible = True
            ProgramWindow.Find(Of Button)(frm, "btnCancel2").PerformClick()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' Fonts And Colors: the main screen font picked in the font dialog is kept for the
    ''' connection in use and the main screen takes it.
    ''' </summary>
    <Fact>
    Public Sub TheChosenMainScreenFontIsKept()
        Using program As New ProgramWindow
            program.Click("ColorToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmFont")
            Dim strFont As String = Nothing
            ProgramWindow.WhenShown("DialogForm", Sub(dlg)
                                                      Dim fonts As ListBox = dlg.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.Cast(Of Control)().Concat({c})).OfType(Of ListBox)().First(Function(l) Not IsNumeric(l.Items(0)) AndAlso Not l.Items.Contains("Regular"))
                                                      fonts.SelectedIndex = fonts.Items.Count - 1
                                                      strFont = fonts.Items(fonts.SelectedIndex).ToString()
                                                      dlg.AcceptButton.PerformClick()
                                                  End Sub)
            program.Member(Of Button)(frm, "btnMainScreen").PerformClick()
            Dim config As FarmNet.Config = ProgramWindow.Restart()
            Assert.Equal(strFont, config.font_set.Main_Screen_FontName(config.comm_set.conn_type))
            Assert.Equal(strFont, program.Member(Of DataGridView)(program.Main, "grdMainShow").DefaultCellStyle.Font.Name)
        End Using
    End Sub

    ''' <summary>
    ''' The siren toggle (enabled once a farm is connected) is saved when the program closes.
    ''' </summary>
    <Fact>
    Public Sub TheSirenSettingIsKept()
        Using program As New ProgramWindow
            program.Member(Of ToolStripItem)(program.Main, "SirenActivationToolStripMenuItem").Enabled = True
            program.Click("SirenActivationToolStripMenuItem")
            program.Main.GetType().GetMethod("DoApplicationCloseAction", ProgramWindow.FLAGS).Invoke(program.Main, Nothing)
            Assert.True(ProgramWindow.Restart().global_set.ActiveSiren)
        End Using
    End Sub

    <Fact>
    Public Sub TheFarmNameIsKept()
        Using program As New ProgramWindow(LOCAL_CONFIG)
            program.Member(Of ToolStripItem)(program.Main, "FarmNameToolStripMenuItem").Enabled = True
            program.Click("FarmNameToolStripMenuItem")
            Dim frm As Form = ProgramWindow.OpenForm("frmFarmName")
            ProgramWindow.Find(Of TextBox)(frm, "txtFarmName").Text = "North Farm"
            ProgramWindow.Find(Of Button)(frm, "btnSave").PerformClick()
            Assert.Contains("North Farm", program.Main.Text)
            Assert.True(IO.Directory.Exists(modConsts.HistoryFolder & "North Farm"))
            program.Main.GetType().GetMethod("DoApplicationCloseAction", ProgramWindow.FLAGS).Invoke(program.Main, Nothing)
            Dim config As FarmNet.Config = ProgramWindow.Restart()
            Assert.Equal("North Farm", CStr(config.global_set(CType(config.comm_set.conn_type, Utilities.TransportDevices))))
        End Using
    End Sub

End Class
