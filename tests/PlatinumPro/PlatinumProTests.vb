Imports System.IO
Imports System.IO.Ports
Imports System.Reflection
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The Platinum Pro tables as cControl_PlatinumPro reaches them: the factory's class for a key by
''' model and memory version, and a table read from the controller stand-in into its grid, edited
''' and sent back.
''' </summary>
Public Class PlatinumProTests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const NIPPLE_FLUSH As Integer = 139
    ' 20 start times (Int16), 20 on-times, 20 statuses.
    Private Const NIPPLE_FLUSH_SIZE As Integer = 80

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "platinumpro_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="4" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="139" Size="80"/>
                    <Table Command="28" Size="44"/>
                    <Table Command="312" Size="9"/>
                    <Table Command="58" Size="14"/>
                    <Table Command="59" Size="48"/>
                    <Table Command="194" Size="484"/>
                    <Table Command="11" Size="2"/>
                    <Table Command="13" Size="4"/>
                    <Table Command="94" Size="1" Data="02"/>
                    <Table Command="34" Size="168"/>
                    <Table Command="18" Size="14"/>
                    <Table Command="143" Size="32"/>
                    <Table Command="122" Size="4"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    <Theory>
    <InlineData(ControllerType.Pro_Xpress_AC2000, 20, GetType(Controller_403_Tables.HistoryScales))>
    <InlineData(ControllerType.Pro_Xpress_AC2000, 24, GetType(PlatinumPro.HistoryScalesVer23))>
    <InlineData(ControllerType.Pro_Xpress, 24, GetType(Controller_403_Tables.HistoryScales))>
    <InlineData(ControllerType.Pro_Xpress, 26, GetType(PlatinumPro.HistoryScalesBreNew))>
    <InlineData(ControllerType.Pro_Xpress_AC2000, 26, GetType(PlatinumPro.HistoryScalesAC2000))>
    <InlineData(ControllerType.Pro_Xpress_AC2000, -1, GetType(PlatinumPro.HistoryScalesAC2000))>
    Public Sub TheFactoryPicksTheScaleHistoryByModelAndMemoryVersion(model As ControllerType, version As Short, expected As Type)
        Dim factory As New PlatinumPro.PlatinumProTableFactory(model, version, Nothing)
        Assert.IsType(expected, factory.CreateTable("History", "Scale History"))
    End Sub

    <Fact>
    Public Sub TheFactoryKeyIgnoresTheMenusCaseButNotTheTables()
        Dim factory As New PlatinumPro.PlatinumProTableFactory(ControllerType.Pro_Xpress, 26, Nothing)
        Assert.IsType(Of PlatinumPro.ScaleLayout)(factory.CreateTable("scale", "Scale Layout"))
        Assert.Null(factory.CreateTable("Scale", "Scale layout"))
    End Sub

    ''' <summary>
    ''' The Pro's menu file offers a precision Pro (1104) only the tables the factory makes for it
    ''' (the menus whose tables need no program folder).
    ''' </summary>
    <Fact>
    Public Sub EachMenuItemOfAPrecisionProOpensATable()
        Dim menu As New clsControllerMenu(Path.Combine(Path.GetDirectoryName(New Uri(GetType(PlatinumProTests).Assembly.CodeBase).LocalPath),
                                                       "..", "..", "..", "008_FarmNet", "src", "LanguageFiles", "LANGUAGE_PLATINUM_PRO.CSV"))
        Assert.True(menu.BuildMenu(ControllerType.PLATINUM_PLUS_PRO_PRECISION, {6, 1, 0}, VentMode.PRECISION.ToString))
        Dim factory As New PlatinumPro.PlatinumProTableFactory(ControllerType.PLATINUM_PLUS_PRO_PRECISION, 26, New cProgramConfigData(26))
        Dim missing As New List(Of String)
        For Each main As String In {"Control", "History", "Test", "Service", "Installation"}
            For i As Integer = 0 To menu.NumberOfMenuItems(main) - 1
                If factory.CreateTable(main, menu.MenuItemKey(main, CByte(i))) Is Nothing Then missing.Add(main & "/" & menu.MenuItemKey(main, CByte(i)))
            Next
        Next
        Assert.Empty(missing)
    End Sub

    ''' <summary>
    ''' Scale / Bird Curve (memory version 26) and Bird Scale Setting (the class the factory makes up
    ''' to memory version 23) in each of the first commit's scale modes (PP_Sexed_Mixed0-3: Sexed,
    ''' Mixed, Female, Male): the curve has both weight columns in the first two and one in the
    ''' others; the setting shows the mode's ranges as the controller holds them.
    ''' </summary>
    <Theory>
    <InlineData(0, 3, 2, "11")>
    <InlineData(1, 3, 6, "13")>
    <InlineData(2, 2, 2, "13")>
    <InlineData(3, 2, 2, "15")>
    Public Sub BirdCurveAndBirdScaleSettingShowEachScaleMode(mode As Byte, curveColumns As Integer, rangeRow As Integer, range As String)
        Dim curve As cTable = New PlatinumPro.PlatinumProTableFactory(ControllerType.PLATINUM_PLUS_PRO_PRECISION, 26, Nothing).CreateTable("Scale", "Bird Curve")
        Dim prefs As TablesPreferencesInitiator = Preferences(44, 780, 1)
        prefs.ScaleMode = CType(mode, ScaleMode)
        curve.InitializeTable(prefs, New List(Of Object) From {New PlatinumPro.ReferenceWeight(26), New PlatinumPro.GlobalSetting, New PlatinumPro.Time, New PlatinumPro.Sys_BirdCurveNew})
        curve.SetRowsAndColsNum()
        Dim dg_curve As New datagridTable()
        dg_curve.Initialize(New DataTable())
        curve.AddRowsAndColumnsToDatatable(dg_curve)
        Assert.Equal(curveColumns, dg_curve.GetDataTable.Columns.Count)
        Assert.True(curve.PrepareGridForDisplay(ShowGrid(dg_curve)))

        ' The ranges 11 to 16: sexed high and low, mixed female high and low, mixed male high and low.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(58).Bytes = {0, 0, 0, 11, 12, 13, 14, 15, 16, 0, 0, 0, 0, 0}
        prefs = Preferences(58, 14, 2)
        prefs.ScaleMode = CType(mode, ScaleMode)
        prefs.MemoryVersion = 23S
        prefs.platinumtype = ControllerType.PLATINUM_PLUS_PRO_PRECISION
        Dim weights As New PlatinumPro.ReferenceWeight(23)
        weights.InitializeTable(prefs)
        Dim setting As cTable = New PlatinumPro.PlatinumProTableFactory(ControllerType.PLATINUM_PLUS_PRO_PRECISION, 23, Nothing).CreateTable("Scale", "Bird Scale Setting")
        setting.InitializeTable(prefs, New List(Of Object) From {weights})
        Assert.True(setting.ReadData(CONTROLLER_ID, 0US))
        setting.CopyData(DataDirection.FromBufferToTable)
        setting.SetRowsAndColsNum()
        Dim dg_setting As New datagridTable()
        dg_setting.Initialize(New DataTable())
        setting.AddRowsAndColumnsToDatatable(dg_setting)
        setting.ConvertDataFromStructureToDataTable(dg_setting)
        Assert.Equal("Hi Range", dg_setting(rangeRow, 0).ToString)
        Assert.Equal(range, dg_setting(rangeRow, 1).ToString)
    End Sub

    Private Function Preferences(command As Integer, size As Integer, version As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each pair As String() In {New String() {"PP_Stop", "Stop"}, New String() {"PP_Auto", "Auto"}, New String() {"PP_Manual", "Manual"}, New String() {"BirdScaleSetting_HiRangeForSexed", "Hi Range"}, New String() {"BirdScaleSetting_HiRangeForMixed", "Hi Range"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            words.Add(word, pair(0))
        Next
        prefs.LangCollection = words
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        Return prefs
    End Function

    ''' <summary>
    ''' Reads the table from the stand-in and shows it in a new settings grid, as the program opens it.
    ''' </summary>
    Private Function OpenTable(table As cTable, prefs As TablesPreferencesInitiator) As datagridTable
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    Private Function ShowGrid(dg_table As datagridTable) As datagridDisplay
        Dim form As New Form
        Dim grid As New DataGridView
        Dim caption As New Label
        form.Controls.Add(grid)
        form.Controls.Add(caption)
        form.Show()
        m_listForms.Add(form)
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        Dim dgFormat As New datagridFormat
        dgFormat.Initialize(dg_table.GetDataTable)
        Return New datagridDisplay(grid, caption, dgFormat)
    End Function

    ''' <summary>
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, col As Integer, dg_table As datagridTable)
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            table.ValueValidation(row, col, dg_table)
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub NippleFlushingShowsTheControllersProgramAndSendsTheEditBack()
        Dim bytes(NIPPLE_FLUSH_SIZE - 1) As Byte
        BitConverter.GetBytes(CShort(390)).CopyTo(bytes, 2)   ' row 1 starts 06:30
        bytes(41) = 5                                          ' for 5 minutes
        bytes(61) = 1                                          ' Auto
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(NIPPLE_FLUSH).Bytes = bytes
        Dim table As cTable = New PlatinumPro.PlatinumProTableFactory(ControllerType.Pro_Xpress, 26, Nothing).CreateTable("Service", "Nipple Flushing")

        Dim dg_table As datagridTable = OpenTable(table, Preferences(NIPPLE_FLUSH, NIPPLE_FLUSH_SIZE, 1))
        Assert.Equal("06:30", dg_table(1, 0).ToString)
        Assert.Equal("5", dg_table(1, 1).ToString)
        Assert.Equal("Auto", dg_table(1, 2).ToString)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        ' An on-time is one byte: 300 minutes is refused and the last value comes back.
        dg_table(1, 1) = "300"
        Validate(table, 1, 1, dg_table)
        Assert.Equal("5", dg_table(1, 1).ToString)
        dg_table(1, 1) = "12"
        Validate(table, 1, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(NIPPLE_FLUSH).Bytes
        Assert.Equal(CShort(390), BitConverter.ToInt16(sent, 2))
        Assert.Equal(CByte(12), sent(41))
        Assert.Equal(CByte(1), sent(61))
    End Sub

    <Fact>
    Public Sub TheOutputMapDownloadGivesEachDeviceItsCard()
        ' Two 22-byte records: device ID (group, device number, IO type), channel, slot, card
        ' number, box, card type, card kind, minimum and maximum volt.
        Dim bytes As New List(Of Byte)
        For Each device As Byte In {0, 1}
            bytes.AddRange({3, device, 0, DeviceIOType.Relay})
            bytes.AddRange(BitConverter.GetBytes(CShort(8 + device)))
            bytes.AddRange(BitConverter.GetBytes(2S))
            bytes.AddRange(BitConverter.GetBytes(1S))
            bytes.AddRange(BitConverter.GetBytes(0S))
            bytes.AddRange({If(device = 0, RelayCardType.NORMALY_CLOSE, RelayCardType.NORMALY_OPEN), CARD_KIND.RELAY_CARD})
            bytes.AddRange(BitConverter.GetBytes(0.0F))
            bytes.AddRange(BitConverter.GetBytes(0.0F))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(28).Bytes = bytes.ToArray()
        Dim table As New PlatinumPro.ControllerOutputDeviceMap With {.MemoryVersion = 26}

        table.InitializeTable(Preferences(28, 44, 1))
        ' The program asks the controller for the size of this table (GetCommandSize).
        Assert.True(table.ReadTableSizeFromController)
        table.TableSize = 44
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)

        Dim devices As List(Of DeviceConfigData) = table.GetConfiguration(PlatinumPro.ConfigurationData.ConfigurationType.Output)
        Assert.Equal(2, devices.Count)
        Assert.Equal(2S, devices(1).Number)
        Assert.Equal(CByte(3), devices(1).DeviceID.GroupID)
        Assert.Equal(9S, devices(1).AbsChannel)
        Assert.Equal(CARD_KIND.RELAY_CARD, devices(1).CardKind)
        Assert.Equal(CByte(1), devices(0).NormalyClose)
        Assert.Equal(CByte(0), devices(1).NormalyClose)
    End Sub

    ''' <summary>
    ''' The standard models' CO2 set point of System Parameters (its command 312): delay, minimum
    ''' off time (Int32 each) and below heat, one after another.
    ''' </summary>
    <Fact>
    Public Sub TheStandardCO2SetPointReadsItsFieldsInTurn()
        Dim bytes As New List(Of Byte)(BitConverter.GetBytes(30))
        bytes.AddRange(BitConverter.GetBytes(120))
        bytes.Add(1)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(312).Bytes = bytes.ToArray()
        Dim table As New PlatinumPro.Sys_CO2_STD

        table.InitializeTable(Preferences(table.TableCmd, 9, 1))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Assert.Equal(30, table.Delay)
        Assert.Equal(120, table.MinOffTime)
        Assert.Equal(CByte(1), table.BelowHeat)
    End Sub

    ''' <summary>
    ''' Alarm Setting (59), memory versions 4 to 15 and from 24, broiler and layer: a record the
    ''' controller hides (IsDisplay 0) is sent back in its place, and an edit of the shown record
    ''' after it lands in that record's place.
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.AlarmSettingNew))>
    <InlineData(GetType(PlatinumPro.AlarmSettingTableVer9))>
    <InlineData(GetType(PlatinumPro.AlarmSettingTableVer9Layers))>
    Public Sub AlarmSettingSendsTheHiddenRecordsBackInPlace(tableType As Type)
        ' Records of type, number, value (Single), title (0: a plain value) and shown flag.
        Dim bytes As New List(Of Byte)
        For Each rec As Integer() In {New Integer() {1, 5, 1}, New Integer() {2, 7, 0}, New Integer() {3, 9, 1}}
            bytes.AddRange(BitConverter.GetBytes(rec(0)))
            bytes.AddRange(BitConverter.GetBytes(0))
            bytes.AddRange(BitConverter.GetBytes(CSng(rec(1))))
            bytes.AddRange(BitConverter.GetBytes(0S))
            bytes.AddRange(BitConverter.GetBytes(CShort(rec(2))))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(59).Bytes = bytes.ToArray()
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)

        table.InitializeTable(Preferences(59, 48, 1))
        table.TableSize = 48
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal("9", dg_table(1, 1).ToString)
        dg_table(1, 1) = "11"
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(59).Bytes
        Assert.Equal({1, 2, 3}, {BitConverter.ToInt32(sent, 0), BitConverter.ToInt32(sent, 16), BitConverter.ToInt32(sent, 32)})
        Assert.Equal({5.0F, 7.0F, 11.0F}, {BitConverter.ToSingle(sent, 8), BitConverter.ToSingle(sent, 24), BitConverter.ToSingle(sent, 40)})
    End Sub

    ''' <summary>
    ''' Alarm Setting on a layer controller, memory version 19: an output vacuum limit or its
    ''' zero-for-zero-DP one (title 0) is shown in bar and an edit is sent back in pascal, as it is
    ''' saved.
    ''' </summary>
    <Theory>
    <InlineData(EnumAlarmSettingTableVer5_Layers.AlarmLayerOutputVaccumParameter)>
    <InlineData(EnumAlarmSettingTableVer5_Layers.AlarmLayerOutputVaccumZeroForZeroDPParameter)>
    Public Sub AlarmSettingVer5LayersShowsAPressureInBarAndSendsItBackInPascal(type As EnumAlarmSettingTableVer5_Layers)
        ' Three records and the two bytes the table ends with.
        Dim bytes(49) As Byte
        BitConverter.GetBytes(CInt(type)).CopyTo(bytes, 0)
        BitConverter.GetBytes(150000.0F).CopyTo(bytes, 8)
        BitConverter.GetBytes(1S).CopyTo(bytes, 14)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(59).Bytes = bytes
        Dim table As New PlatinumPro.AlarmSettingTableVer5Layers()

        table.InitializeTable(Preferences(59, 50, 1))
        table.TableSize = 50
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal(1.5F, CSng(dg_table(0, 1)))
        dg_table(0, 1) = "2"
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Assert.Equal(200000.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(59).Bytes, 8))
    End Sub

    ''' <summary>
    ''' Scale / Feed Scale Program from table version 2: a day that is no number is refused and the
    ''' row's day comes back, as in every other column.
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.FeedScaleProgram), 484)>
    <InlineData(GetType(PlatinumPro.FeedScaleProgram_Mem23), 496)>
    Public Sub TheFeedScaleProgramRefusesADayThatIsNoNumber(tableType As Type, size As Integer)
        ' The 20 rows (a day and five Singles each) close the table; row 0's day is 5.
        Dim bytes(size - 1) As Byte
        BitConverter.GetBytes(5).CopyTo(bytes, size - 480)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(194).Bytes = bytes
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)

        Dim dg_table As datagridTable = OpenTable(table, Preferences(194, size, 2))
        Assert.Equal("5", dg_table(0, 0).ToString)

        dg_table(0, 0) = "abc"
        Validate(table, 0, 0, dg_table)
        Assert.Equal("5", dg_table(0, 0).ToString)
    End Sub

    ''' <summary>
    ''' Growth Day And Flock: an edit of the day alone sends the new-flock table no code, also where
    ''' an earlier edit of the open table had set one.
    ''' </summary>
    <Fact>
    Public Sub AGrowthDayEditSendsNoNewFlockCode()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(11).Bytes = BitConverter.GetBytes(12S)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(13).Bytes = BitConverter.GetBytes(41)
        Dim prefs As TablesPreferencesInitiator = Preferences(11, 2, 1)
        prefs.ControllerID = CONTROLLER_ID
        prefs.m_objControllerCommandsSet.Add(<Command_13><Size>4</Size><Version>1</Version></Command_13>,
                                             <Command_94><Size>1</Size><Version>1</Version></Command_94>)
        Dim flock As New PlatinumPro.FlockNum
        Dim new_flock As New PlatinumPro.NewFlock
        flock.InitializeTable(prefs)
        new_flock.InitializeTable(prefs)
        Dim table As New PlatinumPro.GrowthDay

        table.InitializeTable(prefs, New List(Of Object) From {flock, new_flock})
        Assert.True(table.ReadRelatedTables())
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        Assert.Equal("12", dg_table(0, 1).ToString)

        ' The code (start at day 0) an earlier new-flock edit of this table sent.
        new_flock.jg = 2
        dg_table(0, 1) = "20"
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Assert.Equal(20S, BitConverter.ToInt16(m_objStandIn.Controllers(CONTROLLER_ID).Tables(11).Bytes, 0))
        Assert.Equal(41, BitConverter.ToInt32(m_objStandIn.Controllers(CONTROLLER_ID).Tables(13).Bytes, 0))
        Assert.Equal(CByte(0), m_objStandIn.Controllers(CONTROLLER_ID).Tables(94).Bytes(0))
    End Sub

    ''' <summary>
    ''' Control / Humidity Treatment (34: a leading record, then 20 rows of day, target, duration
    ''' and on time) read a second time: the grid shows the rows of the second read.
    ''' </summary>
    <Fact>
    Public Sub HumidityTreatmentReadAgainShowsTheNewRows()
        Dim table As New PlatinumPro.HumidityTreatment
        table.InitializeTable(Preferences(34, 168, 1))
        For Each day As Short In {3S, 9S}
            Dim bytes(167) As Byte
            BitConverter.GetBytes(day).CopyTo(bytes, 8)   ' row 0's day, after the leading record
            m_objStandIn.Controllers(CONTROLLER_ID).Tables(34).Bytes = bytes
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.CopyData(DataDirection.FromBufferToTable)
        Next
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal(20, dg_table.GetDataTable.Rows.Count)
        Assert.Equal("9", dg_table(0, 0).ToString)
    End Sub

    ''' <summary>
    ''' Password (18: owner, users 1 to 5, visitor) as the visitor sees it: one row with the
    ''' visitor's password, sent back into the visitor's slot.
    ''' </summary>
    <Fact>
    Public Sub TheVisitorSeesAndSendsItsOwnPassword()
        Dim bytes(13) As Byte
        BitConverter.GetBytes(1111S).CopyTo(bytes, 2)   ' user 1
        BitConverter.GetBytes(4321S).CopyTo(bytes, 12)  ' visitor
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(18).Bytes = bytes
        Dim table As New PlatinumPro.Password With {.CurrentUserPassword = PasswordLevel.VISITOR}
        Dim dg_table As datagridTable = OpenTable(table, Preferences(18, 14, 1))
        Assert.Equal("4321", dg_table(0, 1).ToString)

        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(18).Bytes
        Assert.Equal({1111S, 4321S}, {BitConverter.ToInt16(sent, 2), BitConverter.ToInt16(sent, 12)})
    End Sub

    ''' <summary>
    ''' The broiler Bird Scale Setting (142, two UInt16s): the upper limit, then the lower one.
    ''' </summary>
    <Fact>
    Public Sub TheBroilerBirdScaleSettingShowsItsUpperAndLowerLimits()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(142) = New ControllerStandIn.Table With {.Command = 142, .Bytes = {40, 0, 10, 0}}
        Dim table As New PlatinumPro.Sys_BirdScaleSetting_Broiler

        Dim dg_table As datagridTable = OpenTable(table, Preferences(142, 4, 1))
        Assert.Equal("40", dg_table(0, 1).ToString)
        Assert.Equal("10", dg_table(1, 1).ToString)
    End Sub

    ''' <summary>
    ''' Feed Scale (286): the max auger time (row 2) is a byte, so 300 is refused and the last value
    ''' comes back; 30 is taken and sent.
    ''' </summary>
    <Fact>
    Public Sub TheFeedScaleRefusesAnAugerTimeAboveAByte()
        Dim bytes(28) As Byte
        bytes(11) = 20
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(286) = New ControllerStandIn.Table With {.Command = 286, .Bytes = bytes}
        Dim table As New PlatinumPro.Sys_FeedScale

        Dim dg_table As datagridTable = OpenTable(table, Preferences(286, 29, 1))
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        dg_table(2, 1) = "300"
        Validate(table, 2, 1, dg_table)
        Assert.Equal("20", dg_table(2, 1).ToString)
        dg_table(2, 1) = "30"
        Validate(table, 2, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(CByte(30), m_objStandIn.Controllers(CONTROLLER_ID).Tables(286).Bytes(11))
    End Sub

    ''' <summary>
    ''' Minimum Vent And Ramping Timer (157): the alarm-enable byte after the ramp flag goes back as
    ''' the controller holds it.
    ''' </summary>
    <Fact>
    Public Sub TheMinimumVentTimerSendsTheAlarmEnableItRead()
        Dim bytes(11) As Byte
        bytes(11) = 1
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(157) = New ControllerStandIn.Table With {.Command = 157, .Bytes = bytes}
        Dim table As New PlatinumPro.Sys_MinimumVentAndRampingTimer

        table.InitializeTable(Preferences(157, 12, 1))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(157).Bytes(11) = 0
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(CByte(1), m_objStandIn.Controllers(CONTROLLER_ID).Tables(157).Bytes(11))
    End Sub

    ''' <summary>
    ''' STD Variable Speed (163, table version 3, memory version 24): the day (-7 to 999) is a
    ''' 16-bit word; -7 shows as -7 and an edit to -7 is sent as F9 FF.
    ''' </summary>
    <Fact>
    Public Sub TheStdVariableSpeedTakesANegativeDay()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(163) = New ControllerStandIn.Table With {.Command = 163, .Bytes = {0, 0, 0, 0, &HF9, &HFF}}
        Dim table As New PlatinumPro.Sys_STDVar_Speed
        Dim prefs As TablesPreferencesInitiator = Preferences(163, 6, 3)
        prefs.MemoryVersion = 24S

        Dim dg_table As datagridTable = OpenTable(table, prefs)
        Assert.Equal("-7", dg_table(1, 1).ToString)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(163).Bytes = New Byte(5) {}
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal({CByte(&HF9), CByte(&HFF)}, m_objStandIn.Controllers(CONTROLLER_ID).Tables(163).Bytes.Skip(4).ToArray())
    End Sub

    ''' <summary>
    ''' Control / Work Room: heater 1's ON raised so far that its OFF, kept 0.2 above it, would pass
    ''' the 50 degree limit is refused, and the pair goes out as the controller held it.
    ''' </summary>
    <Fact>
    Public Sub WorkRoomRefusesAnOnThatPushesItsOffPastTheLimit()
        Dim bytes As New List(Of Byte)
        For Each value As Single In {20.0F, 22.0F, 20.0F, 22.0F, 25.0F, 23.0F, 25.0F, 23.0F}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(143).Bytes = bytes.ToArray()
        Dim table As cTable = New PlatinumPro.PlatinumProTableFactory(ControllerType.Pro_Xpress, 26, Nothing).CreateTable("Control", "Work Room")

        Dim dg_table As datagridTable = OpenTable(table, Preferences(143, 32, 1))
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        dg_table(0, 1) = "49.9"
        Validate(table, 0, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(143).Bytes
        Assert.Equal({20.0F, 22.0F}, {BitConverter.ToSingle(sent, 0), BitConverter.ToSingle(sent, 4)})
    End Sub

    ''' <summary>
    ''' Test / Analog Sensors, table version 1 (two analog inputs): each refresh shows the values
    ''' the controller sends now.
    ''' </summary>
    <Fact>
    Public Sub TheAnalogSensorsTestShowsEachRefreshsValues()
        Dim configurator As New ControllerConfiguration.clsControllerConfiguratorManager(m_strFolder, "Farm1", New ControllerInfo(ControllerType.PLATINUM_PRO, 3, 20, 1, 1, 20), New List(Of String) From {"HW1", "PRG1", "IO1"})
        Dim cards As New CardsConfigData
        cards.Add(New CardAttribute With {.CardKind = CARD_KIND.ANALOG_IN_CARD, .CardFirstAbsChannel = 1, .CardTotalChannels = 2, .CardBox = 1})
        configurator.UpdateConfiguration(ConfigurationType.Hardware, cards)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(122).Bytes = {5, 0, 6, 0}
        Dim prefs As TablesPreferencesInitiator = Preferences(122, 4, 1)
        prefs.Configurator = configurator
        Dim table As New PlatinumPro.AnalogSensorsTest()
        table.InitializeTable(prefs)
        table.TableSize = 4
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal({"5", "6"}, {dg_table(0, 1).ToString, dg_table(1, 1).ToString})

        m_objStandIn.Controllers(CONTROLLER_ID).Tables(122).Bytes = {7, 0, 8, 0}
        table.DoRefresh(dg_table)
        Assert.Equal({"7", "8"}, {dg_table(0, 1).ToString, dg_table(1, 1).ToString})
    End Sub

    ''' <summary>
    ''' Vent And Curtain Levels (110) in standard vent mode, memory versions up to 15 (table version
    ''' 3): the attic rows show what the controller holds, and the stop fan picked on the grid goes
    ''' back with the rest of the record.
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.Sys_VentAndCurtainLevels), 3, 9)>
    Public Sub TheStandardVentAndCurtainLevelsShowAndSendTheAttic(tableType As Type, version As Integer, atticOffset As Integer)
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)
        Dim prefs As TablesPreferencesInitiator = Preferences(110, 0, version)
        prefs.VentMode = VentMode.STANDARD
        prefs.DevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        table.InitializeTable(prefs)
        Dim bytes(table.TableSize - 1) As Byte
        BitConverter.GetBytes(21.5F).CopyTo(bytes, atticOffset)
        BitConverter.GetBytes(7).CopyTo(bytes, atticOffset + 8)   ' a stop fan that is not listed
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(110) = New ControllerStandIn.Table With {.Command = 110, .Bytes = bytes}
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal("21.5", dg_table(1, 1).ToString)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(110).Bytes
        Assert.Equal(21.5F, BitConverter.ToSingle(sent, atticOffset))
        Assert.Equal(DevicesGroupsManager.cDevicesGroupsManager.NONE_DEVICE_ID, BitConverter.ToInt32(sent, atticOffset + 8))
    End Sub

    ''' <summary>
    ''' Vent And Curtain Levels (110) of a precision house, memory versions up to 23: the precision
    ''' layout shows the second inlet day the controller holds and sends it back.
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.Sys_VentAndCurtainLevels), 3)>
    <InlineData(GetType(PlatinumPro.Sys_VentAndCurtainLevelsNew), 4)>
    <InlineData(GetType(PlatinumPro.Sys_VentAndCurtainLevelsTableVer5), 5)>
    Public Sub ThePrecisionVentAndCurtainLevelsShowAndSendTheSecondInletDay(tableType As Type, version As Integer)
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)
        Dim prefs As TablesPreferencesInitiator = Preferences(110, 0, version)
        prefs.VentMode = VentMode.PRECISION
        prefs.DevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        table.InitializeTable(prefs)
        Dim bytes(table.TableSize - 1) As Byte
        BitConverter.GetBytes(12S).CopyTo(bytes, 21)   ' after the zone inlet, attic temperatures and stop fan
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(110) = New ControllerStandIn.Table With {.Command = 110, .Bytes = bytes}
        Dim dg_table As datagridTable = OpenTable(table, prefs)
        Assert.Equal("12", Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day").ToString)

        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(12S, BitConverter.ToInt16(m_objStandIn.Controllers(CONTROLLER_ID).Tables(110).Bytes, 21))
    End Sub

    ''' <summary>
    ''' Test / Analog Sensors and Digital Sensors, table version 1: a click or a move on the grid
    ''' leaves the lower grid as it is (only version 2 has its channel list).
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.AnalogSensorsTest), 122, CARD_KIND.ANALOG_IN_CARD)>
    <InlineData(GetType(PlatinumPro.DigitalSensorsTest), 123, CARD_KIND.DIGITAL_IN_CARD)>
    Public Sub TheVersion1SensorsTestTakesAClickOnItsGrid(tableType As Type, command As Integer, kind As CARD_KIND)
        Dim configurator As New ControllerConfiguration.clsControllerConfiguratorManager(m_strFolder, "Farm1", New ControllerInfo(ControllerType.PLATINUM_PRO, 3, 20, 1, 1, 20), New List(Of String) From {"HW1", "PRG1", "IO1"})
        Dim cards As New CardsConfigData
        cards.Add(New CardAttribute With {.CardKind = kind, .CardFirstAbsChannel = 1, .CardTotalChannels = 2, .CardBox = 1})
        configurator.UpdateConfiguration(ConfigurationType.Hardware, cards)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(command) = New ControllerStandIn.Table With {.Command = command, .Bytes = {5, 0, 6, 0}}
        Dim prefs As TablesPreferencesInitiator = Preferences(command, 4, 1)
        prefs.Configurator = configurator
        Dim table As cTable = CType(Activator.CreateInstance(tableType), cTable)
        table.InitializeTable(prefs)
        table.TableSize = 4
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)

        Dim events As New List(Of TableGridEventsHandlerDefinition)
        table.RegisterForGridEvents(events)
        For Each gridEvent As TableGridEventsHandlerDefinition In events
            gridEvent.EventHandler(New GridProperties With {.EditedCellRow = 1})
        Next
        Assert.Equal(DBNull.Value, table.DownGridProperties.Data.Rows(0)(0))
    End Sub

    ''' <summary>
    ''' Test / Digital Sensors, table version 2: a table initialised again for a controller with
    ''' three inputs instead of two shows the third input's card and channel below the grid.
    ''' </summary>
    <Fact>
    Public Sub TheDigitalSensorsTestInitialisedAgainShowsItsNewChannels()
        Dim table As New PlatinumPro.DigitalSensorsTest()
        Dim shown As New List(Of String)
        table.UpdateLowerGridMethod = Sub(grid) shown.Add(grid.Data.Rows(0)(0).ToString)
        For Each channels As Integer In {2, 3}
            Dim configurator As New ControllerConfiguration.clsControllerConfiguratorManager(m_strFolder, "Farm" & channels, New ControllerInfo(ControllerType.PLATINUM_PRO, 3, 20, 1, 1, 20), New List(Of String) From {"HW1", "PRG1", "IO1"})
            Dim cards As New CardsConfigData
            cards.Add(New CardAttribute With {.CardKind = CARD_KIND.DIGITAL_IN_CARD, .CardFirstAbsChannel = 1, .CardTotalChannels = channels, .CardBox = 1})
            configurator.UpdateConfiguration(ConfigurationType.Hardware, cards)
            Dim bytes As New List(Of Byte)
            For channel As Integer = 0 To channels - 1
                bytes.AddRange(BitConverter.GetBytes(channel))
                bytes.Add(0)
                bytes.AddRange(BitConverter.GetBytes(0))
            Next
            m_objStandIn.Controllers(CONTROLLER_ID).Tables(123) = New ControllerStandIn.Table With {.Command = 123, .Bytes = bytes.ToArray()}
            Dim prefs As TablesPreferencesInitiator = Preferences(123, bytes.Count, 2)
            prefs.Configurator = configurator
            prefs.DevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
            table.InitializeTable(prefs)
            table.TableSize = bytes.Count
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.CopyData(DataDirection.FromBufferToTable)
        Next
        Dim events As New List(Of TableGridEventsHandlerDefinition)
        table.RegisterForGridEvents(events)
        events(0).EventHandler(New GridProperties With {.EditedCellRow = 2})
        Assert.EndsWith("Channel: 3", shown.Single())
    End Sub

    ''' <summary>
    ''' Feed / Auger Layout (215, memory version 22 on): an auger that one row gives back (set to
    ''' none) can be picked in another row.
    ''' </summary>
    <Fact>
    Public Sub AnAugerSetBackToNoneCanBePickedInAnotherRow()
        ' Silo 1 has auger 1, the others none.
        Dim table As New PlatinumPro.AugerLayoutMemoryVersion22
        Dim dg_table As datagridTable = OpenAugerLayout(table, 0)
        Dim auger1 As Object = dg_table(0, 1)
        Dim none As Object = dg_table(1, 1)

        dg_table(0, 1) = none
        Validate(table, 0, 1, dg_table)
        dg_table(1, 1) = auger1
        Validate(table, 1, 1, dg_table)
        Assert.Equal(auger1, dg_table(1, 1))
    End Sub

    ''' <summary>
    ''' Feed / Auger Layout: an auger is told by its whole number, so auger 12, held by silo 1, is
    ''' refused in another row, and auger 2 is taken.
    ''' </summary>
    <Fact>
    Public Sub AnAugerIsToldByItsWholeNumber()
        Dim table As New PlatinumPro.AugerLayoutMemoryVersion22
        Dim dg_table As datagridTable = OpenAugerLayout(table, 11)
        Dim auger12 As String = dg_table(0, 1).ToString
        Dim none As Object = dg_table(1, 1)

        dg_table(1, 1) = auger12
        Validate(table, 1, 1, dg_table)
        dg_table(2, 1) = auger12.Replace("12", "2")
        Validate(table, 2, 1, dg_table)
        Assert.Equal({none, auger12.Replace("12", "2")}, {dg_table(1, 1), dg_table(2, 1)})
    End Sub

    ''' <summary>
    ''' Feed / Auger Layout: a row that took auger 2 and then picks auger 12, held by silo 1, keeps
    ''' auger 2.
    ''' </summary>
    <Fact>
    Public Sub ARefusedAugerLeavesTheRowsLastPick()
        Dim table As New PlatinumPro.AugerLayoutMemoryVersion22
        Dim dg_table As datagridTable = OpenAugerLayout(table, 11)
        Dim auger12 As String = dg_table(0, 1).ToString

        dg_table(1, 1) = auger12.Replace("12", "2")
        Validate(table, 1, 1, dg_table)
        dg_table(1, 1) = auger12
        Validate(table, 1, 1, dg_table)
        Assert.Equal(auger12.Replace("12", "2"), dg_table(1, 1))
    End Sub

    ''' <summary>
    ''' Feed / Auger Layout (215, memory version 22 on) read into its grid: four silo records (silo,
    ''' auger, type as Int32s); silo 1 has the auger of the given device number (from 0), the
    ''' others none.
    ''' </summary>
    Private Function OpenAugerLayout(table As PlatinumPro.AugerLayoutMemoryVersion22, auger As Byte) As datagridTable
        Dim bytes As New List(Of Byte)
        For Each augerID As Integer In {BitConverter.ToInt32({5, auger, 0, DeviceIOType.Relay}, 0), -1, -1, -1}
            bytes.AddRange(BitConverter.GetBytes(0))
            bytes.AddRange(BitConverter.GetBytes(augerID))
            bytes.AddRange(BitConverter.GetBytes(0))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(215) = New ControllerStandIn.Table With {.Command = 215, .Bytes = bytes.ToArray()}
        Dim prefs As TablesPreferencesInitiator = Preferences(215, 48, 1)
        prefs.DevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        table.InitializeTable(prefs)
        table.TableSize = 48
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    ''' <summary>
    ''' The advanced feed scale hot key (299): the first line hopper valve (0) filling shows as
    ''' valve 1, and 0xFF as none.
    ''' </summary>
    <Fact>
    Public Sub TheAdvancedFeedScaleShowsTheFirstValveFillingAsValve1()
        Dim prefs As TablesPreferencesInitiator = Preferences(299, 0, 1)
        prefs.DevicesGroupsManager = New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        Dim table As New PlatinumPro.HK_FeedScaleBre_Advance
        table.InitializeTable(prefs)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        Dim hk As PlatinumPro.HK_FeedScaleBre_Advance.HK_FeedScaleStruct = CType(GetType(PlatinumPro.HK_FeedScaleBre_Advance).GetField("m_structHK", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(table), PlatinumPro.HK_FeedScaleBre_Advance.HK_FeedScaleStruct)
        Dim shown As New List(Of String)
        For Each valve As Byte In New Byte() {0, &HFF}
            hk.ActiveLineHopperValveForFilling = valve
            table.ConvertDataFromStructureToDataTable(dg_table)
            shown.Add(dg_table(2, 3).ToString)
        Next
        Assert.Equal({"1", "- - -"}, shown)
    End Sub

    ''' <summary>
    ''' Control / System Parameters of a standard house, memory versions 15 and 16: the attic rows
    ''' show each setting once, read from the vent-and-curtain table the version saves them to (the
    ''' old one up to 15, the New one from 16).
    ''' </summary>
    <Theory>
    <InlineData(GetType(PlatinumPro.Sys_VentAndCurtainLevels), 15, 2)>
    <InlineData(GetType(PlatinumPro.Sys_VentAndCurtainLevelsNew), 16, 1)>
    Public Sub TheStandardSystemParametersShowTheAtticOnce(atticType As Type, memoryVersion As Short, atticVersion As Integer)
        Dim groups As New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        Dim atticPrefs As TablesPreferencesInitiator = Preferences(110, 0, atticVersion)
        atticPrefs.DevicesGroupsManager = groups
        Dim attic As cTable = CType(Activator.CreateInstance(atticType), cTable)
        attic.InitializeTable(atticPrefs)
        CallByName(attic, "AtticMinTemp", CallType.Let, 21.5F)
        Dim prefs As TablesPreferencesInitiator = Preferences(0, 0, 1)
        prefs.MemoryVersion = memoryVersion
        prefs.DevicesGroupsManager = groups
        Dim table As New PlatinumPro.SystemParameters
        table.InitializeTable(prefs, New List(Of Object) From {New PlatinumPro.FeedQuantityUpdate, attic})
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)

        Dim args As Object() = {dg_table, 0, 0, 0, 0}
        GetType(PlatinumPro.SystemParameters).GetMethod("UpdateCurtainAtticSetInGridForSTD", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(table, args)
        Assert.Equal(6, CInt(args(1)))
        Assert.Equal("21.5", dg_table(1, 1).ToString)
        Assert.Equal("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD", dg_table(5, 2).ToString)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each shown As Form In m_listForms
            shown.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hardware Checklist with two analog input cards: the check boxes sit on the switch card rows,
    ''' which the second card's row moves down by one.
    ''' </summary>
    <Fact>
    Public Sub TheHardwareChecklistPutsItsCheckBoxesOnTheSwitchCardRows()
        Dim configurator As New ControllerConfiguration.clsControllerConfiguratorManager(m_strFolder, "Farm1", New ControllerInfo(ControllerType.PLATINUM_PRO, 3, 20, 1, 1, 20), New List(Of String) From {"HW1", "PRG1", "IO1"})
        Dim cards As New CardsConfigData
        cards.Add(New CardAttribute With {.CardKind = CARD_KIND.ANALOG_IN_CARD, .CardFirstAbsChannel = 1, .CardTotalChannels = 9, .CardBox = 1})
        cards.Add(New CardAttribute With {.CardKind = CARD_KIND.ANALOG_IN_CARD, .CardFirstAbsChannel = 10, .CardTotalChannels = 9, .CardBox = 2})
        configurator.UpdateConfiguration(ConfigurationType.Hardware, cards)
        Dim prefs As TablesPreferencesInitiator = Preferences(99, 0, 1)
        prefs.Configurator = configurator
        Dim table As New PlatinumPro.HardwareCheckList()
        table.InitializeTable(prefs)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        ' Row 7 is the emergency card, rows 8 to 12 the switch cards up to the Jalbera drive.
        Assert.False(TypeOf dg_display.TheDataGrid.Rows(7).Cells(1) Is DataGridViewCheckBoxCell)
        Assert.All({8, 9, 10, 11, 12}, Sub(r) Assert.IsAssignableFrom(Of DataGridViewCheckBoxCell)(dg_display.TheDataGrid.Rows(r).Cells(1)))
    End Sub

    ''' <summary>
    ''' Speed Fan Levels (68), table version 1 (fan number, then 30 speeds a fan): two fans whose
    ''' number is zero are both read and sent back as they came.
    ''' </summary>
    <Fact>
    Public Sub SpeedFanLevelsTakesTwoFansNumberedZero()
        Dim groups As New DevicesGroup
        groups.OutputDevicesGroupMap.Add(New DeviceGroupDefinition With {.GroupID = 1, .MaxDevicesForGroup = 4})
        Dim manager As New DevicesGroupsManager.cDevicesGroupsManager(Path.Combine(m_strFolder, "DevicesGroups"))
        manager.LoadDevicesGroupsDefinition(groups, New List(Of List(Of String)) From {New List(Of String), New List(Of String) From {"DeviceGroup_VariableSpeedFan", "Speed Fan", ""}})
        Dim map As New IOMap
        For Each number As Short In {0S, 1S}
            Dim fan As DeviceConfigData
            fan.DeviceID.GroupID = 1
            fan.DeviceID.DeviceNumber = number
            map.OutputDevicesMap.Add(fan)
        Next
        manager.LoadIOMap(map)
        Dim bytes As New List(Of Byte)
        For Each speed As Byte In {40, 60}
            bytes.AddRange(BitConverter.GetBytes(0))
            bytes.AddRange(Enumerable.Repeat(speed, 30))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(68) = New ControllerStandIn.Table With {.Command = 68, .Bytes = bytes.ToArray()}
        Dim prefs As TablesPreferencesInitiator = Preferences(68, 68, 1)
        prefs.DevicesGroupsManager = manager
        Dim table As New PlatinumPro.SpeedFanLevels
        table.InitializeTable(prefs)
        table.TableSize = 68
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)

        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(bytes.ToArray(), m_objStandIn.Controllers(CONTROLLER_ID).Tables(68).Bytes)
    End Sub
End Class
