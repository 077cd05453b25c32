Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports Ralsator
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 2.23 flock tables (growth day and flock, bird inventory), the history index tables, the
''' feeders and drinkers set points and the sexed bird scale setting, read from and sent to the
''' controller stand-in as cControl2_23 joins them.
''' </summary>
Public Class RalsatorFlockTests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const GROWTH_DAY As Integer = 11
    Private Const BIRD_INVENTORY As Integer = 12
    Private Const FLOCK_NUMBER As Integer = 13
    Private Const ALARM_HISTORY As Integer = 87
    Private Const NEW_FLOCK As Integer = 94
    Private Const BIRD_INVENTORY_ADD As Integer = 117
    Private Const FEEDERS_AND_DRINKERS As Integer = 138
    Private Const REFERENCE_WEIGHT As Integer = 79
    Private Const BIRD_SCALE_SETTING As Integer = 134
    Private Const SCALE_TIMES As Integer = 135
    Private Const BIRD_CURVE As Integer = 44
    Private Const SCALE_GENERAL_SETTING As Integer = 132
    Private Const TIME_OF_DAY As Integer = 93
    Private Const ALARM_SETTING As Integer = 59
    Private Const ALARM_SET_POINTS As Integer = 114
    Private Const LAST_100_WEIGHTS As Integer = 98
    Private Const WEIGHT_POINTER As Integer = 99
    Private Const RELAY_LAYOUT As Integer = 50

    ' Command, size, version of each table the stand-in holds.
    Private ReadOnly m_arrTables As Integer(,) = {
        {GROWTH_DAY, 2, 1}, {BIRD_INVENTORY, 36, 1}, {FLOCK_NUMBER, 4, 1}, {ALARM_HISTORY, 2, 1},
        {NEW_FLOCK, 1, 5}, {BIRD_INVENTORY_ADD, 36, 1}, {FEEDERS_AND_DRINKERS, 6, 7},
        {REFERENCE_WEIGHT, 8, 1}, {BIRD_SCALE_SETTING, 4, 5}, {SCALE_TIMES, 4, 5},
        {BIRD_CURVE, 780, 1}, {SCALE_GENERAL_SETTING, 5, 5}, {TIME_OF_DAY, 2, 1},
        {ALARM_SETTING, 70, 6}, {ALARM_SET_POINTS, 1, 2}, {LAST_100_WEIGHTS, 800, 1}, {WEIGHT_POINTER, 16, 1},
        {RELAY_LAYOUT, 162, 7}}

    ''' <summary>
    ''' A GUID makes the folder unique to each test instance.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "ralsator_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    ''' <summary>
    ''' Forms opened by ShowGrid. ClosingMessages never closes these, and Dispose disposes them.
    ''' </summary>
    Private ReadOnly m_listForms As New List(Of Form)

    ''' <summary>
    ''' Each table in the array is added by command and size only. Tests that depend on contents put
    ''' their bytes in with SetBytes before reading.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        Dim controller As XElement = <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false"/>
        For i As Integer = 0 To m_arrTables.GetLength(0) - 1
            controller.Add(<Table Command=<%= m_arrTables(i, 0) %> Size=<%= m_arrTables(i, 1) %>/>)
        Next
        m_objStandIn = New ControllerStandIn.StandIn(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' The words come in key and text pairs, each stored under its key. An odd count would index
    ''' past the array's end at words(i + 1).
    ''' </summary>
    Private Function Preferences(ParamArray words As String()) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.ControllerID = CONTROLLER_ID
        Dim collection As New LanguageCollection(Lang.ENGLISH)
        For i As Integer = 0 To words.Length - 1 Step 2
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({words(i), words(i + 1), ""})
            collection.Add(word, words(i))
        Next
        prefs.LangCollection = collection
        prefs.TemperatureUnit = TempUnits.Celsius
        prefs.WeightUnit = WeightUnits.LB
        ' Relay codes are shown as "relay " and the code, so a function code of 1 shows as "relay
        ' 1".
        prefs.SetRelayLanguageGetStringFunction = Function(code) "relay " & code
        Dim commands As XElement = <Commands/>
        For i As Integer = 0 To m_arrTables.GetLength(0) - 1
            ' The tables look up their size and version under Command_ and the command number, so
            ' each table here takes the layout given by the array's third column.
            commands.Add(New XElement("Command_" & m_arrTables(i, 0), <Size><%= m_arrTables(i, 1) %></Size>, <Version><%= m_arrTables(i, 2) %></Version>))
        Next
        prefs.m_objControllerCommandsSet = commands
        ' Gives the relay layout 81 entries, all 0.
        prefs.RelaysLayout = Enumerable.Repeat(Of Object)(0, 81).ToArray()
        Return prefs
    End Function

    Private Function Bytes(command As Integer) As Byte()
        Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    Private Sub SetBytes(command As Integer, data As Byte())
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes = data
    End Sub

    ''' <summary>
    ''' Reads the table and its related tables from the stand-in and fills its grid, as the
    ''' program opens a table.
    ''' </summary>
    Private Function OpenTable(table As cTable, prefs As TablesPreferencesInitiator, ParamArray related_tables As Object()) As datagridTable
        ' Related runs first, as an argument, so the related tables are initialized before the
        ' table keeps them. ReadRelatedTables must come before ReadData because the table's layout
        ' depends on their values: the alarm set point decides the row count and the general
        ' setting decides which curve is shown.
        table.InitializeTable(prefs, Related(prefs, related_tables))
        Assert.True(table.ReadRelatedTables())
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        ' FromBufferToTable moves the bytes just read into the table's fields; the grid steps
        ' below read from those fields.
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    ''' <summary>
    ''' The related tables, each initialized with the preferences, as cController.InitiateRelatedTable does.
    ''' </summary>
    Private Function Related(prefs As TablesPreferencesInitiator, ParamArray tables As Object()) As List(Of Object)
        ' Every object must be a cTable, or the loop's cast throws. The returned list holds the
        ' same objects, now initialized.
        For Each table As cTable In tables
            table.InitializeTable(prefs)
        Next
        Return New List(Of Object)(tables)
    End Function

    ''' <summary>
    ''' The grid is put on a shown form so it is created and bound the way the program shows it. The
    ''' form is recorded so the message closer leaves it open.
    ''' </summary>
    Private Function ShowGrid(dg_table As datagridTable) As datagridDisplay
        Dim form As New Form
        Dim grid As New DataGridView
        Dim caption As New Label
        form.Controls.Add(grid)
        form.Controls.Add(caption)
        form.Show()
        m_listForms.Add(form)
        ' Without this the DataGridView adds an empty new row after the data rows.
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
        ClosingMessages(Sub() table.ValueValidation(row, col, dg_table))
    End Sub

    ''' <summary>
    ''' Runs the action, closing any message it shows (as the user would).
    ''' </summary>
    Private Sub ClosingMessages(action As Action)
        ' The timer checks every 200 ms, closes every modal form the test did not open, and keeps
        ' doing so until the Finally block. All messages the action raises are closed, and the
        ' timer never outlives the action.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList copies the open forms first, because closing a form
                                    ' while enumerating OpenForms would change the collection.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            action()
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub GrowthDayAndFlockSendTheEditedDayAndFlockNumber()
        ' GrowthDay reads its day from this two-byte table and, through its related FlockNum, the
        ' flock number from the four-byte table.
        SetBytes(GROWTH_DAY, BitConverter.GetBytes(12S))
        SetBytes(FLOCK_NUMBER, BitConverter.GetBytes(41))
        Dim table As New GrowthDay()
        ' The keys PPE_New_Flock0 to PPE_New_Flock4 give NewFlock its option texts.
        Dim prefs As TablesPreferencesInitiator = Preferences("PPE_New_Flock0", "no", "PPE_New_Flock1", "day 1", "PPE_New_Flock2", "day 0",
                                                              "PPE_New_Flock3", "day -1", "PPE_New_Flock4", "day -2")
        Dim dg_table As datagridTable = OpenTable(table, prefs, New FlockNum, New NewFlock)
        Assert.Equal("12", dg_table(0, 1).ToString)
        Assert.Equal("41", dg_table(1, 1).ToString)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        dg_table(0, 1) = "20"
        dg_table(1, 1) = "42"
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        ' Each edit goes to its own table: the day to GROWTH_DAY as a Short and the flock to
        ' FLOCK_NUMBER as an Integer.
        Assert.Equal(20S, BitConverter.ToInt16(Bytes(GROWTH_DAY), 0))
        Assert.Equal(42, BitConverter.ToInt32(Bytes(FLOCK_NUMBER), 0))
        Dim variables As New List(Of Object)
        ' The first variable UpdateVariables gives back is the growth day just sent.
        table.UpdateVariables(variables)
        Assert.Equal(20S, CShort(variables(0)))
    End Sub

    <Fact>
    Public Sub BirdInventoryShowsTheTotalsAndSendsTheAdditionsByTheAddCommand()
        Dim data As New List(Of Byte)
        ' Six Shorts (12 bytes) followed by six Integers (24 bytes) fill the 36-byte inventory
        ' table.
        For Each count As Short In {5S, 7S, 12S, 1S, 2S, 3S}
            data.AddRange(BitConverter.GetBytes(count))
        Next
        For Each count As Integer In {0, 0, 0, 1000, 900, 1900}
            data.AddRange(BitConverter.GetBytes(count))
        Next
        SetBytes(BIRD_INVENTORY, data.ToArray())
        ' Edits are sent as additions to command 117. A cEmptyTable carrying only that command is
        ' passed as the related table for BirdInventory to send through.
        Dim add As New cEmptyTable()
        add.TableCmd = BIRD_INVENTORY_ADD
        Dim table As New BirdInventory()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(), add)
        Assert.Equal("5", dg_table(5, 1).ToString)
        Assert.Equal("994", dg_table(8, 1).ToString)

        dg_table(0, 1) = "3"
        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = Bytes(BIRD_INVENTORY_ADD)
        Assert.Equal(3S, BitConverter.ToInt16(sent, 0))
        ' The added count of 3 sits in the first Short, and the Integer at offset 24, the fourth
        ' Integer, carries 1000, the value read from the totals.
        Assert.Equal(1000, BitConverter.ToInt32(sent, 24))
        ' The totals themselves stay as the controller keeps them.
        Assert.Equal(data.ToArray(), Bytes(BIRD_INVENTORY))
    End Sub

    <Fact>
    Public Sub HistoryIndexesAreTheAlarmHistorysFirstShortAndTheGrowthDay()
        SetBytes(ALARM_HISTORY, BitConverter.GetBytes(37S))
        SetBytes(GROWTH_DAY, BitConverter.GetBytes(21S))
        Dim prefs As TablesPreferencesInitiator = Preferences()
        Dim alarms As New HistoryAlarmIndex()
        alarms.InitializeTable(prefs)
        Assert.True(alarms.ReadData(CONTROLLER_ID, 0US))
        ' Read fills CurrentControllerTableIndex: the alarm index from the first Short of its
        ' table (37), the day index from the growth day (21).
        alarms.CopyData(DataDirection.Read)
        Assert.Equal(37UI, alarms.CurrentControllerTableIndex)

        Dim days As New DayHistoryTablesIndex()
        days.InitializeTable(prefs)
        Assert.True(days.ReadData(CONTROLLER_ID, 0US))
        days.CopyData(DataDirection.Read)
        Assert.Equal(21UI, days.CurrentControllerTableIndex)
    End Sub

    <Fact>
    Public Sub FeedersAndDrinkersSetPointsReadEachFieldInTurnAndKeepAByte()
        SetBytes(FEEDERS_AND_DRINKERS, New Byte() {1, 2, 3, 4, 44, 1})
        Dim table As New Sys_FeedersAndDrinkers()
        Dim dg_table As datagridTable = OpenTable(table, Preferences())
        ' Bytes 4 and 5 are 44 and 1, read low byte first as 44 + 256 = 300 minutes, shown as
        ' 05:00.
        Assert.Equal("05:00", dg_table(0, 1).ToString)
        ' Rows 2, 3, 5 and 7 show bytes 0, 1, 3 and 2, so each field is read at its own offset and
        ' not in row order.
        Assert.Equal("1", dg_table(2, 1).ToString)
        Assert.Equal("2", dg_table(3, 1).ToString)
        Assert.Equal("4", dg_table(5, 1).ToString)
        Assert.Equal("3", dg_table(7, 1).ToString)

        dg_table(3, 1) = "256"
        ' 256 does not fit the field's byte, so validation puts back 2, the last value accepted.
        Validate(table, 3, 1, dg_table)
        Assert.Equal("2", dg_table(3, 1).ToString)
    End Sub

    <Fact>
    Public Sub SexedBirdScaleSettingSendsTheEditedTimesAndReferenceWeights()
        SetBytes(BIRD_SCALE_SETTING, New Byte() {0, 10, 20, 0})
        Dim times As New List(Of Byte)
        ' 360 and 1080 minutes, the two scale times, read back as 06:00 and 18:00.
        times.AddRange(BitConverter.GetBytes(CShort(360)))
        times.AddRange(BitConverter.GetBytes(CShort(1080)))
        SetBytes(SCALE_TIMES, times.ToArray())
        Dim prefs As TablesPreferencesInitiator = Preferences()
        prefs.WeightUnit = WeightUnits.KG
        Dim table As New BirdScaleSetting_SEXED()
        Dim dg_table As datagridTable = OpenTable(table, prefs, New ReferenceWeight, New ScaleTimes)
        Assert.Equal("06:00", dg_table(0, 1).ToString)

        ' Row 1 is the second time and row 4 a reference weight, so one UpdateStruct writes to
        ' both related tables.
        dg_table(1, 1) = "19:30"
        dg_table(4, 1) = "1.5"
        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        ' 19:30 is 19 * 60 + 30 = 1170 minutes, stored as the second Short at offset 2.
        Assert.Equal(CShort(1170), BitConverter.ToInt16(Bytes(SCALE_TIMES), 2))
        Assert.NotEqual(0.0F, BitConverter.ToSingle(Bytes(REFERENCE_WEIGHT), 0))
    End Sub

    <Fact>
    Public Sub BirdCurveShowsAndSendsTheCurveTheGeneralSettingSelects()
        ' Curve 1 is selected; the curve's records are 30 days, then 30 weights for each of the
        ' three curves' two columns, so curve 1's first column starts at 60 + 2 * 120.
        SetBytes(SCALE_GENERAL_SETTING, New Byte() {0, 0, 0, 0, 1})
        Dim curve(779) As Byte
        ' The first Shorts of the 780 bytes are the curve's day records.
        BitConverter.GetBytes(1S).CopyTo(curve, 0)
        BitConverter.GetBytes(7S).CopyTo(curve, 2)
        BitConverter.GetBytes(0.5F).CopyTo(curve, 60)
        ' Offset 300 is 60 + 2 * 120, curve 1's first weight. The next weight is at 304, so each
        ' grid row is one four-byte Single.
        BitConverter.GetBytes(1.25F).CopyTo(curve, 300)
        BitConverter.GetBytes(1.75F).CopyTo(curve, 304)
        SetBytes(BIRD_CURVE, curve)
        Dim prefs As TablesPreferencesInitiator = Preferences()
        prefs.WeightUnit = WeightUnits.KG
        Dim table As New BirdCurve()
        ' The lower grid the program shows below the curve (the host hands the method in).
        Dim lower_grid As GridProperties = Nothing
        ' The table calls this method with the lower grid's properties while it is opened, and the
        ' test keeps them to check it was called.
        table.UpdateLowerGridMethod = Sub(grid) lower_grid = grid
        Dim dg_table As datagridTable = OpenTable(table, prefs, New ReferenceWeight, New GlobalSetting, New Time)
        ' Byte 4 of the general setting is 1, so row 0 shows curve 1's first weight, 1.25, and not
        ' curve 0's 0.5.
        Assert.Equal(1.25, CDbl(dg_table(0, 1)), 3)
        Assert.NotNull(lower_grid)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        dg_table(1, 1) = "2"
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = Bytes(BIRD_CURVE)
        ' The edited row 1 replaces 1.75 at offset 304 with 2.
        Assert.Equal(2.0F, BitConverter.ToSingle(sent, 304), 3)
        ' Curve 0 is sent as it was read.
        Assert.Equal(0.5F, BitConverter.ToSingle(sent, 60), 3)
    End Sub

    <Fact>
    Public Sub AlarmSettingShowsTheAdvancedRowsByItsSetPointAndKeepsAByte()
        Dim alarms(69) As Byte
        alarms(0) = 4
        SetBytes(ALARM_SETTING, alarms)
        SetBytes(ALARM_SET_POINTS, New Byte() {1})
        Dim advanced As New AlarmSetting()
        ' With set point 1 the advanced layout shows 45 rows. The test also reads the 45 from a
        ' second, freshly opened table.
        Assert.Equal(45, OpenTable(advanced, Preferences(), New Sys_Alarm_Setting).GetDataTable.Rows.Count)

        SetBytes(ALARM_SET_POINTS, New Byte() {0})
        Dim table As New AlarmSetting()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(), New Sys_Alarm_Setting)
        ' With set point 0 the same table has 14 rows.
        Assert.Equal(14, dg_table.GetDataTable.Rows.Count)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        ' Row 1 shows byte 0 of the alarm setting, which the test set to 4.
        Assert.Equal("4", dg_table(1, 1).ToString)

        ' The snooze is a byte: 256 is refused, 9 is sent.
        dg_table(1, 1) = "256"
        Validate(table, 1, 1, dg_table)
        Assert.Equal("4", dg_table(1, 1).ToString)
        dg_table(1, 1) = "9"
        Validate(table, 1, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' 9 fits in a byte and goes back at byte 0, where the 4 was read.
        Assert.Equal(CByte(9), Bytes(ALARM_SETTING)(0))
    End Sub

    <Fact>
    Public Sub Last100WeightsShowsTheWholeBufferWhenTheCounterIsAMultipleOfItsSize()
        ' Scale 1 has weighed 200 times, so all 100 slots are in use and slot 99 is the newest;
        ' scale 2 has weighed 30 times.
        Dim weights(799) As Byte
        For i As Integer = 0 To 99
            ' Scale 1's 100 Shorts fill the first 200 bytes and scale 2's the next 200.
            BitConverter.GetBytes(CShort(1000 + i)).CopyTo(weights, i * 2)
            BitConverter.GetBytes(CShort(2000 + i)).CopyTo(weights, 200 + i * 2)
        Next
        SetBytes(LAST_100_WEIGHTS, weights)
        ' Four counters of four bytes each fill the 16-byte pointer table: 200 for scale 1, 30 for
        ' scale 2.
        SetBytes(WEIGHT_POINTER, {200, 30, 0, 0}.SelectMany(Function(count) BitConverter.GetBytes(count)).ToArray())
        Dim prefs As TablesPreferencesInitiator = Preferences()
        prefs.WeightUnit = WeightUnits.KG
        Dim dg_table As datagridTable = Nothing
        ' Opening can show a message, so it runs inside ClosingMessages and sets dg_table from the
        ' lambda.
        ClosingMessages(Sub() dg_table = OpenTable(New Last100Weights, prefs, New GlobalSetting, New WeightPointer))
        Assert.Equal(100, dg_table.GetDataTable.Rows.Count)
        ' 200 is a multiple of 100, so all slots show, newest first: slot 99 holds 1099, shown as
        ' 1.099 kg. Row 99 shows slot 0, 1000 as 1.0.
        Assert.Equal(1.099, CDbl(dg_table(0, 1)), 3)
        Assert.Equal(1.0, CDbl(dg_table(99, 1)), 3)
        ' Scale 2 has weighed 30 times, so its newest weight is slot 29, 2029 shown as 2.029.
        Assert.Equal(2.029, CDbl(dg_table(0, 3)), 3)

        ' Version 9 keeps 512 weights and times a channel; scale 1 has weighed 1024 times.
        Dim samples(8191) As Byte
        For i As Integer = 0 To 511
            ' In version 9 each entry takes four bytes, and the two-byte weight leads. 512 entries
            ' fill 2048 bytes per scale, so scale 2 starts at 2048.
            BitConverter.GetBytes(CUShort(1000 + i)).CopyTo(samples, i * 4)
            BitConverter.GetBytes(CUShort(2000 + i)).CopyTo(samples, 2048 + i * 4)
        Next
        SetBytes(LAST_100_WEIGHTS, samples)
        SetBytes(WEIGHT_POINTER, {1024, 20, 0, 0}.SelectMany(Function(count) BitConverter.GetBytes(count)).ToArray())
        prefs = Preferences()
        prefs.WeightUnit = WeightUnits.KG
        ' The Command_ element's size and version are changed before opening, so the table takes
        ' the 8192-byte version-9 layout.
        Dim command As XElement = prefs.m_objControllerCommandsSet.Element("Command_" & LAST_100_WEIGHTS)
        command.<Size>.Value = "8192"
        command.<Version>.Value = "9"
        ClosingMessages(Sub() dg_table = OpenTable(New Last100Weights, prefs, New GlobalSetting, New WeightPointer))
        Assert.Equal(512, dg_table.GetDataTable.Rows.Count)
        ' 1024 is a multiple of 512, so the whole buffer shows: row 0 is entry 511, 1511 as 1.511,
        ' and row 511 is 1000. The weights have moved to column 2.
        Assert.Equal(1.511, CDbl(dg_table(0, 2)), 3)
        Assert.Equal(1.0, CDbl(dg_table(511, 2)), 3)
        ' Scale 2's counter of 20 makes entry 19, 2019, its newest, now in column 5.
        Assert.Equal(2.019, CDbl(dg_table(0, 5)), 3)
    End Sub

    ''' <summary>
    ''' Relay Layout of a 2.23 before 3.01 (layout 7: a byte function and a byte mode a relay) sent
    ''' back: the grid shows the functions by name, and the controller gets their codes.
    ''' </summary>
    <Fact>
    Public Sub RelayLayoutVersion7SendsTheFunctionsItShowsByName()
        Dim layout(161) As Byte
        layout(2) = 1
        layout(4) = 41
        ' Byte 2 is the first relay's function code, 1, shown by the language function as "relay
        ' 1". Byte 4 is set to 41.
        SetBytes(RELAY_LAYOUT, layout)
        Dim table As New RelayLayout
        Dim dg_table As datagridTable = OpenTable(table, Preferences())
        Assert.Equal("relay 1", dg_table(0, 1).ToString)

        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' The functions are sent as their codes again: bytes 2 and 4 come back as 1 and 41, and
        ' byte 0 is expected to hold 10.
        Assert.Equal(New Byte() {10, 1, 41}, {Bytes(RELAY_LAYOUT)(0), Bytes(RELAY_LAYOUT)(2), Bytes(RELAY_LAYOUT)(4)})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The test forms go first, before the connection they showed is closed.
        For Each shown As Form In m_listForms
            shown.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        ' A failed folder delete is ignored so cleanup never fails a test.
        Try
            Directory.Delete(m_strFolder, True)
        Catch
        End Try
    End Sub
End Class
