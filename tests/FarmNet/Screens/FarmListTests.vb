Imports System.IO
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The internet farm list (frmConnectInternet, frmAddListInternet) and the records clsFarmListDB
''' keeps in DB\FarmList.DB.
''' </summary>
<Collection("WinForms")>
Public Class FarmListTests

    Private Const INTERNET_CONFIG As String = "<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><comm_set><conn_type>Internet</conn_type></comm_set>" &
        "<Preferences_set><comm_set><internet_comm_params><DirectInternetConnection>true</DirectInternetConnection><DirectInternetConnectionActive>true</DirectInternetConnectionActive></internet_comm_params></comm_set></Preferences_set></Config>"

    ''' <summary>
    ''' Add on the farm list opens the record dialog modally; a farm without a name is refused
    ''' (the message, nothing saved), one with a name is kept and read again at the next start.
    ''' </summary>
    <Fact>
    Public Sub AnInternetFarmIsAddedOnlyWithAName()
        Using program As New ProgramWindow(INTERNET_CONFIG)
            program.Click("btnInternet")
            Dim list As Form = ProgramWindow.OpenForm("frmConnectInternet")
            Assert.NotNull(list)
            Dim refused As Boolean = False
            ProgramWindow.WhenShown("frmAddListInternet", Sub(add)
                                                              ProgramWindow.Find(Of TextBox)(add, "txtDirectIP").Text = "127.0.0.1"
                                                              ProgramWindow.Find(Of TextBox)(add, "txtDirectPort").Text = "5001"
                                                              ProgramWindow.WhenShown("MessageBoxForm", Sub(box)
                                                                                                            refused = True
                                                                                                            box.Close()
                                                                                                            ProgramWindow.WhenShown("frmAddListInternet", Sub(again)
                                                                                                                                                              ProgramWindow.Find(Of TextBox)(again, "txtFarmName").Text = "North Farm"
                                                                                                                                                              ProgramWindow.Find(Of Button)(again, "cmdOk").PerformClick()
                                                                                                                                                          End Sub)
                                                                                                        End Sub)
                                                              ProgramWindow.Find(Of Button)(add, "cmdOk").PerformClick()
                                                          End Sub)
            list.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).First(Function(i) i.Name = "btnAddRecord").PerformClick()
            Assert.True(refused)

            Dim farms As New FarmNet.clsFarmListDB
            farms.LoadDB()
            farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.DirectInternetList
            Dim records As DataTable = farms.GetActiveListData(FarmNet.clsFarmListDB.enumFieldNames.FarmName, FarmNet.clsFarmListDB.enumFieldNames.DirectIP, FarmNet.clsFarmListDB.enumFieldNames.DirectPort)
            Assert.Equal(1, records.Rows.Count)
            Assert.Equal({"North Farm", "127.0.0.1", "5001"}, records.Rows(0).ItemArray.Select(Function(v) CStr(v)).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' Add on the modem farm list: the farm is kept in FarmList.DB and stands selected for Dial.
    ''' </summary>
    <Fact>
    Public Sub AModemFarmIsAddedAndSelectedForDial()
        Using program As New ProgramWindow("<Config><global_set><languageIndex>ENGLISH</languageIndex></global_set><comm_set><conn_type>Modem</conn_type></comm_set></Config>")
            program.Click("btnModem")
            Dim list As Form = ProgramWindow.OpenForm("frmModemDial")
            ProgramWindow.WhenShown("frmAddListModem", Sub(add)
                                                           ProgramWindow.Find(Of TextBox)(add, "txtname").Text = "Hill Farm"
                                                           ProgramWindow.Find(Of TextBox)(add, "txtphone").Text = "5550101"
                                                           ProgramWindow.Find(Of Button)(add, "cmdOk").PerformClick()
                                                       End Sub)
            Dim items As List(Of ToolStripItem) = list.Controls.OfType(Of ToolStrip)().SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)()).ToList()
            items.First(Function(i) i.Name = "btnAddRecord").PerformClick()
            Assert.True(items.First(Function(i) i.Name = "btnDial").Enabled)

            Dim farms As New FarmNet.clsFarmListDB
            farms.LoadDB()
            farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.ModemList
            Dim records As DataTable = farms.GetActiveListData(FarmNet.clsFarmListDB.enumFieldNames.FarmName, FarmNet.clsFarmListDB.enumFieldNames.FarmPhone)
            Assert.Equal({"Hill Farm", "5550101"}, records.Rows.Cast(Of DataRow)().Single().ItemArray.Select(Function(v) CStr(v)).ToArray())
        End Using
    End Sub

    ''' <summary>
    ''' A record begun and never saved is dropped when the list changes; a deleted record leaves the
    ''' file.
    ''' </summary>
    <Fact>
    Public Sub FarmListRecords()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "farmlist_" & Guid.NewGuid().ToString("N")) & "\"
        Directory.CreateDirectory(folder)
        modConsts.DBFolder = folder
        File.WriteAllText(folder & "FarmList.DB", "<NewDataSet><ModemList><RecordID>1</RecordID><Farm_Name>Old</Farm_Name><Farm_Phone>123</Farm_Phone><PRIMARY_controllers_names>1-1</PRIMARY_controllers_names><NewRowIndicator>False</NewRowIndicator></ModemList></NewDataSet>")
        Dim farms As New FarmNet.clsFarmListDB
        farms.LoadDB()
        farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.ModemList
        Assert.Equal(1, farms.NofRecordsInActiveList)

        farms.SetCurrentRecord(-1)
        farms.FarmName = "Unsaved"
        Assert.Equal(2, farms.NofRecordsInActiveList)
        farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.DirectInternetList
        farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.ModemList
        Assert.Equal(1, farms.NofRecordsInActiveList)

        farms.SetCurrentRecord(1)
        Assert.Equal("123", farms.FarmPhone)
        farms.DeleteRecord(1)
        Dim again As New FarmNet.clsFarmListDB
        again.LoadDB()
        again.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.ModemList
        Assert.Equal(0, again.NofRecordsInActiveList)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' A record left unsaved at the head of the stored list is dropped when the list is chosen; the
    ''' farm selected next is the current one (reading the dropped row threw).
    ''' </summary>
    <Fact>
    Public Sub AFarmIsSelectedAfterTheUnsavedFirstRecordIsDropped()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "farmlist_" & Guid.NewGuid().ToString("N")) & "\"
        Directory.CreateDirectory(folder)
        modConsts.DBFolder = folder
        File.WriteAllText(folder & "FarmList.DB", "<NewDataSet><ModemList><RecordID>1</RecordID><NewRowIndicator>True</NewRowIndicator></ModemList>" &
                          "<ModemList><RecordID>2</RecordID><Farm_Name>Hill</Farm_Name><PRIMARY_controllers_names>1-1</PRIMARY_controllers_names><NewRowIndicator>False</NewRowIndicator></ModemList></NewDataSet>")
        Dim farms As New FarmNet.clsFarmListDB
        farms.LoadDB()
        farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.ModemList
        farms.SetCurrentRecord(2)
        Assert.Equal("Hill", farms.FarmName)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' House 2, renamed North Barn in FarmList.DB, keeps its name at the next start when its farm, the
    ''' list's first row, is dialled (the names list kept "1".."64" and the connect saved them
    ''' over the stored names); a farm added next takes the names "1".."64", not that farm's.
    ''' </summary>
    <Fact>
    Public Sub TheFirstFarmsHouseNamesAreKeptAtTheNextStart()
        Using farm As New ProgramFarm()
            File.WriteAllText(modConsts.DBFolder & "FarmList.DB", File.ReadAllText(modConsts.DBFolder & "FarmList.DB").Replace("@2-2@", "@2-North Barn@"))
            farm.Connect()
            Assert.Equal("North Barn", farm.Houses().First(Function(h) h.ControlNumber = 2).NameItem)
            Assert.Contains("@2-North Barn@", File.ReadAllText(modConsts.DBFolder & "FarmList.DB"))
            Dim farms As New FarmNet.clsFarmListDB
            farms.LoadDB()
            farms.ActiveList = FarmNet.clsFarmListDB.enumConnectionModeListType.DirectInternetList
            farms.SetCurrentRecord(-1)
            Assert.Equal("2", farms.ControllerName(2))
        End Using
    End Sub

    ''' <summary>
    ''' The list reloaded after an add, edit or delete keeps the columns Set_Grid names (IP Address,
    ''' Farm Name, Port #; the record ID hidden). The list is not shown: Mono's grid makes its
    ''' columns again when its window is made.
    ''' </summary>
    <Fact>
    Public Sub TheReloadedFarmListKeepsItsColumnNames()
        Using program As New ProgramWindow(INTERNET_CONFIG)
            File.WriteAllText(modConsts.DBFolder & "FarmList.DB", "<NewDataSet><DirectInternetList><RecordID>1</RecordID><Farm_Name>North Farm</Farm_Name>" &
                              "<DirectIP>127.0.0.1</DirectIP><DirectPort>5001</DirectPort><PRIMARY_controllers_names>1-1</PRIMARY_controllers_names><NewRowIndicator>False</NewRowIndicator></DirectInternetList></NewDataSet>")
            FarmNet.modGlobals.g_objFarmListDBManager.LoadDB()
            Using list As Form = CType(Activator.CreateInstance(ProgramWindow.ProgramType("frmConnectInternet")), Form)
                list.GetType().GetMethod("reload_grid", ProgramWindow.FLAGS).Invoke(list, Nothing)
                Dim grid As DataGridView = ProgramWindow.Find(Of DataGridView)(list, "FarmListGrid")
                Assert.Equal({"IP Address", "Farm Name", "Port #"}, grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Visible).Select(Function(c) c.HeaderText).ToArray())
                Assert.Equal("North Farm", CStr(grid.Rows(0).Cells(1).Value))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Moving down the shown list (the arrow keys) makes the farm of the new row the one Dial and
    ''' Delete act on.
    ''' </summary>
    <Fact>
    Public Sub TheFarmMovedToInTheListIsTheCurrentOne()
        Using program As New ProgramWindow(INTERNET_CONFIG)
            File.WriteAllText(modConsts.DBFolder & "FarmList.DB", "<NewDataSet>" & String.Join("", {"1 North Farm", "2 South Farm"}.Select(Function(f) "<DirectInternetList><RecordID>" & f.Substring(0, 1) & "</RecordID><Farm_Name>" & f.Substring(2) &
                              "</Farm_Name><DirectIP>127.0.0.1</DirectIP><DirectPort>5001</DirectPort><PRIMARY_controllers_names>1-1</PRIMARY_controllers_names><NewRowIndicator>False</NewRowIndicator></DirectInternetList>")) & "</NewDataSet>")
            FarmNet.modGlobals.g_objFarmListDBManager.LoadDB()
            program.Click("btnInternet")
            Dim list As Form = ProgramWindow.OpenForm("frmConnectInternet")
            Dim grid As DataGridView = ProgramWindow.Find(Of DataGridView)(list, "FarmListGrid")
            grid.CurrentCell = grid.Rows(1).Cells(1)
            Assert.Equal("South Farm", FarmNet.modGlobals.g_objFarmListDBManager.FarmName)
        End Using
    End Sub

End Class
