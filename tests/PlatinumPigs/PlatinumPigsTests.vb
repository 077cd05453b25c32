' Exercises PlatinumPigs tables against a ControllerStandIn holding controller 7, from the
' controller's bytes to a grid and back. xUnit builds a fresh instance per test, so each test gets
' its own StandIn, connection and temp folder from the constructor, and Dispose tears them down. A
' test seeds a table's bytes with SetBytes, opens the table through OpenTable with preferences
' from Preferences, and edits the datagridTable or the shown grid. It then sends the table with
' Send and reads the controller's bytes back with Bytes. Commands, sizes and versions all come
' from m_arrTables, which feeds both the StandIn's tables and the command set in the preferences,
' so the two agree.
Imports System.IO
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The Platinum pig controller's tables, read from and sent to the controller stand-in as
''' cControl_PlatinumPigs joins them (each with the related tables it hands in).
''' </summary>
Public Class PlatinumPigsTests
    Implements IDisposable

    ''' <summary>
    ''' This has to match the ID given to the controller in the constructor, because Bytes, SetBytes
    ''' and every read and send address the controller by it.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 7
    Private Const GROWTH_DAY As Integer = 11
    Private Const ANIMAL_INVENTORY As Integer = 12
    Private Const FLOCK_NUMBER As Integer = 13
    Private Const SETUP As Integer = 49
    Private Const SCALE_LAYOUT As Integer = 56
    Private Const ALARM_SETTING As Integer = 59
    Private Const NEW_FLOCK As Integer = 94
    Private Const ALARM_SET_POINTS As Integer = 114
    Private Const ANIMAL_INVENTORY_ADD As Integer = 117
    Private Const WATER_AND_FEED As Integer = 135
    Private Const VARIABLE_HEATERS As Integer = 166
    ''' <summary>
    ''' This serves both as the alarm table's size in m_arrTables and as the length of the buffers
    ''' the alarm tests seed, so the two stay in step.
    ''' </summary>
    Private Const ALARM_SETTING_SIZE As Integer = 80  ' two silos

    ' Command, size, version of each table the stand-in holds.
    Private ReadOnly m_arrTables As Integer(,) = {
        {GROWTH_DAY, 2, 1}, {FLOCK_NUMBER, 4, 1}, {NEW_FLOCK, 1, 5}, {SETUP, 12, 1}, {SCALE_LAYOUT, 4, 1},
        {ALARM_SETTING, ALARM_SETTING_SIZE, 9}, {ALARM_SET_POINTS, 1, 2}, {WATER_AND_FEED, 19, 1},
        {VARIABLE_HEATERS, 8, 1}, {ANIMAL_INVENTORY, 36, 1}, {ANIMAL_INVENTORY_ADD, 36, 1}}

    ''' <summary>
    ''' A folder per test instance, handed to the connection and deleted in Dispose.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "pigs_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One events manager is shared by the connection and by every table's preferences.
    ''' </summary>
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    ''' <summary>
    ''' Holds the forms the test itself shows. CloseMessagesDuring leaves them open and Dispose
    ''' disposes them.
    ''' </summary>
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Builds the controller's attributes, then adds one Table element per row of m_arrTables,
        ' so the StandIn holds a buffer of the listed size for each command.
        Dim controller As XElement = <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false"/>
        For i As Integer = 0 To m_arrTables.GetLength(0) - 1
            controller.Add(<Table Command=<%= m_arrTables(i, 0) %> Size=<%= m_arrTables(i, 1) %>/>)
        Next
        m_objStandIn = New ControllerStandIn.StandIn(<ControllerStandIn Address="127.0.0.1" Port="0"><%= controller %></ControllerStandIn>)
        ' The StandIn is started before ConnectedToStandIn is given it, so the connection is made
        ' to a running controller.
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Words come in key-then-text pairs, and an odd count makes words(i + 1) throw. For example,
    ''' Preferences("PP_Flock_Combo0", "no") makes the key PP_Flock_Combo0 show as "no" in a grid.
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
        prefs.WeightUnit = WeightUnits.KG
        prefs.SetRelayLanguageGetStringFunction = Function(code) "relay " & code
        ' Each row of m_arrTables becomes a Command_n element with its size and version. For
        ' example, command 59 gets Size 80 and Version 9, the version the alarm setting layout
        ' depends on.
        Dim commands As XElement = <Commands/>
        For i As Integer = 0 To m_arrTables.GetLength(0) - 1
            commands.Add(New XElement("Command_" & m_arrTables(i, 0), <Size><%= m_arrTables(i, 1) %></Size>, <Version><%= m_arrTables(i, 2) %></Version>))
        Next
        prefs.m_objControllerCommandsSet = commands
        Return prefs
    End Function

    Private Function Bytes(command As Integer) As Byte()
        ' Reads the live buffer the StandIn holds, so after a send it shows what the table
        ' transmitted.
        Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    Private Sub SetBytes(command As Integer, data As Byte())
        ' Seeds a buffer before a table is opened. Each test here seeds exactly the size declared
        ' for that command in m_arrTables.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes = data
    End Sub

    ''' <summary>
    ''' Reads the table and its related tables from the stand-in and fills its grid, as the
    ''' program opens a table.
    ''' </summary>
    Private Function OpenTable(table As cTable, prefs As TablesPreferencesInitiator, ParamArray related_tables As Object()) As datagridTable
        ' Related tables are initialized first and then handed to the table as a list, so
        ' ReadRelatedTables can read them before the table reads its own data.
        For Each related_table As cTable In related_tables
            related_table.InitializeTable(prefs)
        Next
        table.InitializeTable(prefs, New List(Of Object)(related_tables))
        Assert.True(table.ReadRelatedTables())
        ' Reads controller 7 at address 0 into the table's buffer; CopyData then moves those bytes
        ' into the table's fields.
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        ' Row and column counts are set before the grid's rows and columns are added, and values
        ' are converted only into a grid that already has them.
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    Private Function ShowGrid(dg_table As datagridTable) As datagridDisplay
        ' The grid is hosted on a form that is shown and recorded, so the message closer spares it
        ' and Dispose frees it.
        Dim form As New Form
        Dim grid As New DataGridView
        form.Controls.Add(grid)
        form.Show()
        m_listForms.Add(form)
        ' Without the new-row line, the grid has exactly as many rows as the data table it shows.
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        Dim dgFormat As New datagridFormat
        dgFormat.Initialize(dg_table.GetDataTable)
        Return New datagridDisplay(grid, New Label, dgFormat)
    End Function

    ''' <summary>
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, col As Integer, dg_table As datagridTable)
        ' ValueValidation works on the datagridTable, so a refused value shows as the old one in
        ' dg_table afterwards, as the growth day test checks.
        CloseMessagesDuring(Sub() table.ValueValidation(row, col, dg_table))
    End Sub

    ''' <summary>
    ''' Runs the work, closing any message box it shows (as the user would).
    ''' </summary>
    Private Sub CloseMessagesDuring(work As Action)
        ' A Windows Forms timer ticks on this thread's message loop, and a modal dialog runs its
        ' own loop, so the tick still fires while the work is blocked inside it. Every 200 ms it
        ' closes modal forms the test did not show itself.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList takes a snapshot, because closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            work()
        Finally
            ' The timer is stopped and disposed even when the work throws, so no tick can close a
            ' form after the work ends.
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    Private Sub Send(table As cTable, dg_table As datagridTable, dg_display As datagridDisplay)
        ' Grid values go into the table's structure, then into bytes, then out to controller 7 at
        ' address 0; each step depends on the one before it.
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
    End Sub

    <Fact>
    Public Sub SetupShowsTheUnitsAndSendsTheChosenOnesBack()
        ' Vent mode, language, temperature, pressure, zones, min vent, natural, tunnel, history,
        ' length, capacity, weight.
        SetBytes(SETUP, New Byte() {1, 0, 1, 3, 2, 1, 0, 1, 4, 1, 0, 1})
        Dim table As New PlatinumPigs.SetupPig()
        ' Each choice its own label, as the language file gives them.
        Dim words As New List(Of String)
        ' Seven keys get 13 labels each; for example, PP_Temp_Unit1 is shown as "PP_Temp_Unit 1".
        ' A shown label therefore names the byte value behind it for any value from 0 to 12.
        For Each key As String In {"PP_Temp_Unit", "PP_Capacity_Unit", "PP_Length_Unit", "PP_Weight_Unit", "PP_Yes_No", "PP_Pressure_Unit", "PP_Install_Setup_His_Res"}
            For i As Integer = 0 To 12
                words.AddRange({key & i, key & " " & i})
            Next
        Next
        Dim dg_table As datagridTable = OpenTable(table, Preferences(words.ToArray()))
        ' The seeded temperature 1, pressure 3 and history 4 come back as their labels, and the
        ' temperature and pressure also set the table's unit properties.
        Assert.Equal("PP_Temp_Unit 1", dg_table(1, 1).ToString)
        Assert.Equal("PP_Pressure_Unit 3", dg_table(2, 1).ToString)
        Assert.Equal("PP_Install_Setup_His_Res 4", dg_table(9, 1).ToString)
        Assert.Equal(TempUnits.Fahrenheit, table.TempUnitSetup)
        Assert.Equal(PressureUnits.mmHg, table.PressUnitSetup)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        ' The edit goes through the display as a choice of entry 0, and after Send the third byte
        ' changes from 1 to 0.
        dg_display(1, 1) = 0
        Send(table, dg_table, dg_display)
        ' Temperature is the third byte; vent mode and language are sent back as read.
        Assert.Equal(New Byte() {1, 0, 0, 3, 2, 1, 0, 1, 4, 1, 0, 1}, Bytes(SETUP))
        Dim variables As New List(Of Object)
        table.UpdateVariables(variables)
        Assert.Equal(New Object() {CByte(0), CByte(1), CByte(3), CByte(0), CByte(1), CByte(2), CByte(1), CByte(0), CByte(1)}, variables.ToArray())
    End Sub

    ''' <summary>
    ''' The alarm setting from version 9: the Int16 alarm delay follows the 14 byte fields; the
    ''' advanced mode (the alarm set point) adds the feed, silo, auxiliary and circuit rows.
    ''' </summary>
    <Fact>
    Public Sub AlarmSettingShowsTheAdvancedRowsByItsSetPointAndSendsTheDelay()
        ' An 80-byte zero buffer with the Int16 alarm delay 25 at offset 14. On a little-endian
        ' machine, BitConverter's byte order matches the controller's BigEndian="false".
        Dim alarms(ALARM_SETTING_SIZE - 1) As Byte
        BitConverter.GetBytes(25S).CopyTo(alarms, 14)
        SetBytes(ALARM_SETTING, alarms)
        ' With a set point of 1 the same table shows 30 rows, against 17 with 0, so advanced mode
        ' adds 13 rows.
        SetBytes(ALARM_SET_POINTS, New Byte() {1})
        Dim advanced As New PlatinumPigs.AlarmSetting() With {.NumberOfSilos = 2}
        ' Sys_Alarm_Setting is handed in as the related table that the alarm setting joins.
        Assert.Equal(30, OpenTable(advanced, Preferences(), New Ralsator.Sys_Alarm_Setting).GetDataTable.Rows.Count)

        SetBytes(ALARM_SET_POINTS, New Byte() {0})
        Dim table As New PlatinumPigs.AlarmSetting() With {.NumberOfSilos = 2}
        Dim dg_table As datagridTable = OpenTable(table, Preferences(), New Ralsator.Sys_Alarm_Setting)
        Assert.Equal(17, dg_table.GetDataTable.Rows.Count)
        Assert.Equal("25", dg_table(0, 1).ToString)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        ' Edited in dg_table directly; Send carries the 40 to offset 14, where the 25 was.
        dg_table(0, 1) = "40"
        Send(table, dg_table, dg_display)
        Assert.Equal(40S, BitConverter.ToInt16(Bytes(ALARM_SETTING), 14))
    End Sub

    ''' <summary>
    ''' An auger empty delay above 32767 (the fields are unsigned) goes back as read, and the
    ''' record is not held back.
    ''' </summary>
    <Fact>
    Public Sub AlarmSettingSendsAnAugerEmptyDelayAbove32767()
        ' 40000 sits at offset 44 as an unsigned 16-bit value. Read as an Int16 it would be 40000
        ' − 65536 = −25536.
        Dim alarms(ALARM_SETTING_SIZE - 1) As Byte
        BitConverter.GetBytes(40000US).CopyTo(alarms, 44)
        SetBytes(ALARM_SETTING, alarms)
        SetBytes(ALARM_SET_POINTS, New Byte() {0})
        Dim table As New PlatinumPigs.AlarmSetting() With {.NumberOfSilos = 2}
        Dim dg_table As datagridTable = OpenTable(table, Preferences(), New Ralsator.Sys_Alarm_Setting)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        ' The overload with abort lets the test see whether UpdateStruct held the record back.
        ' Send does not expose that flag, so the byte copy and transmit follow by hand.
        Dim abort As Boolean = False
        CloseMessagesDuring(Sub() table.UpdateStruct(dg_table, dg_display, abort))
        Assert.False(abort)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(40000US, BitConverter.ToUInt16(Bytes(ALARM_SETTING), 44))
    End Sub

    <Fact>
    Public Sub GrowthDayAndGroupSendTheEditedDayAndGroupNumber()
        ' Growth day is seeded as Int16 12 and the group number as Int32 41, filling their tables'
        ' declared 2 and 4 bytes.
        SetBytes(GROWTH_DAY, BitConverter.GetBytes(12S))
        SetBytes(FLOCK_NUMBER, BitConverter.GetBytes(41))
        Dim table As New PlatinumPigs.GrowthDay()
        Dim prefs As TablesPreferencesInitiator = Preferences("PP_Flock_Combo0", "no", "PP_Flock_Combo1", "day 1", "PP_Flock_Combo2", "day 0",
                                                              "PP_Flock_Combo3", "day -1", "PP_Flock_Combo4", "day -2")
        ' FlockNum and NewFlock are the related tables. The new flock buffer is not seeded, and
        ' its value shows as the label for PP_Flock_Combo0.
        Dim dg_table As datagridTable = OpenTable(table, prefs, New Ralsator.FlockNum, New Ralsator.NewFlock)
        Assert.Equal("12", dg_table(0, 1).ToString)
        Assert.Equal("41", dg_table(1, 1).ToString)
        Assert.Equal("no", dg_table(2, 1).ToString)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        ' Validation refuses 1000 and the cell goes back to 12; 20 then passes and is what Send
        ' writes.
        dg_table(0, 1) = "1000"
        Validate(table, 0, 1, dg_table)
        Assert.Equal("12", dg_table(0, 1).ToString)
        dg_table(0, 1) = "20"
        Validate(table, 0, 1, dg_table)
        ' The group number is edited without validation and still reaches the flock number table
        ' as 42.
        dg_table(1, 1) = "42"
        Send(table, dg_table, dg_display)

        Assert.Equal(20S, BitConverter.ToInt16(Bytes(GROWTH_DAY), 0))
        Assert.Equal(42, BitConverter.ToInt32(Bytes(FLOCK_NUMBER), 0))
        Dim variables As New List(Of Object)
        table.UpdateVariables(variables)
        ' The first variable is the growth day that was sent.
        Assert.Equal(20S, CShort(variables(0)))
    End Sub

    <Fact>
    Public Sub AnimalInventoryNamesItsRowsForPigsAndSendsTheAdditions()
        ' 36 zero bytes with Int16 5 at offset 0, matching the size given in m_arrTables.
        Dim data(35) As Byte
        BitConverter.GetBytes(5S).CopyTo(data, 0)
        SetBytes(ANIMAL_INVENTORY, data)
        ' A cEmptyTable on command 117 serves as the additions table; it is the related table the
        ' edits are sent to.
        Dim add As New cEmptyTable()
        add.TableCmd = ANIMAL_INVENTORY_ADD
        Dim table As New PlatinumPigs.BirdInventory()
        Dim dg_table As datagridTable = OpenTable(table, Preferences("PP_ANIMAL_INVENTORY0", "dead", "PP_ANIMAL_INVENTORY8", "pigs now"), add)
        Assert.Equal("dead", dg_table(0, 0).ToString)
        Assert.Equal("pigs now", dg_table(8, 0).ToString)
        ' The male total mortality, read from the controller's totals.
        Assert.Equal("5", dg_table(5, 1).ToString)

        ' Row 0 is edited, and Send writes 3 to offset 0 of the additions table, not of the
        ' inventory table read above.
        dg_table(0, 1) = "3"
        Send(table, dg_table, ShowGrid(dg_table))
        Assert.Equal(3S, BitConverter.ToInt16(Bytes(ANIMAL_INVENTORY_ADD), 0))
    End Sub

    <Fact>
    Public Sub ScaleLayoutShowsTheBinsAndSendsTheChosenBin()
        ' Offset 1 holds 4, which shows as "bin 2" and marks a silo as selected; offsets 0, 2 and
        ' 3 are zero.
        SetBytes(SCALE_LAYOUT, New Byte() {0, 4, 0, 0})
        Dim table As New PlatinumPigs.ScaleLayout()
        Dim dg_table As datagridTable = OpenTable(table, Preferences("PP_ScaleLayoutCombo_NONE", "none", "PP_ScaleLayoutCombo_FEED_BIN_1", "bin 1",
                                                                     "PP_ScaleLayoutCombo_FEED_BIN_2", "bin 2", "PP_ScaleLayoutCombo_FEED_BIN_3", "bin 3",
                                                                     "PP_ScaleLayoutCombo_FEED_BIN_4", "bin 4"))
        Assert.Equal("bin 2", dg_table(1, 1).ToString)
        Assert.True(table.SiloSelected)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        ' Choosing entry 4 in row 2 is sent as byte 6 at offset 2, while offset 1 keeps its 4, so
        ' the shown index and the stored value differ.
        dg_display(2, 1) = 4
        Send(table, dg_table, dg_display)
        Assert.Equal(New Byte() {0, 4, 6, 0}, Bytes(SCALE_LAYOUT))
    End Sub

    <Fact>
    Public Sub WaterAndFeedSetPointIsDailyAndKeepsTheWaterTimes()
        ' Three bytes followed by four Singles make the 19 bytes declared for this table.
        Dim data As New List(Of Byte)({2, 3, 1})
        For Each time As Single In {360.0F, 720.0F, 480.0F, 1080.0F}
            data.AddRange(BitConverter.GetBytes(time))
        Next
        SetBytes(WATER_AND_FEED, data.ToArray())
        Dim table As New PlatinumPigs.Sys_WaterAndFeedPig()
        Dim dg_table As datagridTable = OpenTable(table, Preferences("WeekDays_Daily", "daily"))
        ' Shown as daily although the first byte is 2.
        Assert.Equal("daily", dg_table(0, 1).ToString)

        Send(table, dg_table, ShowGrid(dg_table))
        ' After Send only the first byte changes, to 0; the other two bytes and the four times go
        ' back unchanged.
        data(0) = 0
        Assert.Equal(data.ToArray(), Bytes(WATER_AND_FEED))
    End Sub

    ''' <summary>
    ''' The pig system parameters show the 4.06 variable heaters' differences among the
    ''' temperature rows and send an edited one to the variable heaters' table.
    ''' </summary>
    <Fact>
    Public Sub SystemParametersSendTheVariableHeatersDifference()
        ' Two Singles, 1.5 at offset 0 and 3.0 at offset 4, fill the heaters table's 8 bytes.
        Dim heaters As New List(Of Byte)
        heaters.AddRange(BitConverter.GetBytes(1.5F))
        heaters.AddRange(BitConverter.GetBytes(3.0F))
        SetBytes(VARIABLE_HEATERS, heaters.ToArray())
        Dim prefs As TablesPreferencesInitiator = Preferences()
        ' Unlike the other related tables, this one is read from the StandIn, so its seeded
        ' Singles are what the system parameters show.
        Dim heater_table As New Controller_406_Tables.Sys_VariabletHeaters
        heater_table.InitializeTable(prefs)
        Assert.True(heater_table.ReadData(CONTROLLER_ID, 0US))
        heater_table.CopyData(DataDirection.FromBufferToTable)
        Dim table As New PlatinumPigs.SystemParameters()
        Dim related As Object() = {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_Temp_Curve,
            New Controller_403_Tables.Sys_RadiantHeaters, New Controller_403_Tables.Sys_VentilationLevels,
            New Controller_403_Tables.Sys_StirFan, New Controller_406_Tables.Sys_StaticPressure,
            New Controller_403_Tables.Sys_CoolPad, New Controller_403_Tables.Sys_Foggers,
            New Controller_403_Tables.Sys_Humidity, New Controller_403_Tables.Sys_SoftMinMaxLevel,
            New Controller_406_Tables.Sys_VentAndCurtainLevels, New Controller_403_Tables.Sys_EmergencySet,
            New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer,
            New Controller_403_Tables.Sys_CO2, New Controller_403_Tables.Sys_WaterAndFeed,
            New Controller_405_Tables.Sys_STDFoggers, New Controller_405_Tables.Sys_STDVar_Speed,
            heater_table}
        For Each related_table As cTable In related
            ' Every other related table is initialized and then filled from a string of 512 '0'
            ' hex characters instead of being read.
            If related_table IsNot heater_table Then related_table.InitializeTable(prefs) : related_table.ConvertSettingHexStringToByteBuffer(New String("0"c, 512))
        Next
        ' Four silos, with a feed inventory of four zero values to match.
        table.NumberOfSilos = 4
        table.FeedInventory = New List(Of Single)(New Single(3) {})
        ' This table is not opened through OpenTable and its own data is never read; the values
        ' checked below come from its related tables.
        table.InitializeTable(prefs, New List(Of Object)(related))
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        ' Column3 holds the field path, so Select finds the high output difference row, and Single
        ' requires exactly one match.
        Dim row As DataRow = dg_table.GetDataTable.Select("Column3='Sys_VariableHeaters_Struct.High_Output_Temp_Diff'").Single()
        ' 3.0 is the Single at offset 4 of the heaters buffer.
        Assert.Equal(3.0, CDbl(row(1)), 3)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        row(1) = "2.5"
        Send(table, dg_table, dg_display)
        Assert.Equal(2.5F, BitConverter.ToSingle(Bytes(VARIABLE_HEATERS), 4), 3)
        Assert.Equal(1.5F, BitConverter.ToSingle(Bytes(VARIABLE_HEATERS), 0), 3)
    End Sub

    ''' <summary>
    ''' Forms are disposed first, and the connection is closed before its StandIn stops. Errors
    ''' while removing the folder are swallowed, so a file that is still locked cannot fail the
    ''' test.
    ''' </summary>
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
End Class
