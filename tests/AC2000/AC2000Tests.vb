Imports DalnoMex
Imports SolnoLio
Imports Xunit

Public Class AC2000Tests

    Private Shared Function Preferences(controller As ControllerTableBytes, version As Integer, size As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(controller)
        prefs.EventManager = New clsEventsManager()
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
        Dim controller As New ControllerTableBytes()
        controller.Data = New Byte(79) {}
        BitConverter.GetBytes(Utilities.FromTimeToNum("07:30")).CopyTo(controller.Data, 0)
        BitConverter.GetBytes(Utilities.FromTimeToNum("08:00")).CopyTo(controller.Data, 2)
        BitConverter.GetBytes(12.5F).CopyTo(controller.Data, 4)
        Dim table As New AC2000_Broiler.ControlFeeding()
        table.InitializeTable(Preferences(controller, 1, 80))
        Assert.True(table.ReadData(7, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table = Grid(table)
        Assert.Equal("07:30", dg_table(0, 1))
        Assert.Equal(12.5, CDbl(dg_table(0, 3)))

        ' A time typed as digits is put in HH:MM form; a quantity that is no number is put back.
        dg_table(0, 1) = "0915"
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal("09:15", dg_table(0, 1))
        dg_table(0, 3) = "x"
        table.ValueValidation(0, 3, dg_table)
        Assert.Equal(12.5, CDbl(dg_table(0, 3)))
        dg_table(0, 3) = "20"
        table.ValueValidation(0, 3, dg_table)

        ' The quantity is taken from the grid on screen.
        Dim view As New DataGridView()
        view.DataSource = dg_table.GetDataTable
        view.BindingContext = New BindingContext()
        view.AllowUserToAddRows = False
        Dim format As New datagridFormat()
        format.Initialize(dg_table.GetDataTable)
        Dim dg_display As New datagridDisplay(view, New Label(), format)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(7, 0US))
        Assert.Equal(17S, controller.WrittenCommand)
        Assert.Equal(Utilities.FromTimeToNum("09:15"), BitConverter.ToInt16(controller.Written, 0))
        Assert.Equal(20.0F, BitConverter.ToSingle(controller.Written, 4))
    End Sub

    <Fact>
    Public Sub MainScreenVersion5ReadsHumidityBytesAndSensorHundredths()
        Dim controller As New ControllerTableBytes()
        controller.Data = New Byte(59) {}
        controller.Data(6) = 65                                             ' inside humidity, one byte
        BitConverter.GetBytes(12S).CopyTo(controller.Data, 9)              ' growth day
        BitConverter.GetBytes(2347S).CopyTo(controller.Data, 41)           ' sensor 1
        BitConverter.GetBytes(CShort(25500)).CopyTo(controller.Data, 43)   ' sensor 2: none
        Dim table As New AC2000_Broiler.MainScreen()
        table.InitializeTable(Preferences(controller, TableVersion.Ver_5, 60))
        Assert.True(table.ReadData(7, 0US))
        table.CopyData(DataDirection.FromBufferToTable)

        Dim screen = CType(table.l, AC2000_Broiler.MainScreen.MainScreen_Version5)
        Assert.Equal(65S, screen.humidity)
        Assert.Equal(12S, screen.growth_day)
        Assert.Equal(23.5, CDbl(screen.TemperatureSensor_1))
        Assert.Equal("- - -", screen.TemperatureSensor_2)
    End Sub

    Private Shared Function MortalityBytes() As ControllerTableBytes
        ' Days 1 to 3: mortality 5, 7, 2 and culled 1, 0, 3 (two Shorts a day).
        Dim controller As New ControllerTableBytes()
        controller.BlockSizeInBytes = 8
        controller.Data = New Byte(299 * 4 - 1) {}
        Dim days = {New Short() {5, 1}, New Short() {7, 0}, New Short() {2, 3}}
        For day As Integer = 0 To 2
            BitConverter.GetBytes(days(day)(0)).CopyTo(controller.Data, day * 4)
            BitConverter.GetBytes(days(day)(1)).CopyTo(controller.Data, day * 4 + 2)
        Next
        Return controller
    End Function

    Private Shared Sub ReadHistory(table As cHistoryTable, controller As ControllerTableBytes, related As List(Of Object))
        table.PCTableIndex = 1
        table.CurrentControllerTableIndex = 3
        table.StartReadProcess()
        Dim prefs = Preferences(controller, 1, 0)
        prefs.GrowthDay = CShort(3)
        table.InitializeTable(prefs, related)
        Do
            Assert.True(table.ReadData(7, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()
    End Sub

    <Fact>
    Public Sub MortalityHistoryReadsADayARecordInBlocks()
        Dim controller = MortalityBytes()
        Dim table As New AC2000_Broiler.NewHistoryMortality()
        ReadHistory(table, controller, Nothing)

        Assert.Equal({Tuple.Create(0, 8), Tuple.Create(8, 4)}, controller.Reads.ToArray())
        Dim rows = table.TableDB.AsEnumerable()
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) CStr(r("GrowthDay"))).ToArray())
        Assert.Equal({"6", "7", "5"}, rows.Select(Function(r) CStr(r("Total"))).ToArray())
    End Sub

    <Fact>
    Public Sub PoultryCountShowsTheFlockLessItsLossesAndSendsTheInitialCount()
        Dim controller = MortalityBytes()
        Dim countController As New ControllerTableBytes()
        countController.Data = BitConverter.GetBytes(1000)
        Dim initiate As New AC2000_Broiler.InitiatePoultry()
        initiate.InitializeTable(Preferences(countController, 1, 4))
        Assert.True(initiate.ReadData(7, 0US))
        initiate.CopyData(DataDirection.FromBufferToTable)
        Dim table As New AC2000_Broiler.PoultryCount()
        ReadHistory(table, controller, New List(Of Object) From {initiate})

        Dim dg_table = Grid(table)
        Assert.Equal(1000, CInt(dg_table(0, 1)))
        Assert.Equal(982, CInt(dg_table(1, 1)))

        dg_table(0, 1) = 1200
        table.UpdateStruct(dg_table, Nothing)
        Assert.True(table.TransmitData(7, 0US))
        Assert.Equal(24S, countController.WrittenCommand)
        Assert.Equal(1200, BitConverter.ToInt32(countController.Written, 0))
    End Sub

    <Fact>
    Public Sub MortalityUpdateSendsMortalityAndCulledSideBySide()
        Dim controller As New ControllerTableBytes()
        controller.Data = New Byte(3) {}
        Dim table As New AC2000_Broiler.NewMortalityUpdate()
        table.InitializeTable(Preferences(controller, 1, 4))
        Assert.True(table.ReadData(7, 0US))
        table.AddMortality = 5
        table.AddedCulled = 3
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(7, 0US))
        Assert.Equal(68S, controller.WrittenCommand)
        Assert.Equal(New Byte() {5, 0, 3, 0}, controller.Written)
    End Sub

    <Fact>
    Public Sub BreederFeedCycleSendsItsDaysAndThenTheCycleLength()
        Dim controller As New ControllerTableBytes()
        controller.Data = New Byte(6) {}
        Dim cycle As New AC2000_Breeder.FeedCycle()
        cycle.InitializeTable(Preferences(controller, 1, 1))
        Assert.True(cycle.ReadData(7, 0US))
        Dim table As New AC2000_Breeder.Skip()
        table.InitializeTable(Preferences(controller, 1, 7), New List(Of Object) From {cycle})
        Assert.True(table.ReadData(7, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table = Grid(table)

        dg_table(0, 1) = 2
        table.ValueValidation(0, 1, dg_table)
        dg_table(1, 1) = 1
        table.ValueValidation(1, 1, dg_table)
        table.UpdateStruct(dg_table, Nothing)
        Assert.True(table.TransmitData(7, 0US))
        ' The days went first; the last write is the cycle length.
        Assert.Equal(CShort(&H51), controller.WrittenCommand)
        Assert.Equal(New Byte() {2}, controller.Written)
    End Sub

    <Fact>
    Public Sub HeaterHistoryJoinsTheNextHeaterOfTheSameDay()
        ' Heater 1 and heater 2 keep a Short of minutes a day each, on their own commands.
        Dim controller As New ControllerTableBytes()
        controller.BlockSizeInBytes = 4
        controller.Data = New Byte(299 * 2 - 1) {}
        For day As Integer = 0 To 2
            BitConverter.GetBytes(CShort(10 * (day + 1))).CopyTo(controller.Data, day * 2)
        Next
        Dim heater2Controller As New ControllerTableBytes()
        heater2Controller.Data = New Byte(299 * 2 - 1) {}
        For day As Integer = 0 To 2
            BitConverter.GetBytes(CShort(day + 1)).CopyTo(heater2Controller.Data, day * 2)
        Next
        Dim heater2 As New AC2000_Broiler.HistoryHeater2()
        heater2.InitializeTable(Preferences(heater2Controller, 1, 0))
        Dim table As New AC2000_Broiler.NewHistoryHeaters()
        table.PCTableIndex = 1
        table.CurrentControllerTableIndex = 3
        table.StartReadProcess()
        table.InitializeTable(Preferences(controller, 1, 0), New List(Of Object) From {heater2})

        Assert.True(table.ReadRelatedTables())
        Do
            Assert.True(table.ReadData(7, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        Assert.Equal({Tuple.Create(0, 6)}, heater2Controller.Reads.ToArray())
        Dim rows = table.TableDB.AsEnumerable()
        Assert.Equal({"10", "20", "30"}, rows.Select(Function(r) CStr(r("Heater1"))).ToArray())
        Assert.Equal({"1", "2", "3"}, rows.Select(Function(r) CStr(r("Heater2"))).ToArray())
    End Sub

End Class
