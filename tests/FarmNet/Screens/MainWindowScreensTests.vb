Imports System.Drawing
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The main window's screens as a user meets them: the main grid in a larger font, a
''' timed message while a modal box is open, the house tab the table screen opens on.
''' </summary>
<Collection("WinForms")>
Public Class MainWindowScreensTests

    ''' <summary>
    ''' A main screen font of 16 pt bold (as Fonts And Colors or the next start sets it) draws the
    ''' cells' text: Mono drew none in rows sized to Font.Height + 4.
    ''' </summary>
    <Fact>
    Public Sub TheMainGridDrawsItsTextInALargeFont()
        Using program As New ProgramWindow
            program.Member(Of Panel)(program.Main, "MainScreenPanel").Visible = True
            Dim grid As DataGridView = program.Member(Of DataGridView)(program.Main, "grdMainShow")
            grid.Size = New Size(400, 200)
            Dim dt As New DataTable
            dt.Columns.Add("0")
            dt.Rows.Add("Growth Day")
            grid.DataSource = dt
            grid.Font = New Font(grid.Font.FontFamily, 16, FontStyle.Bold)
            Application.DoEvents()
            Dim cell As Rectangle = grid.GetCellDisplayRectangle(0, 0, False)
            Dim colours As New HashSet(Of Integer)
            Using bmp As New Bitmap(grid.Width, grid.Height)
                grid.DrawToBitmap(bmp, New Rectangle(0, 0, grid.Width, grid.Height))
                For x As Integer = cell.Left + 3 To cell.Right - 4
                    For y As Integer = cell.Top + 3 To cell.Bottom - 4
                        colours.Add(bmp.GetPixel(x, y).ToArgb())
                    Next
                Next
            End Using
            Assert.True(colours.Count > 2, "the cell shows its text")
        End Using
    End Sub

    ''' <summary>
    ''' The house columns' headers show the house names in their 16 pt font; house 2, renamed from its
    ''' header menu, shows its new name and the menu closes; gone from the stand-in and taken for lost,
    ''' it blinks "Reconnecting Barn" / " ": Mono drew no header text in the 23 px header
    ''' row, repainted no header whose text changed, and left the menu open once the pointer had moved
    ''' to the rename dialog.
    ''' </summary>
    <Fact>
    Public Sub TheHouseHeadersShowTheNamesAndTheReconnectBlink()
        Using farm As New ProgramFarm()
            farm.Connect()
            Dim grid As DataGridView = CType(farm.MainForm.Controls.Find("grdMainShow", True)(0), DataGridView)
            Dim header As Rectangle = grid.GetCellDisplayRectangle(2, -1, False)
            Dim colours As New HashSet(Of Integer)
            Using bmp As New Bitmap(grid.Width, grid.Height)
                grid.DrawToBitmap(bmp, New Rectangle(0, 0, grid.Width, grid.Height))
                For x As Integer = header.Left + 3 To header.Right - 4
                    For y As Integer = header.Top + 3 To header.Bottom - 4
                        colours.Add(bmp.GetPixel(x, y).ToArgb())
                    Next
                Next
            End Using
            Assert.True(colours.Count > 2, "house 2's header shows its name")
            ' Mono repaints the whole grid as the rename dialog opens and closes, before the new name is set.
            Dim repainted As Boolean
            AddHandler grid.Invalidated, Sub(s, e) repainted = repainted OrElse e.InvalidRect.IntersectsWith(header) AndAlso grid.Columns(2).HeaderText <> "2"
            ' House 2's header menu as grdMainShow_ColumnHeaderMouseClick makes it: Rename clicked, then
            ' the pointer leaves it for the dialog.
            farm.MainForm.GetType().GetField("m_intColClicked", ProgramWindow.FLAGS).SetValue(farm.MainForm, 2)
            Dim menu As New ContextMenuStrip
            menu.Items.Add("Rename").Name = "Rename"
            AddHandler menu.ItemClicked, Sub(s, e) farm.MainForm.GetType().GetMethod("ContextMenuItemClick", ProgramWindow.FLAGS).Invoke(farm.MainForm, {s, e})
            Dim mouse As Reflection.MethodInfo() = {GetType(Control).GetMethod("OnMouseMove", ProgramWindow.FLAGS), GetType(Control).GetMethod("OnMouseUp", ProgramWindow.FLAGS)}
            ProgramWindow.WhenShown("frmRenameController", Sub(f)
                                                               mouse(0).Invoke(menu, {New MouseEventArgs(MouseButtons.None, 0, -5, -5, 0)})
                                                               f.Controls("txtName").Text = "Barn"
                                                               CType(f.Controls("btnSave"), Button).PerformClick()
                                                           End Sub)
            menu.Show(grid, 100, 10)
            mouse(0).Invoke(menu, {New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0)})
            mouse(1).Invoke(menu, {New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)})
            Application.DoEvents()
            Assert.True(repainted, "the renamed header is drawn")
            Assert.False(menu.Visible, "the menu closes")
            farm.StandIn.Controllers.Remove(2)
            farm.Site.GetType().GetMethod("AddValidateController", ProgramWindow.FLAGS).Invoke(farm.Site, {farm.Houses()(1), True})
            Assert.NotNull(ProgramFarm.WaitFor(Function() If(grid.Columns(2).HeaderText.StartsWith("Reconnecting"), "", Nothing), 5))
            repainted = False
            Assert.NotNull(ProgramFarm.WaitFor(Function() If(grid.Columns(2).HeaderText = " ", "", Nothing), 5))
            Assert.True(repainted, "the blink's blank header is drawn")
        End Using
    End Sub

    ''' <summary>
    ''' "All Houses Saved" (10 s) closes when its time is up though the collect's end box is open:
    ''' Mono kept a form that a modal box had disabled, blank, for the rest of the run.
    ''' </summary>
    <Fact>
    Public Sub ATimedMessageClosesWhileAModalBoxIsOpen()
        Using program As New ProgramWindow
            program.Main.GetType().GetMethod("DisplayUserMessage").Invoke(program.Main, {"All Houses Saved", 1, True, True, True})
            Dim message As Form = ProgramWindow.OpenForm("frmUserMessages")
            Dim closedUnderBox As Boolean = False
            Dim timer As New Timer With {.Interval = 2500}
            AddHandler timer.Tick, Sub()
                                       timer.Stop()
                                       closedUnderBox = message.IsDisposed
                                       Application.OpenForms.Cast(Of Form)().First(Function(f) f.Modal).Close()
                                   End Sub
            timer.Start()
            MessageBox.Show(program.Main, "The collect has finished.")
            Assert.True(closedUnderBox)
        End Using
    End Sub

    ''' <summary>
    ''' Setting opens the table screen on the tab of the house in focus (house 2 of two).
    ''' </summary>
    <Fact>
    Public Sub TheTableScreenShowsTheTabOfTheHouseInFocus()
        Using farm As New ProgramFarm()
            farm.Connect()
            farm.Site.SetCurrentControllerInSettingMode(2)
            farm.ToolButton("btnSetting").PerformClick()
            Dim tabs As TabControl = CType(farm.MainForm.Controls.Find("HousesSettingTablesTabs", True)(0), TabControl)
            Assert.Equal("2", CStr(tabs.SelectedTab.Tag))
        End Using
    End Sub

    ''' <summary>
    ''' House 1's Set window (Temperature Curve) left open across Main Screen: a click on house 2's
    ''' column closes it, as a house tab switch does; its edits and Send went to house 2.
    ''' </summary>
    <Fact>
    Public Sub AClickOnAnotherHousesColumnClosesTheSetWindow()
        Using farm As New ProgramFarm(29, 101)
            farm.Connect()
            farm.ToolButton("btnSetting").PerformClick()
            Dim menu As TreeView = CType(farm.MainForm.GetType().GetField("m_treeViewCtrlSubMenuItems", ProgramWindow.FLAGS).GetValue(farm.MainForm), TreeView)
            menu.SelectedNode = menu.Nodes.Find("Temperature Curve", True)(0)
            Dim table As Reflection.FieldInfo = farm.MainForm.GetType().GetField("dt_tables", ProgramWindow.FLAGS)
            Assert.NotNull(ProgramFarm.WaitFor(Function() If(table.GetValue(farm.MainForm) IsNot Nothing AndAlso CType(table.GetValue(farm.MainForm), DataTable).Rows.Count > 0, "", Nothing), 30))
            farm.ToolButton("btnSet").PerformClick()
            Dim setForm As Form = ProgramFarm.OpenForm("frmSet")
            Assert.NotNull(setForm)
            farm.ToolButton("btnMainScreen").PerformClick()
            Dim grid As DataGridView = CType(farm.MainForm.Controls.Find("grdMainShow", True)(0), DataGridView)
            grid.ClearSelection()
            grid.Columns(farm.Houses()(1).ColumnIndexInMainScreenGrid).Selected = True
            GetType(Control).GetMethod("OnMouseClick", ProgramWindow.FLAGS).Invoke(grid, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
            Assert.Equal(2, farm.Site.m_objHouseInFocus.Value.ControlNumber)
            Assert.True(setForm.IsDisposed)
        End Using
    End Sub

    ''' <summary>
    ''' Set on house 1's Temperature Curve, then the tab of house 2, a Pro (another menu, so no table
    ''' is asked again): the tab shows no table and Set is off (left on, it threw in Set_Refernce).
    ''' </summary>
    <Fact>
    Public Sub AnotherFamilysHouseTabTurnsSetOff()
        Using farm As New ProgramFarm(29, 101)
            farm.StandIn.Controllers(2) = ProgramFarm.ProHouse(2)
            farm.Connect()
            farm.ToolButton("btnSetting").PerformClick()
            Dim menu As TreeView = CType(farm.MainForm.GetType().GetField("m_treeViewCtrlSubMenuItems", ProgramWindow.FLAGS).GetValue(farm.MainForm), TreeView)
            menu.SelectedNode = menu.Nodes.Find("Temperature Curve", True)(0)
            Assert.NotNull(ProgramFarm.WaitFor(Function() If(farm.ToolButton("btnSet").Enabled, "", Nothing), 30))
            CType(farm.MainForm.Controls.Find("HousesSettingTablesTabs", True)(0), TabControl).SelectedIndex = 1
            Assert.Equal(2, farm.Site.m_objHouseInFocus.Value.ControlNumber)
            Assert.False(farm.ToolButton("btnSet").Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' A farm of Pros (memory version 26) on the table screen: the active alarms read between tables
    ''' are checked (CheckAlarmNew, logged with the alarm process log on); they were read and dropped.
    ''' </summary>
    <Fact>
    Public Sub TheTableScreenChecksTheActiveAlarmsOfAPro()
        Using farm As New ProgramFarm()
            farm.StandIn.Controllers(1) = ProgramFarm.ProHouse(1)
            farm.StandIn.Controllers(2) = ProgramFarm.ProHouse(2)
            farm.Connect()
            FarmNet.modGlobals.config_set.DebugSet.LogAlarmProcess = True
            farm.ToolButton("btnSetting").PerformClick()
            Assert.NotNull(ProgramFarm.WaitFor(Function() If(farm.LogText().Contains("CheckAlarmNew"), "", Nothing), 30))
        End Using
    End Sub

    ''' <summary>
    ''' A Pro's active alarms read between tables: a house that answers reads, one gone from the
    ''' stand-in reads as failed (it read as success, and its alarms were taken as none).
    ''' </summary>
    <Fact>
    Public Sub AFailedActiveAlarmReadOfAProIsAFailure()
        Using farm As New ProgramFarm()
            farm.StandIn.Controllers(1) = ProgramFarm.ProHouse(1)
            farm.Connect()
            Assert.True(farm.Houses()(0).ReadActiveAlarmFromController(New PlatinumPro.ActiveAlarm))
            farm.StandIn.Controllers.Remove(1)
            Assert.False(farm.Houses()(0).ReadActiveAlarmFromController(New PlatinumPro.ActiveAlarm))
        End Using
    End Sub

    ''' <summary>
    ''' A language change while house 2 has no tab yet: house 1's tab keeps its caption, "House"
    ''' and its name (the missing tab threw, and the caption took the grid column).
    ''' </summary>
    <Fact>
    Public Sub ALanguageChangeKeepsTheHouseTabsCaptions()
        Using farm As New ProgramFarm()
            farm.Connect()
            farm.ToolButton("btnSetting").PerformClick()
            Dim tabs As TabControl = CType(farm.MainForm.Controls.Find("HousesSettingTablesTabs", True)(0), TabControl)
            farm.Houses()(0).NameItem = "Barn"
            tabs.TabPages.RemoveByKey("2")
            farm.Site.GetType().GetMethod("LoadNewSelectedLanguageForControllers").Invoke(farm.Site, Nothing)
            Assert.Equal(FarmNet.modGlobals.Language.Item("COMMON_House") & " Barn", tabs.TabPages("1").Text)
        End Using
    End Sub
End Class

''' <summary>
''' A 4.03's Temperature Curve opened after History / Temperature shows no cell as edited (red)
''' and has no change to send.
''' </summary>
<Collection("WinForms")>
Public Class TableOpenedAfterAnotherTests
    Inherits PlatinumHouseRun

    <Fact>
    Public Sub ATableOpenedAfterAHistoryViewShowsNoEdits()
        Start(ControllerType.Classic_Platinum_23, {4, 3, 1})
        SetHistory(83, 12, {20.0F, 21.0F, 22.0F}.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
        Dim chart As Form = OpenHistoryAndChart("Temperature")
        If chart IsNot Nothing Then chart.Dispose()
        OpenTable("CONTROL", "Temperature Curve")
        Dim main As Object = GetType(FarmNet.modGlobals).GetField("g_frmMainForm", ProgramWindow.FLAGS).GetValue(Nothing)
        Dim grid As DataGridView = CType(main.GetType().GetProperty("dogGrid", ProgramWindow.FLAGS).GetValue(main), DataGridView)
        Assert.DoesNotContain(grid.Rows.Cast(Of DataGridViewRow).SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)), Function(c) c.Style.ForeColor = Color.Red)
        Assert.False(CBool(main.GetType().GetProperty("ValueHasChanged").GetValue(main)))
    End Sub
End Class
