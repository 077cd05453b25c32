Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' Plays the controller for the tables: it holds one table's bytes and answers the calls that
''' cTable and the history tables make on TablesPreferencesInitiator.CommunicationMessageAssembly.
''' </summary>
Public Class ControllerTableBytes
    Public Data As Byte()
    Public BlockSizeInBytes As Integer = 48
    Public Reads As New List(Of Tuple(Of Integer, Integer))
    Public Written As Byte()
    Public WrittenCommand As Short

    Public Function ReadMessage(ByRef conv_buf() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16,
                                ByVal TotalMessageSize As UInt16, ByVal MessageOffset As UInt16, ByVal MessageVersion As Byte) As Boolean
        Reads.Add(Tuple.Create(CInt(MessageOffset), CInt(TotalMessageSize)))
        Array.Copy(Data, MessageOffset, conv_buf, 1, TotalMessageSize)
        Return True
    End Function

    Public Function WriteMessage(ByRef conv_buf() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16,
                                 ByVal TotalMessageSize As UInt16, ByVal MessageOffset As UInt16, ByVal MessageVersion As Byte) As Boolean
        WrittenCommand = MessageCommand
        Written = New Byte(TotalMessageSize - 1) {}
        Array.Copy(conv_buf, 1, Written, 0, TotalMessageSize)
        Return True
    End Function

    Public Function GetNumberOfRecoredsInBlock(ByVal RecordSize As Long, ByRef NumerOfRecords As Integer, ByVal TotalRecord As Integer) As Long
        NumerOfRecords = CInt(BlockSizeInBytes \ RecordSize)
        Return NumerOfRecords * RecordSize
    End Function

    Public Function ReadHistoryMessage(ByRef conv_buf() As Byte, ByVal ControllerID As Byte, ByVal MessageCommand As Int16,
                                       ByVal MessageBlockSize As UInt16, ByVal MessageOffset As UInt16, ByVal MessageVersion As Byte,
                                       Optional ByVal MessageRecordSize As Integer = 0, Optional ByVal MessageTotalSize As Integer = 0) As Boolean
        Return ReadMessage(conv_buf, ControllerID, MessageCommand, MessageBlockSize, MessageOffset, MessageVersion)
    End Function
End Class

Public Class SolnoLioTests

    Private Shared Function Preferences(controller As ControllerTableBytes) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(controller)
        prefs.EventManager = New clsEventsManager()
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each pair As String() In {New String() {"COMMON_Alarm_Reset", "Alarm reset"}, New String() {"COMMON_no_yes0", "No"},
                                      New String() {"COMMON_Siren_Only", "Siren only"}, New String() {"COMMON_no_yes1", "Yes"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            words.Add(word, pair(0))
        Next
        prefs.LangCollection = words
        Return prefs
    End Function

    <Fact>
    Public Sub AlarmResetShowsItsRowAndSendsTheChoiceEdited()
        Dim controller As New ControllerTableBytes()
        Dim table As New AlarmReset()
        table.InitializeTable(Preferences(controller))

        Assert.True(table.ReadData(7, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        Dim grid As New DataGridView()
        grid.DataSource = dg_table.GetDataTable
        grid.BindingContext = New BindingContext()
        Dim dg_display As New datagridDisplay()
        dg_display.Initialize(grid)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        Assert.Equal(2, grid.ColumnCount)
        Assert.Equal("Alarm reset", grid.Rows(0).Cells(0).Value)
        Assert.Equal(0, dg_display(0, 1))

        dg_display(0, 1) = 2
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(7, 0US))

        Assert.Equal(3S, controller.WrittenCommand)
        Assert.Equal(New Byte() {2}, controller.Written)
    End Sub

    <Fact>
    Public Sub UnitsConvertToViewAndBackToTheControllerValue()
        Dim units As New cUnits()
        units.TemperatureUnit = TempUnits.Fahrenhait
        Assert.Equal("77.0", units.TempToView(25))
        Assert.Equal(25.0F, units.TempToTransmit(77), 3)

        units.WeightUnit = WeightUnits.Pound
        Dim shown As Single = units.WeightToViewNoFormat(2.5F)
        Assert.Equal(5.5065F, shown, 3)
        Assert.Equal(2.5F, units.WeightToTransmit(shown), 3)
    End Sub

    <Fact>
    Public Sub HistoryReadsItsRecordsInBlocksFromWhereThePCStopped()
        ' 32 bytes a day (8 heaters, low and high); the day's number is in its first value.
        Dim controller As New ControllerTableBytes()
        controller.BlockSizeInBytes = 64
        controller.Data = New Byte(80 * 32 - 1) {}
        For day As Integer = 1 To 6
            controller.Data((day - 1) * 32) = CByte(day)
        Next
        Dim table As New PlatinumHistoryHeaters()
        table.PCTableIndex = 3
        table.CurrentControllerTableIndex = 6
        table.StartReadProcess()
        table.InitializeTable(Preferences(controller))

        Do
            Assert.True(table.ReadData(7, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        ' The PC held days 1 and 2: days 3 to 6 are read from byte 64, two records a block.
        Assert.Equal({Tuple.Create(64, 64), Tuple.Create(128, 64)}, controller.Reads.ToArray())
        Assert.Equal({3, 4, 5, 6}, table.TableDB.AsEnumerable().Select(Function(r) CInt(r("GrowthDay"))).ToArray())
        Assert.Equal(Utilities.FromNumToTime(CShort(4)), table.TableDB.Rows(1)("Low_1"))
    End Sub

End Class
