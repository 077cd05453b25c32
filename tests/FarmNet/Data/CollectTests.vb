Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports Xunit

''' <summary>
''' Collect and history browser as a user runs them: the Collect button opens frmNewCollect, the
''' houses and their history tables are checked, Start runs the site's collect of each house into
''' the farm's collect folder (the .RDB collect DB, text files and the Excel file); the History
''' Browser button opens that folder's collect files.
''' </summary>
<Collection("WinForms")>
Public Class CollectTests

    Private Const HUMIDITY_HISTORY As Integer = 84

    ' Temperature history (83): one record a growth day (three Singles, the average first);
    ' the growth day (11) tells how many days the controller holds.
    Friend Shared Sub SetTemperatureHistory(farm As ProgramFarm, house As Byte, ParamArray averages As Single())
        BitConverter.GetBytes(CShort(averages.Length)).CopyTo(farm.StandIn.Controllers(house).Tables(ProgramFarm.GROWTH_DAY).Bytes, 0)
        Dim history As Byte() = farm.StandIn.Controllers(house).Tables(ProgramFarm.TEMPERATURE_HISTORY).Bytes
        For day As Integer = 0 To averages.Length - 1
            BitConverter.GetBytes(averages(day)).CopyTo(history, day * 12)
            BitConverter.GetBytes(averages(day) - 1).CopyTo(history, day * 12 + 4)
            BitConverter.GetBytes(averages(day) + 1).CopyTo(history, day * 12 + 8)
        Next
    End Sub

    ''' <summary>Collect button, the houses' Temperature (and the tables named) checked where they have them (or none), Start; waits for the end.</summary>
    Friend Shared Sub Collect(farm As ProgramFarm, chooseHouses As Boolean, ParamArray moreTables As String())
        farm.ToolButton("btnCollect").PerformClick()
        Dim form As Form = ProgramFarm.OpenForm("frmNewCollect")
        For Each house As TreeNode In CType(form.Controls.Find("tvHouses", True)(0), TreeView).Nodes
            house.Checked = chooseHouses
            For Each table As String In {"Temperature"}.Concat(moreTables).Where(Function(t) house.Nodes.ContainsKey(t))
                house.Nodes(table).Checked = chooseHouses
            Next
        Next
        CType(form.Controls.Find("btnStart", True)(0), Button).PerformClick()
        Assert.True(ProgramFarm.WaitFor(Function() If(farm.ToolButton("btnCollect").Enabled, "", Nothing), 120) IsNot Nothing, "collect end")
    End Sub

    ''' <summary>The houses of the Collect Errors list's rows.</summary>
    Private Shared Function ErrorHouses() As String()
        Return CType(ProgramFarm.OpenForm("frmNewCollect_Errors").Controls.Find("dgvErrorsList", True).OfType(Of DataGridView)().Single().DataSource, DataTable).
            Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(1))).Distinct().ToArray()
    End Function

    Private Shared Function WorkbookTexts(file As String) As List(Of String)
        Using doc = SpreadsheetDocument.Open(file, False)
            Dim texts = doc.WorkbookPart.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem)().Select(Function(i) i.InnerText).ToList()
            For Each part As WorksheetPart In doc.WorkbookPart.WorksheetParts
                texts.AddRange(part.Worksheet.Descendants(Of CellValue)().Select(Function(v) v.Text))
            Next
            Return texts
        End Using
    End Function

    <Fact>
    Public Sub ACollectOfTwoHousesWritesTheirCollectAndExcelFilesAndTheBrowserShowsThem()
        Using farm As New ProgramFarm()
            SetTemperatureHistory(farm, 1, 21.5F, 22.5F)
            SetTemperatureHistory(farm, 2, 25.5F, 26.0F, 27.0F)
            farm.Connect()
            Collect(farm, True)

            Dim flock As String = Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0")
            Dim excel1 As String = Path.Combine(flock, "House_1", "EXCEL_Files", "Flock1_0House_1.xlsx")
            Dim excel2 As String = Path.Combine(flock, "House_2", "EXCEL_Files", "Flock1_0House_2.xlsx")
            Assert.True(ProgramFarm.WaitFor(Function() If(File.Exists(excel1) AndAlso File.Exists(excel2), "", Nothing), 90) IsNot Nothing, "Excel files " & farm.Logs())
            Assert.True(File.Exists(Path.Combine(flock, "House_1", "Flock1_0House_1.RDB")), farm.Logs())
            Assert.Contains("22.5", WorkbookTexts(excel1))
            Assert.Contains("25.5", WorkbookTexts(excel2))
            Assert.Contains("27", File.ReadAllText(Path.Combine(flock, "House_2", "TEXT_Files", "Temperature.txt")))
            ' Day 1: minimum, average, maximum in their columns.
            Assert.Equal({"1", "24.5", "25.5", "26.5"}, File.ReadAllLines(Path.Combine(flock, "House_2", "TEXT_Files", "Temperature.txt"))(1).Split(","c).Take(4).Select(Function(v) v.Trim()).ToArray())

            ' The history browser opens the farm's collect folder: one tab a house, its tables listed.
            farm.ToolButton("btnHistoryBrowse").PerformClick()
            Dim browser As Form = ProgramFarm.OpenForm("frmNewHistoryBrowser")
            Assert.NotNull(browser)
            Dim tabs As TabControl = CType(browser.Controls.Find("tabBarns", True)(0), TabControl)
            Assert.Equal(2, tabs.TabCount)
            Dim tables As ListView = CType(browser.Controls.Find("lstTables", True)(0), ListView)
            tables.Items(0).Selected = True
            ' The table's click (Mono's ListView raises no MouseClick for a click made in code).
            browser.GetType().GetMethod("lstTables_MouseClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(browser, {tables, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
            Dim grid As DataGridView = CType(browser.Controls.Find("grid", True)(0), DataGridView)
            Dim cells As List(Of String) = grid.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value & ""))).ToList()
            Assert.Contains("22.5", cells)

            Dim strip As ToolStrip = browser.Controls.OfType(Of ToolStrip)().First()
            ' Chart: ZalviNo's chart form.
            strip.Items("ToolStripbtnGraph").PerformClick()
            Dim chart As Form = ProgramFarm.OpenForm("frmChart")
            Assert.NotNull(chart)
            ' Closed before printing: Mono's X11 can wait forever repainting the chart's scroll bars while
            ' the page setup dialog disables the open forms.
            chart.Dispose()
            ' Print: the page setup (OK), then the table to the default printer (.ci/run's CUPS-PDF: ~/PDF).
            Dim pdfFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
            Dim printed As Date = Date.Now
            strip.Items("ToolStripbtnPrint").PerformClick()
            Assert.Contains("PageSetupDialog", farm.Dialogs)
            Dim pdf As String = ProgramFarm.WaitFor(Function() If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf").FirstOrDefault(Function(f) File.GetLastWriteTime(f) >= printed.AddSeconds(-1)), Nothing), 60)
            Assert.True(pdf IsNot Nothing, "printed PDF")
            ' The page's text once CUPS-PDF has written it.
            Dim text As Func(Of String) = Function() Process.Start(New ProcessStartInfo("pdftotext", """" & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}).StandardOutput.ReadToEnd()
            Assert.Contains("22.5", ProgramFarm.WaitFor(Function() If(text().Contains("Flock"), text(), Nothing), 30))
            farm.Messages.Clear()
            ' Export to CSV, into the folder chosen in the dialog.
            farm.DialogFolder = farm.Folder.TrimEnd("\"c)
            CType(strip.Items("ToolStripDropDownBtnExportTableToFile"), ToolStripDropDownItem).DropDownItems("CSVFileToolStripMenuItem").PerformClick()
            Dim csv As String = Directory.GetFiles(farm.Folder, "HistoryBrowser_*.csv").Single()
            Assert.Contains("22.5", File.ReadAllText(csv))
            Assert.Empty(farm.Messages)
            ' Excel: the code looks Excel up in the registry; where no Excel is (Mono's registry holds no
            ' App Paths key, Windows' no ProgramFilesDir key) the lookup throws, and a user's click
            ' lands in the program's thread exception handler, which logs it.
            Assert.True(strip.Items("ToolStripbtnExcel").Enabled)
            Assert.Throws(Of NullReferenceException)(Sub() strip.Items("ToolStripbtnExcel").PerformClick())
        End Using
    End Sub

    ''' <summary>
    ''' Two tables a house, collected twice: each house collects both of its tables (the second house
    ''' from its own first table on), the collect file names them, and the second collect adds the
    ''' controller's new day to the text and Excel files, which keep the earlier days.
    ''' </summary>
    <Fact>
    Public Sub EveryTableOfEveryHouseIsCollectedAndASecondCollectAddsTheNewDays()
        Using farm As New ProgramFarm(HUMIDITY_HISTORY)
            SetTemperatureHistory(farm, 1, 21.5F, 22.5F)
            SetTemperatureHistory(farm, 2, 25.5F, 26.0F)
            farm.Connect()
            Collect(farm, True, "Humidity")
            Dim house2 As String = Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0", "House_2")
            Dim excel2 As String = Path.Combine(house2, "EXCEL_Files", "Flock1_0House_2.xlsx")
            Assert.True(ProgramFarm.WaitFor(Function() If(File.Exists(excel2), "", Nothing), 90) IsNot Nothing, "Excel file " & farm.Logs())
            Assert.Contains("<CollectedTablesKeyNames>Humidity,Temperature<", File.ReadAllText(Path.Combine(house2, "Flock1_0House_2.RDB")))
            Assert.True(File.Exists(Path.Combine(house2, "TEXT_Files", "Humidity.txt")), farm.Logs())

            SetTemperatureHistory(farm, 2, 25.5F, 26.0F, 27.5F)
            Dim saved As Date = File.GetLastWriteTime(excel2)
            Collect(farm, True, "Humidity")
            Assert.True(ProgramFarm.WaitFor(Function() If(File.GetLastWriteTime(excel2) > saved, "", Nothing), 90) IsNot Nothing, "Excel file saved again " & farm.Logs())
            ' The header and the three days.
            Assert.Equal(4, File.ReadAllLines(Path.Combine(house2, "TEXT_Files", "Temperature.txt")).Length)
            Dim texts As List(Of String) = WorkbookTexts(excel2)
            Assert.Contains("25.5", texts)
            Assert.Contains("27.5", texts)
            Assert.DoesNotContain("TableColumns", farm.LogText())
        End Using
    End Sub

    ''' <summary>
    ''' A history opened on screen, then a collect: the collect's tables save through the collect
    ''' manager (the screen's has freed its data once shown), so the house's history file takes the
    ''' day the collect read.
    ''' </summary>
    <Fact>
    Public Sub ACollectAfterAHistoryOpenedOnScreenWritesTheHistoryFile()
        Using farm As New ProgramFarm()
            SetTemperatureHistory(farm, 1, 21.5F, 22.5F)
            farm.Connect()
            Dim house As FarmNet.cController = farm.Houses()(0)
            house.SetReferenceToRequestedControllerTable("HISTORY", "Temperature", "Temperature", New List(Of DalnoMex.TableGridEventsHandlerDefinition))
            Assert.True(ProgramFarm.WaitFor(Function() If(house.HistoryProcessState = 0, "", Nothing), 60) IsNot Nothing, "history shown")
            farm.ToolButton("btnMainScreen").PerformClick()
            SetTemperatureHistory(farm, 1, 21.5F, 22.5F, 23.5F)
            Collect(farm, True)

            Assert.Contains("24.5", File.ReadAllText(Path.Combine(DalnoMex.modConsts.HistoryFolder, "StandIn", "EMPTY.xml")))
            Assert.Empty(farm.LogText().Split(ChrW(10)).Where(Function(line) line.Contains("SaveHistoryDB") AndAlso line.Contains("Exception")))
        End Using
    End Sub

    ''' <summary>
    ''' Two AC2000 broiler 8.13 houses collected at day 3, then at day 5: the collect DB reads back
    ''' the tables it wrote (Water's column "Feed" and Mortality's "Mortality" bear table names), so
    ''' the second collect adds days 4 and 5 once to each file; the Alarms, with no record, keep their
    ''' header line.
    ''' </summary>
    <Fact>
    Public Sub AnAC2000CollectedAgainAddsEachNewDayOnceAndAnEmptyTableKeepsItsHeader()
        Using farm As New ProgramFarm()
            For Each id As Integer In {1, 2}
                Dim house As New ControllerStandIn.Controller With {.ID = id, .Type = DalnoMex.ControllerType.AC2000_BROILER, .ProtocolVersion = 1}
                For Each command As Integer In [Enum].GetValues(GetType(AC2000_Broiler.Tablesi)).Cast(Of AC2000_Broiler.Tablesi).Select(Function(c) CInt(c))
                    house.Tables(command) = New ControllerStandIn.Table With {.Command = command, .Bytes = New Byte(2047) {}}
                Next
                ' Version 8.13 (the type in the high byte); each day's feed, water and feed, mortality.
                BitConverter.GetBytes(CUShort(house.Type << 8)).CopyTo(house.Tables(1).Bytes, 0)
                BitConverter.GetBytes(CUInt(8 << 16 Or 13 << 8)).CopyTo(house.Tables(1).Bytes, 2)
                For day As Short = 1 To 5
                    BitConverter.GetBytes(day).Concat(BitConverter.GetBytes(1.5F * day)).ToArray().CopyTo(house.Tables(AC2000_Broiler.Tablesi.History_Feed).Bytes, (day - 1) * 6)
                    BitConverter.GetBytes(day).Concat(BitConverter.GetBytes(day)).Concat(BitConverter.GetBytes(2.5F * day)).ToArray().CopyTo(house.Tables(AC2000_Broiler.Tablesi.History_Water).Bytes, (day - 1) * 8)
                    BitConverter.GetBytes(day).CopyTo(house.Tables(AC2000_Broiler.Tablesi.History_Mortality).Bytes, (day - 1) * 4)
                Next
                BitConverter.GetBytes(3S).CopyTo(house.Tables(AC2000_Broiler.Tablesi.ManagementGrowthDay).Bytes, 0)
                farm.StandIn.Controllers(id) = house
            Next
            farm.Connect()
            Collect(farm, True, "Feed", "Water", "Mortality", "Alarms")
            BitConverter.GetBytes(5S).CopyTo(farm.StandIn.Controllers(2).Tables(AC2000_Broiler.Tablesi.ManagementGrowthDay).Bytes, 0)
            Collect(farm, True, "Feed", "Water", "Mortality", "Alarms")

            Dim folder As String = Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0", "House_2", "TEXT_Files")
            For Each table As String In {"Feed", "Water", "Mortality"}
                Assert.Equal({"1", "2", "3", "4", "5"}, File.ReadAllLines(Path.Combine(folder, table & ".txt")).Skip(1).Select(Function(line) line.Split(","c)(0).Trim()).ToArray())
            Next
            Assert.Equal({"Num,GrowthDay,Time,Message,"}, File.ReadAllLines(Path.Combine(folder, "Alarms.txt")))
        End Using
    End Sub

    ''' <summary>
    ''' The saving message of a house, set as the thread that saved its Excel file sets it, blinks in
    ''' the main window's status bar (shown, then blank, every 500 ms).
    ''' </summary>
    <Fact>
    Public Sub TheSavingMessageSetByTheSavingThreadBlinks()
        Using farm As New ProgramFarm()
            farm.Connect()
            Dim update As MethodInfo = GetType(FarmNet.modGlobals).Assembly.GetType("FarmNet.modMain").GetMethod("UpdateMainScreenMessage")
            Dim saving As Threading.Tasks.Task = Threading.Tasks.Task.Run(Sub() update.Invoke(Nothing, {"Saving House 2 Collected Data", True, -65536, -2894893, True}))
            Dim shown As New HashSet(Of String)
            Dim stopAt As DateTime = DateTime.Now.AddSeconds(3)
            Do While DateTime.Now < stopAt
                Application.DoEvents()
                If saving.IsCompleted Then shown.Add(farm.ToolButton("ToolStripMsg").Text)
                Threading.Thread.Sleep(20)
            Loop
            update.Invoke(Nothing, {"", False, -16777216, -1, False})
            Assert.Equal({"", "Saving House 2 Collected Data"}, shown.OrderBy(Function(text) text).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' An RSW2 (house 2) collected, its Feed Supply opened on screen after two more records came,
    ''' then collected with one more: the history file holds each record once, and the collect's
    ''' file each record too.
    ''' </summary>
    <Fact>
    Public Sub AnRsw2CollectAfterItsHistoryWasOpenedOnScreenWritesEachRecordOnce()
        Using farm As New ProgramFarm()
            SetTemperatureHistory(farm, 1, 21.5F)
            Dim rsw2 As ControllerStandIn.Controller = New ControllerStandIn.StandIn(Rsw2ControllerTests.StandIn()).Controllers(7)
            rsw2.ID = 2
            farm.StandIn.Controllers(2) = rsw2
            ' Record r (date, growth day, index, supplies, inventories) and the controller's index.
            Dim addRecord = Sub(r As Short)
                                Dim values As Short() = {22629 + r, r, r, 100 * r, 50 * r, 4000 - 100 * r, 3000}
                                values.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray().CopyTo(rsw2.Tables(34).Bytes, (r - 1) * 14)
                                BitConverter.GetBytes(CInt(r)).CopyTo(rsw2.Tables(30).Bytes, 8)
                            End Sub
            farm.Connect()
            Collect(farm, True, "Feed Supply")
            addRecord(4)
            addRecord(5)
            Dim house As FarmNet.cController = farm.Houses()(1)
            house.SetReferenceToRequestedControllerTable("HISTORY", "Feed Supply", "Feed Supply", New List(Of DalnoMex.TableGridEventsHandlerDefinition))
            Assert.True(ProgramFarm.WaitFor(Function() If(house.HistoryProcessState = 0, "", Nothing), 60) IsNot Nothing, "history shown")
            farm.ToolButton("btnMainScreen").PerformClick()
            addRecord(6)
            Collect(farm, True, "Feed Supply")

            Dim history As New DataSet
            history.ReadXml(Directory.GetFiles(Path.Combine(DalnoMex.modConsts.HistoryFolder, "StandIn")).Single(Function(f) File.ReadAllText(f).Contains("<Feed_x0020_Supply>")))
            Assert.Equal({"1", "2", "3", "4", "5", "6"}, history.Tables("Feed Supply").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("RecordIndex"))).ToArray())
            Assert.Equal(7, File.ReadAllLines(Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0", "House_2", "TEXT_Files", "Feed Supply.txt")).Length)
        End Using
    End Sub

    ''' <summary>
    ''' Temperature history left out of the stand-in (its read refused) in both houses, then in house
    ''' 1 alone: the Collect Errors list shows each erring house's rows of that collect, and only them,
    ''' and the Send To window none of them.
    ''' </summary>
    <Fact>
    Public Sub TheCollectErrorsListShowsEveryErringHouseOfThatCollectOnly()
        Using farm As New ProgramFarm()
            SetTemperatureHistory(farm, 1, 21.5F)
            SetTemperatureHistory(farm, 2, 21.5F)
            farm.Connect()
            Dim history As ControllerStandIn.Table = farm.StandIn.Controllers(2).Tables(ProgramFarm.TEMPERATURE_HISTORY)
            farm.StandIn.Controllers(1).Tables.Remove(ProgramFarm.TEMPERATURE_HISTORY)
            farm.StandIn.Controllers(2).Tables.Remove(ProgramFarm.TEMPERATURE_HISTORY)
            Collect(farm, True)
            Assert.Equal({"1", "2"}, ErrorHouses())
            ' The Send To window opened then holds no result (its House/Result table), not the collect's rows.
            farm.Site.ShowSendTo()
            Assert.Null(ProgramFarm.OpenForm("frmNewSendTo").Controls.Find("DataGridView1", True).OfType(Of DataGridView)().Single().DataSource)

            farm.StandIn.Controllers(2).Tables(ProgramFarm.TEMPERATURE_HISTORY) = history
            Collect(farm, True)
            Assert.Equal({"1"}, ErrorHouses())
        End Using
    End Sub

    ''' <summary>
    ''' An auto collect (its countdown ended) in which both houses err after a manual collect in which house
    ''' 1 erred: the tool bar's Collect Errors button shows the auto collect's rows of both houses.
    ''' </summary>
    <Fact>
    Public Sub TheCollectErrorsButtonShowsTheAutoCollectsErrors()
        Using farm As New ProgramFarm()
            SetTemperatureHistory(farm, 2, 21.5F)
            farm.StandIn.Controllers(1).Tables.Remove(ProgramFarm.TEMPERATURE_HISTORY)
            farm.Connect()
            Collect(farm, True)
            farm.StandIn.Controllers(2).Tables.Remove(ProgramFarm.TEMPERATURE_HISTORY)
            FarmNet.modGlobals.ApplicationTimersClassObj.StartCoundown("Site", DalnoMex.CountdownEventsID.AUTO_COLLECT, 1)
            Assert.True(ProgramFarm.WaitFor(Function() If(farm.ToolButton("btnCollectErrors").Visible, "", Nothing), 120) IsNot Nothing, "errors button")
            farm.ToolButton("btnCollectErrors").PerformClick()
            Assert.Equal({"1", "2"}, ErrorHouses())
        End Using
    End Sub

    ''' <summary>
    ''' The farm's two houses made Platinum 2.82.5 houses: the version table, net alarms (2) and every
    ''' table the shipped DB sizes for the 2.82, empty, the growth day (13) 1; house 2's tables.
    ''' </summary>
    Private Shared Function Farm282(farm As ProgramFarm) As Dictionary(Of Integer, ControllerStandIn.Table)
        Dim commands As New XElement("CommandsSet")
        DalnoMex.Utilities.GetControllerCommandsData(commands, DalnoMex.ControllerType.Platinum3_082_AC2000CO2, 2, 82, 5, -1)
        For Each id As Integer In {1, 2}
            Dim house As New ControllerStandIn.Controller With {.ID = id, .Type = DalnoMex.ControllerType.Platinum3_082_AC2000CO2, .ProtocolVersion = 515}
            For Each command As XElement In commands.Elements()
                Dim number As Integer = CInt(command.Name.LocalName.Replace("Command_", ""))
                house.Tables(number) = New ControllerStandIn.Table With {.Command = number, .Bytes = New Byte(CInt(command.<Size>.Value) - 1) {}}
            Next
            house.Tables(2) = New ControllerStandIn.Table With {.Command = 2, .Bytes = New Byte(11) {}}
            house.Tables(1).Bytes = {0, 0, 5, &H52, 2, 0}
            house.Tables(13).Bytes(0) = 1
            farm.StandIn.Controllers(id) = house
        Next
        Return farm.StandIn.Controllers(2).Tables
    End Function

    ''' <summary>The first columns of a house 2 text file's lines after the header.</summary>
    Private Shared Function TextLines(farm As ProgramFarm, table As String, columns As Integer) As String()
        Return File.ReadAllLines(Path.Combine(farm.CollectFolder, "StandIn", "Flock1_0", "House_2", "TEXT_Files", table & ".txt")).Skip(1).
            Select(Function(line) String.Join(" ", line.Split(","c).Take(columns).Select(Function(v) v.Trim())).Trim()).ToArray()
    End Function

    ''' <summary>
    ''' A 2.82's Alarms, Table Of Events and History View collected, then again after the controller
    ''' added a record to each: the alarms' and events' tables count their records in their first Short
    ''' (records of 16 and 8 bytes after it); the History View's records (a Short an item its History
    ''' Setup ticks) are counted in Shorts by their own first Short. Each file holds each record once,
    ''' with its own values: the first collect reads from the table's start, the second from the index
    ''' the first one stored.
    ''' </summary>
    <Fact>
    Public Sub A282sAlarmsEventsAndHistoryViewCollectedTwiceHoldEachRecordOnce()
        Using farm As New ProgramFarm()
            Dim tables As Dictionary(Of Integer, ControllerStandIn.Table) = Farm282(farm)
            ' History Setup: the growth day, the time and the target temperature ticked.
            tables(55).Bytes(0) = 1 : tables(55).Bytes(2) = 1 : tables(55).Bytes(6) = 1
            Dim setRecords = Sub(count As Short)
                                 Dim records = Enumerable.Range(1, count)
                                 ' An alarm: two bytes, its source, day and off day, its on and off time.
                                 tables(88).Bytes = BitConverter.GetBytes(count).Concat(records.SelectMany(Function(i) New Byte() {0, 0}.Concat(BitConverter.GetBytes(CShort(4 + i))).Concat(BitConverter.GetBytes(CShort(i))).Concat(BitConverter.GetBytes(0S)).Concat(BitConverter.GetBytes(60.0F * i)).Concat(BitConverter.GetBytes(-1.0F)))).ToArray()
                                 ' An event: its source and number, its day and time.
                                 tables(92).Bytes = BitConverter.GetBytes(count).Concat(records.SelectMany(Function(i) New Byte() {CByte(2 + i), 0}.Concat(BitConverter.GetBytes(CShort(i))).Concat(BitConverter.GetBytes(60.0F * i)))).ToArray()
                                 ' A view's record: its day (the first one's is the index), time and target temperature.
                                 tables(82).Bytes = records.SelectMany(Function(i) {If(i = 1, CShort(3 * count), CShort(10 + i)), CShort(600 + 60 * i), CShort(200 + i)}).SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray()
                             End Sub
            setRecords(2)
            farm.Connect()
            Collect(farm, True, "Alarms", "Table Of Events", "History View")
            setRecords(3)
            Collect(farm, True, "Alarms", "Table Of Events", "History View")

            Assert.Equal({"Alarm 5 1", "Alarm 6 2", "Alarm 7 3"}, TextLines(farm, "Alarms", 2))
            Assert.Equal({"Event 3 #0 1 01:00:00", "Event 4 #0 2 02:00:00", "Event 5 #0 3 03:00:00"}, TextLines(farm, "Table Of Events", 3))
            Assert.Equal({"006 11:00 20.1", "012 12:00 20.2", "013 13:00 20.3"}, TextLines(farm, "History View", 3).OrderBy(Function(line) line))
            ' House 2's view: its rows stored by day and time, then its index, at each collect.
            Assert.Equal(2, Split(farm.LogText(), "Update the index of the: History View").Length - 1)
        End Using
    End Sub

    ''' <summary>
    ''' A 2.23's History View collected, then again after the controller added a day: the collect DB
    ''' holds History Setup's ticks as their YES_NO names, which the second collect counts ("Yes") as
    ''' the view's columns, so the view is read on from its stored index, each record once.
    ''' </summary>
    <Fact>
    Public Sub A223sHistoryViewCollectedAgainAfterADayHoldsEachRecordOnce()
        Using farm As New ProgramFarm(45, 82)
            Dim tables As Dictionary(Of Integer, ControllerStandIn.Table) = farm.StandIn.Controllers(2).Tables
            ' History Setup (a byte an item): the growth day, the time and the target temperature ticked.
            tables(45).Bytes(0) = 1 : tables(45).Bytes(1) = 1 : tables(45).Bytes(2) = 1
            ' A view's record: its day (the first one's is the index, in Shorts), time and target temperature.
            Dim setRecords = Sub(count As Short) tables(82).Bytes = Enumerable.Range(1, count).SelectMany(Function(i) {If(i = 1, CShort(3 * count), CShort(10 + i)), CShort(600 + 60 * i), CShort(200 + i)}).SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray()
            setRecords(2)
            farm.Connect()
            Collect(farm, True, "History View")
            setRecords(3)
            Collect(farm, True, "History View")

            Assert.Equal({"006 11:00 20.1", "012 12:00 20.2", "013 13:00 20.3"}, TextLines(farm, "History View", 3).OrderBy(Function(line) line))
        End Using
    End Sub

    ''' <summary>
    ''' House 2 made a Platinum 4.06.1: every table the shipped DB sizes for it, empty; History Setup
    ''' (a byte and its group an item) ticks the growth day, the time and the target temperature.
    ''' </summary>
    Private Shared Function House406() As ControllerStandIn.Controller
        Dim house As New ControllerStandIn.Controller With {.ID = 2, .Type = DalnoMex.ControllerType.Classic_Platinum_23, .ProtocolVersion = 515, .SubType = 4}
        Dim commands As New XElement("CommandsSet")
        DalnoMex.Utilities.GetControllerCommandsData(commands, DalnoMex.ControllerType.Classic_Platinum_23, 4, 6, 1, 0)
        For Each command As XElement In commands.Elements()
            Dim number As Integer = CInt(command.Name.LocalName.Replace("Command_", ""))
            house.Tables(number) = New ControllerStandIn.Table With {.Command = number, .Bytes = New Byte(CInt(command.<Size>.Value) - 1) {}}
        Next
        house.Tables(1) = New ControllerStandIn.Table With {.Command = 1, .Bytes = {0, 0, 1, 6, 4, 0}}
        house.Tables(45).Bytes(0) = 1 : house.Tables(45).Bytes(2) = 1 : house.Tables(45).Bytes(4) = 1
        Return house
    End Function

    ''' <summary>
    ''' A 4.06's History View (015's, command 151: a record index, then a Short an item History Setup
    ''' ticks) collected, then again after the controller added a record: the 4.03-4.09 take the new
    ''' collect route (IsNewPPFamily), whose related-table check has the History Setup the first
    ''' collect stored, so the second collect adds the new record, each record once.
    ''' </summary>
    <Fact>
    Public Sub A406sHistoryViewCollectedAgainAfterARecordHoldsEachRecordOnce()
        Using farm As New ProgramFarm()
            Dim house As ControllerStandIn.Controller = House406()
            ' The view's property (signatures and the current record index) and its records: index, day, time, target temperature.
            Dim setRecords = Sub(count As Byte)
                                 house.Tables(177) = New ControllerStandIn.Table With {.Command = 177, .Bytes = {&H11, &H11, 0, 0, &H22, &H22, 0, 0, count, 0, 0, 0}}
                                 house.Tables(151) = New ControllerStandIn.Table With {.Command = 151, .RecordSize = 10, .Bytes = Enumerable.Range(1, count).SelectMany(Function(i) BitConverter.GetBytes(i).Concat({CShort(10 + i), CShort(i << 11), CShort(200 + i)}.SelectMany(Function(v) BitConverter.GetBytes(v)))).ToArray()}
                             End Sub
            setRecords(2)
            farm.StandIn.Controllers(2) = house
            farm.Connect()
            Collect(farm, True, "History View")
            setRecords(3)
            Collect(farm, True, "History View")

            Assert.Equal({"11 2048 201", "12 4096 202", "13 6144 203"}, TextLines(farm, "History View", 3))
        End Using
    End Sub

    ''' <summary>
    ''' A house's history data holding its History View but not the History Setup the view reads by:
    ''' the related data are reported as not matching (an empty History Setup went to the collect DB).
    ''' </summary>
    <Fact>
    Public Sub AHistoryViewStoredWithoutItsHistorySetupIsReportedAsNotMatching()
        Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim folder As String = Path.Combine(Path.GetTempPath(), "collect_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim view As New Controller_403_Tables.HistoryView()
        Dim setup As New DataTable("History Setup")
        setup.Columns.Add("RecordIndex")
        view.RelatedObjects = New List(Of Object) From {New Controller_403_Tables.HistoryView() With {.TableDB = setup}}
        Dim data As New DataSet
        data.Tables.Add(view.TableName)
        Dim collect As New FarmNet.clsHistoryCollectManager()
        GetType(FarmNet.clsHistoryTableReadManager).GetField("m_objTable", flags).SetValue(collect, view)
        GetType(FarmNet.clsHistoryTableReadManager).GetField("m_dsObjPCHistoryTablesData", flags).SetValue(collect, data)
        GetType(FarmNet.clsHistoryCollectManager).GetField("m_objCollectDataBase", flags).SetValue(collect, New DalnoMex.cVelvonoDB(folder, "Collect.RDB"))
        Assert.False(CBool(GetType(FarmNet.clsHistoryCollectManager).GetMethod("CheckRelatedTableData", flags).Invoke(collect, Nothing)))
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' A 4.06's History View and Temperature collected at 2 records, the view opened on screen at 4,
    ''' then collected at 5 and at 6: each collect reads on from what the house's history file holds,
    ''' so the file (History/farm/signature.xml, the rows History View shows) holds each record once,
    ''' as the collect's own files do.
    ''' </summary>
    <Fact>
    Public Sub A406sHistoriesCollectedAgainHoldEachRecordOnceInTheHistoryFile()
        Using farm As New ProgramFarm()
            Dim house As ControllerStandIn.Controller = House406()
            ' The properties (the house's master signature, a DOS date; the table's; the current record index)
            ' and the records: the view's index, day, time and target temperature; a day's average, minimum, maximum.
            Dim setRecords = Sub(count As Byte)
                                 For Each command As Integer In {177, 178}
                                     house.Tables(command) = New ControllerStandIn.Table With {.Command = command, .Bytes = {&H10, &H21, &HCF, &H50, &H22, &H22, 0, 0, count, 0, 0, 0}}
                                 Next
                                 house.Tables(151) = New ControllerStandIn.Table With {.Command = 151, .RecordSize = 10, .Bytes = Enumerable.Range(1, count).SelectMany(Function(i) BitConverter.GetBytes(i).Concat({CShort(10 + i), CShort(i << 11), CShort(200 + i)}.SelectMany(Function(v) BitConverter.GetBytes(v)))).ToArray()}
                                 house.Tables(83) = New ControllerStandIn.Table With {.Command = 83, .RecordSize = 12, .Bytes = Enumerable.Range(1, count).SelectMany(Function(i) {20.0F + i, 19.0F + i, 21.0F + i}.SelectMany(Function(v) BitConverter.GetBytes(v))).ToArray()}
                             End Sub
            setRecords(2)
            farm.StandIn.Controllers(2) = house
            farm.Connect()
            Collect(farm, True, "History View")
            setRecords(4)
            Dim house2 As FarmNet.cController = farm.Houses()(1)
            house2.SetReferenceToRequestedControllerTable("HISTORY", "History View", "History View", New List(Of DalnoMex.TableGridEventsHandlerDefinition))
            Assert.True(ProgramFarm.WaitFor(Function() If(house2.HistoryProcessState = 0, "", Nothing), 60) IsNot Nothing, "history shown")
            farm.ToolButton("btnMainScreen").PerformClick()
            setRecords(5)
            Collect(farm, True, "History View")
            setRecords(6)
            Collect(farm, True, "History View")

            Dim history As New DataSet
            history.ReadXml(Directory.GetFiles(Path.Combine(DalnoMex.modConsts.HistoryFolder, "StandIn")).Single(Function(f) File.ReadAllText(f).Contains("<History_x0020_View>")))
            For Each table As String In {"History View", "Temperature"}
                Assert.Equal({"1", "2", "3", "4", "5", "6"}, history.Tables(table).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("RecordIndex"))).ToArray())
            Next
            Assert.Equal(Enumerable.Range(1, 6).Select(Function(i) (10 + i) & " " & (i << 11) & " " & (200 + i)).ToArray(), TextLines(farm, "History View", 3))
        End Using
    End Sub

    ''' <summary>
    ''' A Pro (house 2) with its Temperature and CO2 histories collected at 2 records, then at 3: the
    ''' collect DB's TabelsIndexes row of each table takes the index read (the row found by its
    ''' TableCommandID quoted, a text column: unquoted, Mono found no row for 83 beside 148), the second
    ''' collect reads on from it, so the house's history file (the rows History shows) holds each record once.
    ''' </summary>
    <Fact>
    Public Sub AProsHistoriesCollectedAgainHoldEachRecordOnceInTheHistoryFile()
        Using farm As New ProgramFarm()
            Dim house As ControllerStandIn.Controller = ProgramFarm.ProHouse(2)
            ' The daily histories' property (master and table signatures, the current record index) and the
            ' records of Temperature (83) and CO2 (148): day, index, average, minimum, maximum, 0, time.
            Dim setRecords = Sub(count As Byte)
                                 house.Tables(178).Bytes = {&H10, &H21, &HCF, &H50, &H22, &H22, 0, 0, count, 0, 0, 0}
                                 For Each command As Integer In {83, 148}
                                     house.Tables(command) = New ControllerStandIn.Table With {.Command = command, .RecordSize = 16, .Bytes = Enumerable.Range(1, count).SelectMany(Function(i) {CShort(i), CShort(i), CShort(2000 + i), CShort(1900 + i), CShort(2100 + i), 0S, 0S, 0S}.SelectMany(Function(v) BitConverter.GetBytes(v))).ToArray()}
                                 Next
                             End Sub
            setRecords(2)
            farm.StandIn.Controllers(2) = house
            farm.Connect()
            Collect(farm, True, "CO2")
            setRecords(3)
            Collect(farm, True, "CO2")

            Dim history As New DataSet
            history.ReadXml(Directory.GetFiles(Path.Combine(DalnoMex.modConsts.HistoryFolder, "StandIn")).Single(Function(f) File.ReadAllText(f).Contains("<CO2>")))
            For Each table As String In {"Temperature", "CO2"}
                Assert.Equal({"1", "2", "3"}, history.Tables(table).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("RecordIndex"))).ToArray())
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A 2.82's Digital Counters collected at day 2, then at day 3: the collect DB keeps the table under
    ''' its name, so each collect writes its text file (and sheet), each day once.
    ''' </summary>
    <Fact>
    Public Sub A282sDigitalCountersAreWrittenCollectAfterCollect()
        Using farm As New ProgramFarm()
            Dim tables As Dictionary(Of Integer, ControllerStandIn.Table) = Farm282(farm)
            ' A day: counter 1's and 2's daily, then their totals.
            For day As Integer = 1 To 3
                Dim counters As Integer() = {10 + day, 20 + day, 100 + day, 200 + day}
                counters.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray().CopyTo(tables(81).Bytes, (day - 1) * 16)
            Next
            tables(13).Bytes(0) = 2
            farm.Connect()
            Collect(farm, True, "Digital Counters")
            Assert.Equal({"1 11 101", "2 12 102"}, TextLines(farm, "Digital Counters", 3))
            tables(13).Bytes(0) = 3
            Collect(farm, True, "Digital Counters")

            Assert.Equal({"1 11 101", "2 12 102", "3 13 103"}, TextLines(farm, "Digital Counters", 3))
        End Using
    End Sub

    <Fact>
    Public Sub ACollectWithNoHouseChosenIsRefused()
        Using farm As New ProgramFarm()
            farm.Connect()
            Collect(farm, False)

            Assert.False(Directory.Exists(farm.CollectFolder))
            Assert.Contains("NO HOUSES DEFINED FOR COLLECT!!", farm.LogText())
        End Using
    End Sub
End Class
