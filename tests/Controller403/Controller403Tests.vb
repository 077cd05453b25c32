Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 4.03 tables read from and send to the controller stand-in through CommunicationManager's
''' MessageAssembly, handed over in the preferences set as cController hands it.
''' </summary>
Public Class Controller403Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const COOL_PAD As Integer = 106
    Private Const TEMP_TIMER_SETTINGS As Integer = 27
    Private Const STD_TABLE As Integer = 28
    Private Const SETUP As Integer = 49
    Private Const RELAY_LAYOUT As Integer = 50
    Private Const RELAY_LAYOUT_SIZE As Integer = 81 * 4
    ' Rows of the version 4 cool pad grid.
    Private Const ROW_HUM_HYST As Integer = 1
    ''' <summary>
    ''' Row 2 shows the Short at byte offset 2 as HH:MM (390 minutes reads 06:30); row 3 shows byte
    ''' 0, which a send writes back.
    ''' </summary>
    Private Const ROW_FLUSH_TIME As Integer = 2
    Private Const ROW_FLUSH_DURATION As Integer = 3

    ''' <summary>
    ''' A per-instance folder under the system temp path, unique by GUID, handed to the
    ''' communication manager and deleted in Dispose, so no two test instances share it.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c403_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One event manager shared by the connection and every preferences object built in this class.
    ''' </summary>
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    ''' <summary>
    ''' Forms opened by ShowGrid; Validate leaves these open while closing any other modal form, and
    ''' Dispose disposes them.
    ''' </summary>
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="106" Size="12"/>
                    <Table Command="27" Size="1360"/>
                    <Table Command="28" Size="20"/>
                    <Table Command="49" Size="12"/>
                    <Table Command="121" Size="300"/>
                    <Table Command="50" Size=<%= RELAY_LAYOUT_SIZE %>/>
                    <Table Command="55" Size="256"/>
                    <Table Command="153" Size="496"/>
                    <Table Command="127" Size="36"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Builds the preferences a table initializes from, with English text, Celsius and a
    ''' one-command set; for example Preferences(106, 12, 4) gives Command_106 with Size 12 and
    ''' Version 4, so the table expects 12 bytes and uses its version 4 layout. Tests change the
    ''' unit or add relay names afterwards.
    ''' </summary>
    Private Function Preferences(command As Integer, size As Integer, version As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.TemperatureUnit = TempUnits.Celsius
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        Return prefs
    End Function

    ''' <summary>
    ''' Reads a table's data into its structure without building a grid; used for the tables
    ''' TempTimerSettings receives as related tables.
    ''' </summary>
    Private Sub ReadTable(table As cTable, prefs As TablesPreferencesInitiator)
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
    End Sub

    ''' <summary>
    ''' Full read path from controller to grid: SetRowsAndColsNum runs before the rows and columns
    ''' are added, and the data is converted into them last.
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

    ''' <summary>
    ''' Puts the grid on a shown form, bound to the table's DataTable, and returns the display
    ''' object that PrepareGridForDisplay and UpdateStruct take; AllowUserToAddRows is off so the
    ''' grid gets no blank new-row line.
    ''' </summary>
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
    Private Sub Validate(table As cTable, row As Integer, dg_table As datagridTable)
        ' A Windows Forms timer ticks on the UI thread, which keeps pumping messages while
        ' ValueValidation shows a modal message, so every 200 ms the handler closes modal forms
        ' other than the test's own.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' The open forms are copied with ToList first because closing
                                    ' a form changes Application.OpenForms while it is being
                                    ' enumerated.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            ' Validation always runs on column 1, the value column of the single-column cool pad
            ' grid.
            table.ValueValidation(row, 1, dg_table)
        Finally
            ' Stopped and disposed in Finally so a validation that throws cannot leave the timer
            ' closing forms afterwards.
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' 12 bytes, matching Command 106's size: byte 30 at offset 0 (shown as flush duration 30),
    ''' byte 5, the Short 390 at offset 2 (flush time 06:30, 6 × 60 + 30), and Singles 2.0 at offset
    ''' 4 and 10.0 at offset 8.
    ''' </summary>
    Private Function CoolPadBytes() As Byte()
        Dim bytes As New List(Of Byte) From {30, 5}
        bytes.AddRange(BitConverter.GetBytes(CShort(390)))
        bytes.AddRange(BitConverter.GetBytes(2.0F))
        bytes.AddRange(BitConverter.GetBytes(10.0F))
        Return bytes.ToArray()
    End Function

    <Fact>
    Public Sub CoolPadShowsTheControllersBytesAndSendsTheEditBack()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(COOL_PAD).Bytes = CoolPadBytes()
        Dim table As New Controller_403_Tables.Sys_CoolPad()
        ' Version 4 selects the cool pad grid whose rows the ROW_ constants name.
        Dim dg_table As datagridTable = OpenTable(table, Preferences(COOL_PAD, 12, 4))

        Assert.Equal("06:30", dg_table(ROW_FLUSH_TIME, 1).ToString)
        Assert.Equal("30", dg_table(ROW_FLUSH_DURATION, 1).ToString)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        ' PrepareGridForDisplay and UpdateHelpArray run before any edit, in the order the display
        ' path uses them.
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateHelpArray(dg_table)

        ' The edit then passes through validation, UpdateStruct (grid to structure) and CopyData
        ' TO_BYTES (structure to buffer) before TransmitData sends the buffer.
        dg_table(ROW_FLUSH_DURATION, 1) = "45"
        Validate(table, ROW_FLUSH_DURATION, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        ' 45 lands in byte 0, while the flush time at offset 2 and the Single at offset 8 go back
        ' as read.
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(COOL_PAD).Bytes
        Assert.Equal(CByte(45), sent(0))
        Assert.Equal(CShort(390), BitConverter.ToInt16(sent, 2))
        Assert.Equal(10.0F, BitConverter.ToSingle(sent, 8), 3)
    End Sub

    <Fact>
    Public Sub CoolPadKeepsTheLastAcceptedValueForWhatAFieldCannotHold()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(COOL_PAD).Bytes = CoolPadBytes()
        Dim table As New Controller_403_Tables.Sys_CoolPad()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(COOL_PAD, 12, 4))
        ' The grid values at this call are the ones validation restores below: 10 for humidity
        ' hysteresis and 06:30 for flush time.
        table.UpdateHelpArray(dg_table)

        ' Humidity hysteresis is a percentage.
        dg_table(ROW_HUM_HYST, 1) = "101"
        ' 101 is above a percentage's range and abc is not a number; both are refused and the cell
        ' returns to 10.
        Validate(table, ROW_HUM_HYST, dg_table)
        Assert.Equal("10", dg_table(ROW_HUM_HYST, 1).ToString)
        dg_table(ROW_HUM_HYST, 1) = "abc"
        Validate(table, ROW_HUM_HYST, dg_table)
        Assert.Equal("10", dg_table(ROW_HUM_HYST, 1).ToString)

        ' The flush time must be HH:MM within the day.
        dg_table(ROW_FLUSH_TIME, 1) = "25:00"
        ' Hour 25 lies outside the day, so 25:00 is refused and 06:30 restored.
        Validate(table, ROW_FLUSH_TIME, dg_table)
        Assert.Equal("06:30", dg_table(ROW_FLUSH_TIME, 1).ToString)
    End Sub

    ''' <summary>
    ''' Opens Temp And Timer Settings as cControl_403 does: with the 2.23 STD and this part's Setup
    ''' as related tables; the tunnel row comes only when Setup says the house has a tunnel.
    ''' </summary>
    <Theory>
    <InlineData(1, 2)>
    <InlineData(0, 1)>
    Public Sub TempTimerSettingsShowTheTunnelRowWhenSetupHasATunnel(tunnel As Byte, rows As Integer)
        ' Byte 7 of Setup is the tunnel flag: 1 gives the grid a second row, 0 leaves one.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes = New Byte() {0, 0, 0, 0, 0, 0, 0, tunnel, 0, 0, 0, 0}
        Dim stdBytes As New List(Of Byte)
        ' STD's five Singles; the first, 20, is the set temperature shown in row 0.
        For Each value As Single In {20.0F, 2.0F, 1.0F, 0.0F, 0.0F}
            stdBytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes = stdBytes.ToArray()

        Dim setupTable As New Controller_403_Tables.Setup()
        ' Setup and STD are read first because TempTimerSettings receives them as related tables.
        ReadTable(setupTable, Preferences(SETUP, 12, 1))
        Dim stdTable As New Ralsator.STD()
        ReadTable(stdTable, Preferences(STD_TABLE, 20, 1))

        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_TIMER_SETTINGS, 1360, 1)
        ' The controller class hands its relay names in.
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim table As New Controller_403_Tables.TempTimerSettings()
        ' Related tables go in as a List(Of Object), STD first and Setup second.
        table.InitializeTable(prefs, New List(Of Object) From {stdTable, setupTable})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        ' The expected value adds 2.0, STD's second Single, when tunnel is 1: row 0 shows 22 with
        ' a tunnel and 20 without.
        Assert.Equal(rows, dg_table.GetDataTable.Rows.Count)
        Assert.Equal(20.0 + 2.0 * tunnel, CDbl(dg_table(0, 1)), 1)
    End Sub

    ''' <summary>
    ''' A 3.00 controller's relays at records 9 to 32 carry IDs 17 to 40 in the grid; relay 39 (record
    ''' 31) goes back to its own record on a send, not to record 7.
    ''' </summary>
    <Fact>
    Public Sub TempTimerSettingsSendRelay39BackToItsOwnRecord()
        ' A 12-byte Setup of zeros, so the tunnel flag is 0.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes = New Byte(11) {}
        Dim stdBytes As New List(Of Byte)
        For Each value As Single In {20.0F, 2.0F, 1.0F, 0.0F, 0.0F}
            stdBytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes = stdBytes.ToArray()
        ' 1360 bytes read as records of 10 bytes; record 31 starts at 310 with a flag byte of 1,
        ' then Singles 1.0 at 312 and 2.0 at 316.
        Dim records(1359) As Byte
        records(31 * 10) = 1
        BitConverter.GetBytes(1.0F).CopyTo(records, 31 * 10 + 2)
        BitConverter.GetBytes(2.0F).CopyTo(records, 31 * 10 + 6)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_TIMER_SETTINGS).Bytes = records

        Dim setupTable As New Controller_403_Tables.Setup()
        ReadTable(setupTable, Preferences(SETUP, 12, 1))
        Dim stdTable As New Ralsator.STD()
        ReadTable(stdTable, Preferences(STD_TABLE, 20, 1))
        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_TIMER_SETTINGS, 1360, 1)
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim table As New Controller_403_Tables.TempTimerSettings()
        table.InitializeTable(prefs, New List(Of Object) From {stdTable, setupTable})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        ' Record 31 is the only flagged record; it appears in row 0 as Relay 39, records 9 to 32
        ' mapping to IDs 17 to 40.
        Assert.Equal("Relay 39", dg_table(0, 0).ToString)

        ' No display is passed; UpdateStruct rebuilds the structure from the grid alone.
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_TIMER_SETTINGS).Bytes
        ' Record 31 keeps its flag and record 7 stays 0, so ID 39 went back to record 31; the
        ' Single at 312 is still 1.0.
        Assert.Equal({CByte(1), CByte(0)}, {sent(31 * 10), sent(7 * 10)})
        Assert.Equal(1.0F, BitConverter.ToSingle(sent, 31 * 10 + 2), 3)
    End Sub

    ''' <summary>
    ''' A set temperature typed in the grid goes out in STD, not the one STD held when read.
    ''' </summary>
    <Fact>
    Public Sub TempTimerSettingsSendTheSetTemperatureTypedInSTD()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes = New Byte(11) {}
        ' STD holds 20.0 in its first Single and zeros in the other 16 bytes.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes = BitConverter.GetBytes(20.0F).Concat(New Byte(15) {}).ToArray()
        Dim setupTable As New Controller_403_Tables.Setup()
        ReadTable(setupTable, Preferences(SETUP, 12, 1))
        Dim stdTable As New Ralsator.STD()
        ReadTable(stdTable, Preferences(STD_TABLE, 20, 1))
        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_TIMER_SETTINGS, 1360, 1)
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim table As New Controller_403_Tables.TempTimerSettings()
        table.InitializeTable(prefs, New List(Of Object) From {stdTable, setupTable})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        dg_table(0, 1) = "25"
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(25.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes, 0), 3)
    End Sub

    ''' <summary>
    ''' FarmNet's main screen read of the 4.03 table: 0 (PROTOCOL_OK) and the day after the alarms,
    ''' flags, lights, curtains and 81 relays; a humidity of -100 is a missing sensor. A controller
    ''' that refuses the table gives a protocol error instead.
    ''' </summary>
    <Fact>
    Public Sub MainScreenReadGivesTheDayAndTheHumiditySensorsThatExist()
        ' 300 bytes for command 121: the Short 23 at offset 112 is the day; humidity Shorts at 176
        ' and 178 hold hundredths, so 6550 reads 65.5 and -100 marks the second sensor missing.
        Dim bytes(299) As Byte
        BitConverter.GetBytes(CShort(23)).CopyTo(bytes, 112)
        BitConverter.GetBytes(CShort(6550)).CopyTo(bytes, 176)
        BitConverter.GetBytes(CShort(-100)).CopyTo(bytes, 178)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(121).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(121, 300, 1)
        prefs.NumberOfSilos = CByte(2)
        Dim table As New Controller_403_Tables.MainScreen()
        table.InitializeTable(prefs)

        ' ReadMainScreen returns 0 on success rather than a Boolean; CopyData READ_DATA then fills
        ' Day and the humidity arrays.
        Assert.Equal(0, table.ReadMainScreen(CONTROLLER_ID, False))
        table.CopyData(DataDirection.READ_DATA)
        Assert.Equal("23", table.Day)
        Assert.Equal("65.5", table.HumiditySensorsValue(0))
        ' The sensor holding -100 gets status 0 instead of EXIST.
        Assert.Equal(New EXIST_STATUS() {EXIST_STATUS.EXIST, CType(0, EXIST_STATUS)}, table.HumiditySensorStatus)

        m_objStandIn.Controllers(CONTROLLER_ID).Tables.Remove(121)
        Assert.NotEqual(0, table.ReadMainScreen(CONTROLLER_ID, False))
    End Sub

    ''' <summary>
    ''' Relay Layout sent on (send to, set point): the grid shows each relay's function by name, and
    ''' the functions go back in the codes the controller holds.
    ''' </summary>
    <Fact>
    Public Sub RelayLayoutSendsTheFunctionsItShowsByName()
        ' 81 four-byte records; only record 1's function Short, at offset 4, is set, to HEAT1.
        Dim bytes(RELAY_LAYOUT_SIZE - 1) As Byte
        ' Record 0 is no relay; each record is the function and the mode (Shorts).
        BitConverter.GetBytes(CShort(Ralsator.modConsts.Relays.HEAT1)).CopyTo(bytes, 4)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(RELAY_LAYOUT).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(RELAY_LAYOUT, RELAY_LAYOUT_SIZE, 1)
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim table As New Controller_403_Tables.RelayLayout_PCI()
        ' Grid row 0 is record 1, and its function is shown through the relay name function in the
        ' preferences.
        Dim dg_table As datagridTable = OpenTable(table, prefs)
        Assert.Equal("Relay 1", dg_table(0, 1).ToString)

        ' UpdateStruct takes a live display here, so ShowGrid builds one; the shown name must go
        ' back as HEAT1's code at offset 4.
        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(RELAY_LAYOUT).Bytes
        Assert.Equal(CShort(Ralsator.modConsts.Relays.HEAT1), BitConverter.ToInt16(sent, 4))
    End Sub

    ''' <summary>
    ''' A Scale History stored without a scale's weight column (sexed mode) still loads: the column
    ''' is added and the daily gains are worked out again, a missing weight counting as 0.
    ''' </summary>
    <Fact>
    Public Sub HistoryScalesLoadsAStoredTableThatLacksAWeightColumn()
        Dim prefs As TablesPreferencesInitiator = Preferences(96, 64, 1)
        prefs.ScaleMode = ScaleMode.SEXED
        Dim table As New Controller_403_Tables.HistoryScales()
        table.InitializeTable(prefs)
        ' A copy of TableDB's schema without one scale's weight column, filled with two days of
        ' weights, 1.520 and 1.585.
        Dim stored As DataTable = table.TableDB.Clone()
        stored.Columns.Remove("Scale1Female1_Weight")
        For Each weight As String In {"1.520", "1.585"}
            Dim row As DataRow = stored.NewRow()
            row("Scale2Male1_Weight") = weight
            row("Common_Weight") = weight
            stored.Rows.Add(row)
        Next

        ' Assigning TableDB adds the missing column and recomputes daily gains: Scale2Male1's day
        ' 2 gain is 1.585 - 1.520 = 0.065, and Scale1Female1's missing weight counts as 0, giving
        ' 0.000.
        table.TableDB = stored
        Assert.Equal("0.000", table.TableDB.Rows(1)("Scale1Female1_DailyGain"))
        Assert.Equal("0.065", table.TableDB.Rows(1)("Scale2Male1_DailyGain"))
    End Sub

    ''' <summary>
    ''' Vent And Curtain Levels sends each used slot back with the relays byte it was read with.
    ''' </summary>
    <Fact>
    Public Sub VentAndCurtainLevelsSendsTheRelaysByteItRead()
        ' 256 bytes for command 55; slot 0 holds the relay code TUN_FAN1, the relays byte 3 and 40
        ' at byte 2.
        Dim bytes(255) As Byte
        bytes(0) = CByte(Controller_403_Tables.modConsts.Relays.TUN_FAN1)
        bytes(1) = 3
        bytes(2) = 40
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(55).Bytes = bytes
        Dim table As New Controller_403_Tables.VentAndCurtainLevels()
        ' Version 4 layout; the related Sys_VentilationLevels is new and unread.
        table.InitializeTable(Preferences(55, 256, 4), New List(Of Object) From {New Controller_403_Tables.Sys_VentilationLevels})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        ' No grid stage: data goes from buffer to structure and straight back to bytes, so the
        ' check covers this round trip keeping the relays byte.
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(55).Bytes
        Assert.Equal(New Byte() {bytes(0), 3, 40}, sent.Take(3).ToArray())
    End Sub

    ''' <summary>
    ''' Levels Of Ventilation in Fahrenheit: level 1's diff of 5 degrees (byte 28) shows as 9.0 and
    ''' goes back as 5 on a send.
    ''' </summary>
    <Fact>
    Public Sub LevelsOfVentilationSendsTheDiffShownInFahrenheitInCelsius()
        ' 496 bytes for command 153; the Single 5.0 at offset 28 is level 1's diff in Celsius
        ' degrees.
        Dim bytes(495) As Byte
        BitConverter.GetBytes(5.0F).CopyTo(bytes, 28)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(153).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(153, 496, 1)
        prefs.TemperatureUnit = TempUnits.Fahrenhait
        ' RelaysLayout gets 81 entries, all 0.
        prefs.RelaysLayout = Enumerable.Repeat(Of Object)(0, 81).ToArray()
        ' SkinFolder is a shared setting, set to the Skins folder beside the assembly holding
        ' Ralsator.LevelsOfVentilation before the table is built; it stays set for later tests.
        DalnoMex.modConsts.SkinFolder = Path.GetDirectoryName(New Uri(GetType(Ralsator.LevelsOfVentilation).Assembly.CodeBase).LocalPath) & "\Skins\"
        Dim table As New Controller_403_Tables.LevelsOfVentilation()
        ' Related tables, all new and unread: ventilation levels, fan air capacity and house
        ' dimensions.
        table.InitializeTable(prefs, New List(Of Object) From {New Controller_403_Tables.Sys_VentilationLevels, New Ralsator.FanAirCapacity, New Ralsator.HouseDimensions})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        ' A diff converts by the factor 9/5 alone: 5 shows as 9.0 in Fahrenheit and 9.0 goes back
        ' as 5, with no 32-degree offset either way.
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(5.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(153).Bytes, 28), 3)
    End Sub

    ''' <summary>
    ''' The temperature sensors hot key shows each sensor's name with its reading (hundredths of a
    ''' degree): sensor 1 beside sensor 10 on row 1, a missing sensor as "- - -".
    ''' </summary>
    <Fact>
    Public Sub HotKeyTemperatureSensorsShowEachSensorsReading()
        ' 36 bytes as 18 Shorts in hundredths of a degree, sensor n at offset 2(n - 1): sensor 1
        ' holds 2350, sensor 10 holds 10000 and sensor 18 holds 1830.
        Dim bytes(35) As Byte
        BitConverter.GetBytes(CShort(2350)).CopyTo(bytes, 0)
        BitConverter.GetBytes(CShort(10000)).CopyTo(bytes, 18)
        BitConverter.GetBytes(CShort(1830)).CopyTo(bytes, 34)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(127).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(127, 36, 1)
        ' The PP_Sensor word supplies the English text Sensor placed before each sensor number.
        Dim word As New ControllerLanguage(Lang.ENGLISH)
        word.KeyLanguagesStr.AddRange({"PP_Sensor", "Sensor", ""})
        prefs.LangCollection.Add(word, "PP_Sensor")
        Dim dg_table As datagridTable = OpenTable(New Controller_403_Tables.HK_TemperatureSensors(), prefs)

        ' 2350 reads 23.5, 1830 reads 18.3 and 10000 shows as - - -; sensors 1 and 10 share row 1
        ' in columns 0 and 1, and sensor 18 sits in row 9, column 1.
        Assert.Equal({"Sensor 1: 23.5", "Sensor 10: - - -", "Sensor 18: 18.3"}, {dg_table(1, 0).ToString, dg_table(1, 1).ToString, dg_table(9, 1).ToString})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In m_listForms
            form.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            ' An IOException while deleting the folder is swallowed so teardown still completes.
            Directory.Delete(m_strFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
