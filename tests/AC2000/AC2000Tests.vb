Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The AC2000 tables talk to the controller stand-in through CommunicationManager's MessageAssembly,
''' handed to them in the preferences set as cController hands it.
''' </summary>
Public Class AC2000Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7

    ''' <summary>
    ''' A new folder per test instance, so runs never share the communication layer's files; Dispose
    ''' deletes it.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "ac2000_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Each Table element declares a command number and its byte size, and the tests reach
        ' those bytes by the same command numbers through Bytes.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="17" Size="80"/>
                    <Table Command="24" Size="4"/>
                    <Table Command="29" Size="32"/>
                    <Table Command="32" Size="32"/>
                    <Table Command="45" Size="598"/>
                    <Table Command="46" Size="598"/>
                    <Table Command="50" Size="60"/>
                    <Table Command="60" Size="600"/>
                    <Table Command="68" Size="1196"/>
                    <Table Command="75" Size="6877"/>
                    <Table Command="81" Size="1"/>
                    <Table Command="82" Size="7"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Tests write a command's bytes through this before ReadData and check them through it after
    ''' TransmitData.
    ''' </summary>
    Private Function Bytes(command As Integer) As Byte()
        Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    ''' <summary>
    ''' Builds the settings InitializeTable needs: the shared connection's MessageAssembly, the
    ''' event manager, the controller ID, a table version and a size. The three Ac2_Feed keys go
    ''' into an English collection, each with the key in its first two slots and an empty third.
    ''' </summary>
    Private Function Preferences(version As Integer, size As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.ControllerID = CONTROLLER_ID
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each key As String In {"Ac2_Feed_Col1", "Ac2_Feed_Col2", "Ac2_Feed_Col3"}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({key, key, ""})
            words.Add(word, key)
        Next
        prefs.LangCollection = words
        prefs.Table_Version = version
        prefs.TableSize = size
        Return prefs
    End Function

    ''' <summary>
    ''' Takes a table's structure into a new grid: row and column counts first, then the DataTable's
    ''' rows and columns, and only then the values that go into them.
    ''' </summary>
    Private Shared Function Grid(table As cTable) As datagridTable
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    <Fact>
    Public Sub FeedingTableBytesIntoItsGridAndAnEditBack()
        ' Ten rows of from time, till time (Short) and quantity (Single).
        BitConverter.GetBytes(Utilities.FromTimeToNum("07:30")).CopyTo(Bytes(17), 0)
        ' The till time sits at offset 2 and the quantity Single at 4, so one row is 2+2+4=8 bytes
        ' and ten rows fill the 80 bytes declared for command 17.
        BitConverter.GetBytes(Utilities.FromTimeToNum("08:00")).CopyTo(Bytes(17), 2)
        BitConverter.GetBytes(12.5F).CopyTo(Bytes(17), 4)
        Dim table As New AC2000_Broiler.ControlFeeding()
        table.InitializeTable(Preferences(1, 80))
        ' Reads command 17 into the table's buffer; CopyData then moves the buffer into the
        ' structure that Grid lays out.
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table = Grid(table)
        ' Column 1 holds the from time and column 3 the quantity; the stored number for 07:30
        ' comes back as HH:MM text.
        Assert.Equal("07:30", dg_table(0, 1))
        Assert.Equal(12.5, CDbl(dg_table(0, 3)))

        ' A time typed as digits is put in HH:MM form; a quantity that is no number is put back.
        dg_table(0, 1) = "0915"
        ' ValueValidation checks one edited cell and rewrites it in place in dg_table, here
        ' turning 0915 into 09:15.
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal("09:15", dg_table(0, 1))
        ' An entry that is no number is replaced by the last accepted value, 12.5, not by zero.
        dg_table(0, 3) = "x"
        table.ValueValidation(0, 3, dg_table)
        Assert.Equal(12.5, CDbl(dg_table(0, 3)))
        dg_table(0, 3) = "20"
        table.ValueValidation(0, 3, dg_table)

        ' The quantity is taken from the grid on screen.
        Dim view As New DataGridView()
        ' The quantity reaches the structure through a displayed grid, so a DataGridView is bound
        ' to the same DataTable. A view with no form gets a BindingContext by hand so it can build
        ' its rows, and AllowUserToAddRows is off so it holds only the table's rows.
        view.DataSource = dg_table.GetDataTable
        view.BindingContext = New BindingContext()
        view.AllowUserToAddRows = False
        Dim format As New datagridFormat()
        format.Initialize(dg_table.GetDataTable)
        Dim dg_display As New datagridDisplay(view, New Label(), format)
        ' PrepareGridForDisplay has to succeed before UpdateStruct reads the edited values back
        ' from dg_table and the display.
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(Utilities.FromTimeToNum("09:15"), BitConverter.ToInt16(Bytes(17), 0))
        Assert.Equal(20.0F, BitConverter.ToSingle(Bytes(17), 4))
    End Sub

    <Fact>
    Public Sub MainScreenVersion5ReadsHumidityBytesAndSensorHundredths()
        Bytes(50)(6) = 65                                                   ' inside humidity, one byte
        BitConverter.GetBytes(12S).CopyTo(Bytes(50), 9)                    ' growth day
        BitConverter.GetBytes(2347S).CopyTo(Bytes(50), 41)                 ' sensor 1
        BitConverter.GetBytes(CShort(25500)).CopyTo(Bytes(50), 43)         ' sensor 2: none
        Dim table As New AC2000_Broiler.MainScreen()
        ' Ver_5 picks the version 5 layout that the cast to MainScreen_Version5 below relies on;
        ' 60 is the size declared for command 50.
        table.InitializeTable(Preferences(TableVersion.Ver_5, 60))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)

        Dim screen = CType(table.l, AC2000_Broiler.MainScreen.MainScreen_Version5)
        Assert.Equal(65S, screen.humidity)
        Assert.Equal(12S, screen.growth_day)
        ' Sensor 1's 2347 hundredths, 23.47, is shown rounded to one decimal as 23.5.
        Assert.Equal(23.5, CDbl(screen.TemperatureSensor_1))
        Assert.Equal("- - -", screen.TemperatureSensor_2)
        ' The table carries no relay outputs, so each one reads off.
        Assert.Equal(RelayStatus.OFF, table(27, 0))
    End Sub

    <Fact>
    Public Sub MaleFemaleCurveShowsAndSendsItsThousandths()
        ' Day 1 of the female (29) and male (32) curves: 1.250 and 1.500, held as thousandths.
        BitConverter.GetBytes(1250S).CopyTo(Bytes(29), 0)
        ' The male curve lives on its own command, 32, and is reached through the CurveMale table
        ' given to MaleFemaleCurve as a related table.
        BitConverter.GetBytes(1500S).CopyTo(Bytes(32), 0)
        Dim male As New AC2000_Broiler.CurveMale()
        male.InitializeTable(Preferences(1, 32))
        Dim table As New AC2000_Broiler.MaleFemaleCurve()
        ' ReadData fills the female buffer and ReadRelatedTables the male one; both come before
        ' CopyData joins them into one grid.
        table.InitializeTable(Preferences(1, 32), New List(Of Object) From {male})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        Assert.True(table.ReadRelatedTables())
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table = Grid(table)
        ' Thousandths come back as decimals: 1250 shows as 1.25 in column 1 (female) and 1500 as
        ' 1.5 in column 2 (male).
        Assert.Equal(1.25, CDbl(dg_table(0, 1)))
        Assert.Equal(1.5, CDbl(dg_table(0, 2)))

        ' Only the female cell changes: 1.300 has to go back as 1300, while the male command still
        ' holds its 1500.
        dg_table(0, 1) = "1.300"
        ' Nothing is passed for the display; this table takes the edit straight from dg_table.
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(1300S, BitConverter.ToInt16(Bytes(29), 0))
        Assert.Equal(1500S, BitConverter.ToInt16(Bytes(32), 0))
    End Sub

    <Fact>
    Public Sub WindChillEntryThatIsNoNumberIsPutBackInItsOwnRow()
        Dim table As New AC2000_Broiler.WindChillControl()
        ' Nothing is read from the controller, so the grid holds the rows the table builds for
        ' Ver2.
        table.InitializeTable(Preferences(TableVersion.Ver2, 61))
        Dim dg_table = Grid(table)
        ' 120 is accepted first, which makes it the value row 1 falls back to.
        dg_table(1, 1) = "120"
        table.ValueValidation(1, 1, dg_table)

        dg_table(1, 1) = "x"
        table.ValueValidation(1, 1, dg_table)
        ' The rejected entry adds and removes no rows: the grid keeps its 16, and row 1, not
        ' another row, gets 120 back.
        Assert.Equal(16, dg_table.GetDataTable.Rows.Count)
        Assert.Equal("120", CStr(dg_table(1, 1)))
    End Sub

    <Fact>
    Public Sub PulseTestReadsOnTheFlocksFirstDay()
        ' Growth day 0 reads the first day's count.
        BitConverter.GetBytes(37S).CopyTo(Bytes(60), 0)
        Dim table As New AC2000_Broiler.TestPulse()
        Dim prefs = Preferences(1, 2)
        ' With growth day 0 the read still has to land on offset 0 of command 60, where the 37 was
        ' written.
        prefs.GrowthDay = 0S
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Assert.Equal(37, CInt(Grid(table)(0, 0)))
    End Sub

    Private Sub MortalityDays()
        ' Days 1 to 3: mortality 5, 7, 2 and culled 1, 0, 3 (two Shorts a day).
        Dim days = {New Short() {5, 1}, New Short() {7, 0}, New Short() {2, 3}}
        ' Each day takes 4 bytes of command 68, mortality at day*4 and culled at day*4+2, so the
        ' third day (index 2) starts at offset 8.
        For day As Integer = 0 To 2
            BitConverter.GetBytes(days(day)(0)).CopyTo(Bytes(68), day * 4)
            BitConverter.GetBytes(days(day)(1)).CopyTo(Bytes(68), day * 4 + 2)
        Next
    End Sub

    ''' <summary>
    ''' Reads a history table in blocks. The PC index is set to 1 and the controller index to 3, and
    ''' StartReadProcess comes before InitializeTable. Related tables are read only when some are
    ''' passed. DequeueData then fills TableDB, which the tests check.
    ''' </summary>
    Private Sub ReadHistory(table As cHistoryTable, related As List(Of Object))
        table.PCTableIndex = 1
        table.CurrentControllerTableIndex = 3
        table.StartReadProcess()
        Dim prefs = Preferences(1, 0)
        prefs.GrowthDay = CShort(3)
        table.InitializeTable(prefs, related)
        If related IsNot Nothing Then Assert.True(table.ReadRelatedTables())
        ' Each pass reads one block and hands it to ProcessReceivedBlockOfData; a failed read ends
        ' the loop by failing the test.
        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()
    End Sub

    <Fact>
    Public Sub MortalityHistoryReadsADayARecordInBlocks()
        MortalityDays()
        Dim table As New AC2000_Broiler.NewHistoryMortality()
        ReadHistory(table, Nothing)

        Dim rows = table.TableDB.AsEnumerable()
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) CStr(r("GrowthDay"))).ToArray())
        ' Total is mortality plus culled for each day: 5+1=6, 7+0=7 and 2+3=5, one row per day in
        ' day order.
        Assert.Equal({"6", "7", "5"}, rows.Select(Function(r) CStr(r("Total"))).ToArray())
        ' The PC keeps the last day read.
        Assert.Equal(3L, table.PCTableIndex)
    End Sub

    <Fact>
    Public Sub ScaleHistoryGainSkipsADayWithoutWeighing()
        ' Days 1 to 3 (23 bytes a day: the day, then each scale's uniformity, deviation, weight
        ' and count): the female scale weighs 1000, nothing, then 1100.
        For Each day In {New Short() {1, 1000}, New Short() {2, 0}, New Short() {3, 1100}}
            ' Each day's 23-byte record starts at (day-1)*23 with the day number, and the female
            ' weight Short lies 5 bytes into it.
            BitConverter.GetBytes(day(0)).CopyTo(Bytes(75), (day(0) - 1) * 23)
            BitConverter.GetBytes(day(1)).CopyTo(Bytes(75), (day(0) - 1) * 23 + 5)
        Next
        Dim table As New AC2000_Broiler.NewScaleHistory_Ver8_13()
        ReadHistory(table, Nothing)

        ' Gain is measured from the last weighed day. Day 1 has nothing before it and day 2 weighs
        ' nothing, so both gain 0. Day 3 gains 1100-1000=100, measured from day 1 across the
        ' unweighed day.
        Assert.Equal({0.0, 0.0, 100.0}, table.TableDB.AsEnumerable().Select(Function(r) CDbl(r("Female_DailyGain"))).ToArray())
    End Sub

    <Fact>
    Public Sub PoultryCountShowsTheFlockLessItsLossesAndSendsTheInitialCount()
        MortalityDays()
        ' Command 24 holds the initial count as a 4-byte Integer, since 1000 here is an Integer
        ' literal.
        BitConverter.GetBytes(1000).CopyTo(Bytes(24), 0)
        Dim initiate As New AC2000_Broiler.InitiatePoultry()
        initiate.InitializeTable(Preferences(1, 4))
        Dim table As New AC2000_Broiler.PoultryCount()
        ' InitiatePoultry is passed as the related table, so its command 24 is read along with the
        ' mortality history.
        ReadHistory(table, New List(Of Object) From {initiate})

        Dim dg_table = Grid(table)
        ' Row 0 shows the initial count. Row 1 is 1000 less the three days' losses,
        ' 5+1+7+0+2+3=18, so 982.
        Assert.Equal(1000, CInt(dg_table(0, 1)))
        Assert.Equal(982, CInt(dg_table(1, 1)))

        ' Editing row 0 and calling UpdateStruct is enough for TransmitData to write 1200 to
        ' command 24; no CopyData call comes between.
        dg_table(0, 1) = 1200
        table.UpdateStruct(dg_table, Nothing)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(1200, BitConverter.ToInt32(Bytes(24), 0))
    End Sub

    <Fact>
    Public Sub MortalityUpdateSendsMortalityAndCulledSideBySide()
        Dim table As New AC2000_Broiler.NewMortalityUpdate()
        table.InitializeTable(Preferences(1, 4))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        ' The two values end up in the first four bytes of command 68 as little-endian Shorts, 5
        ' and then 3.
        table.AddMortality = 5
        table.AddedCulled = 3
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(New Byte() {5, 0, 3, 0}, Bytes(68).Take(4).ToArray())
    End Sub

    <Fact>
    Public Sub BreederFeedCycleSendsItsDaysAndThenTheCycleLength()
        Dim cycle As New AC2000_Breeder.FeedCycle()
        cycle.InitializeTable(Preferences(1, 1))
        Dim table As New AC2000_Breeder.Skip()
        ' FeedCycle is Skip's related table; ReadRelatedTables reads it after Skip's own ReadData.
        table.InitializeTable(Preferences(1, 7), New List(Of Object) From {cycle})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        Assert.True(table.ReadRelatedTables())
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table = Grid(table)

        ' Row 0 takes the cycle length, which goes to FeedCycle's command &H51 as the single byte
        ' 2. Row 1 sets the first of Skip's seven bytes on &H52 to 1, and the other six stay 0.
        dg_table(0, 1) = 2
        table.ValueValidation(0, 1, dg_table)
        dg_table(1, 1) = 1
        table.ValueValidation(1, 1, dg_table)
        table.UpdateStruct(dg_table, Nothing)
        ' A single TransmitData on Skip leaves both commands changed, so the related FeedCycle is
        ' sent along with it.
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(New Byte() {1, 0, 0, 0, 0, 0, 0}, Bytes(&H52))
        Assert.Equal(New Byte() {2}, Bytes(&H51))
    End Sub

    <Fact>
    Public Sub BreederCurveTypedWithADecimalCommaIsSentInThousandths()
        ' The thread culture becomes German, where the comma is the decimal separator, and is
        ' restored in Finally even if an assert fails.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            ' Fresh zeroed 32-byte tables replace commands 29 and 32; this test never reads them
            ' and only checks what is sent.
            For Each command As Integer In {29, 32}
                m_objStandIn.Controllers(CONTROLLER_ID).Tables(command) = New ControllerStandIn.Table With {.Command = command, .Bytes = New Byte(31) {}}
            Next
            Dim male As New AC2000_Breeder.CurveMale()
            male.InitializeTable(Preferences(1, 32))
            Dim table As New AC2000_Breeder.MaleFemaleCurve()
            table.InitializeTable(Preferences(1, 32), New List(Of Object) From {male})
            Dim dg_table = Grid(table)

            ' In de-DE, 1,25 and 0,5 mean 1.25 and 0.5, which have to be sent as 1250 and 500
            ' thousandths.
            dg_table(0, 1) = "1,25"
            dg_table(0, 2) = "0,5"
            table.UpdateStruct(dg_table, Nothing)
            table.CopyData(DataDirection.TO_BYTES)
            Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
            Assert.Equal(1250S, BitConverter.ToInt16(Bytes(29), 0))
            Assert.Equal(500S, BitConverter.ToInt16(Bytes(32), 0))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub BreederMortalityEntryCorrectedIsAddedOnceToTheDailyTotal()
        Dim female As New AC2000_Breeder.FemaleMortalityUpdate() With {.DataToUpdate = 12}
        female.InitializeTable(Preferences(1, 2))
        Dim male As New AC2000_Breeder.MaleMortalityUpdate()
        male.InitializeTable(Preferences(1, 2))
        Dim table As New AC2000_Breeder.NewMortalityManagement()
        ' Both update tables are related to NewMortalityManagement, and nothing is read from the
        ' controller in this test.
        table.InitializeTable(Preferences(1, 2), New List(Of Object) From {female, male})
        Dim dg_table = Grid(table)

        ' 3 is typed, then put right as 5: the day's 12 females become 17.
        dg_table(0, 1) = 3
        table.ValueValidation(0, 1, dg_table)
        dg_table(0, 1) = 5
        table.ValueValidation(0, 1, dg_table)
        ' Row 1 shows the day's total: 12 plus the corrected 5, not 12+3+5=20, so the second
        ' validation replaces the first entry rather than adding to it.
        Assert.Equal(17, CInt(dg_table(1, 1)))
    End Sub

    <Fact>
    Public Sub HeaterHistoryJoinsTheNextHeaterOfTheSameDay()
        ' Heater 1 and heater 2 keep a Short of minutes a day each, on their own commands.
        For day As Integer = 0 To 2
            ' Heater 1 gets 10, 20 and 30 minutes on command 45, and heater 2 gets 1, 2 and 3 on
            ' command 46, each day as a Short at day*2.
            BitConverter.GetBytes(CShort(10 * (day + 1))).CopyTo(Bytes(45), day * 2)
            BitConverter.GetBytes(CShort(day + 1)).CopyTo(Bytes(46), day * 2)
        Next
        Dim heater2 As New AC2000_Broiler.HistoryHeater2()
        heater2.InitializeTable(Preferences(1, 0))
        Dim table As New AC2000_Broiler.NewHistoryHeaters()
        ' HistoryHeater2 is the related table that supplies the Heater2 column.
        ReadHistory(table, New List(Of Object) From {heater2})

        Dim rows = table.TableDB.AsEnumerable()
        ' Each TableDB row pairs both heaters for the same day, so row i holds 10*(i+1) and i+1.
        Assert.Equal({"10", "20", "30"}, rows.Select(Function(r) CStr(r("Heater1"))).ToArray())
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) CStr(r("Heater2"))).ToArray())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
