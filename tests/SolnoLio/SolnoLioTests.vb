' Runs SolnoLio tables and helpers against a ControllerStandIn.StandIn server holding four
' commands for controller 7: a version block, a one-byte alarm reset, and heater and scale
' history. Tables read and send through the MessageAssembly of the connection made in the
' constructor, and Preferences gives each table the shared events manager and a small English word
' list. The history tests fill the server's bytes and set the PC and controller indices. They then
' call StartReadProcess before InitializeTable, loop ReadData and ProcessReceivedBlockOfData until
' DoneReadProcess, and finish with DequeueData. The units and menu tests use no connection.
Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The tables talk to the controller stand-in through CommunicationManager's MessageAssembly,
''' handed to them in the preferences set as cController hands it (CommunicationMessageAssembly).
''' </summary>
Public Class SolnoLioTests
    Implements IDisposable

    ''' <summary>
    ''' Must equal the Controller ID in the XML; the two history commands match its Tables 89 and
    ''' 96.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 7
    Private Const HEATERS_HISTORY As Short = 89
    Private Const SCALE_HISTORY As Short = 96

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "solnolio_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One events manager is shared by the connection and by every table built from Preferences.
    ''' </summary>
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Command 1 starts with the given bytes, which the Version test reads back; the history
        ' tests write into blocks 89 and 96 before reading them.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="1" Size="6" Data="0583030A0200"/>
                    <Table Command="3" Size="1"/>
                    <Table Command="89" Size="2560"/>
                    <Table Command="96" Size="800"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Each call returns new preferences on the shared connection and events manager; every word
    ''' holds its key, its English text and an empty third entry, and the alarm reset row takes its
    ''' label from COMMON_Alarm_Reset.
    ''' </summary>
    Private Function Preferences() As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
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
    Public Sub VersionTableReadsTheControllersBytes()
        Dim table As New SolnoLio.Version(ControllerType.PLATINUM_PLUS, m_objCommunication.MessageAssembly, False)

        ' ReadDataAndControlType reads command 1; CopyData then fills the version fields from its
        ' bytes.
        Assert.True(table.ReadDataAndControlType(CONTROLLER_ID, 0))
        table.CopyData(DataDirection.FromBufferToTable)

        Assert.Equal({5, 3, 2, 10, 3}, {table.MemoryVersion, table.ControllerType, table.VerSoftMajor, table.VerSoftMinor, table.VerSoftRevision})
    End Sub

    <Fact>
    Public Sub AlarmResetShowsItsRowAndSendsTheChoiceEdited()
        Dim table As New AlarmReset()
        table.InitializeTable(Preferences())

        ' The table reads the single byte of command 3, whose 0 appears as row 0's value.
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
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
        Assert.Equal("Alarm reset", grid.Rows(0).Cells(0).Value)
        Assert.Equal(0, dg_display(0, 1))

        ' Choosing 2 and sending it replaces the controller's single byte with 2.
        dg_display(0, 1) = 2
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Assert.Equal(New Byte() {2}, m_objStandIn.Controllers(CONTROLLER_ID).Tables(3).Bytes)
    End Sub

    <Fact>
    Public Sub UnitsConvertToViewAndBackToTheControllerValue()
        Dim units As New cUnits()
        units.TemperatureUnit = TempUnits.Fahrenhait
        ' 25 °C is 25 × 9 / 5 + 32 = 77 °F, shown with one decimal; TempToTransmit turns 77 back
        ' into 25.
        Assert.Equal("77.0", units.TempToView(25))
        Assert.Equal(25.0F, units.TempToTransmit(77), 3)

        units.WeightUnit = WeightUnits.Pound
        Dim shown As Single = units.WeightToViewNoFormat(2.5F)
        ' 2.5 becomes about 5.5065 pounds, a factor near 2.2026, and WeightToTransmit reverses it
        ' to within three decimals.
        Assert.Equal(5.5065F, shown, 3)
        Assert.Equal(2.5F, units.WeightToTransmit(shown), 3)

        ' The layers table's full scale, 0.41 inches of water, in millimetres and millibar.
        Dim layers As New cPlatinumLayersTable()
        layers.PressureUnit = PressureUnits.MmWg
        ' The same reading is 10.41 in millimetres of water and 1.021 in millibar, since 10.41 mm
        ' of water is about 1.021 mbar.
        Assert.Equal("10.41", layers.Pressure_Convert(890, 0, DataDirection.CONTROLLER_TO_PC))
        layers.PressureUnit = PressureUnits.mBar
        Assert.Equal("1.021", layers.Pressure_Convert(890, 0, DataDirection.CONTROLLER_TO_PC))
    End Sub

    <Fact>
    Public Sub HistoryReadsItsRecordsInBlocksFromWhereThePCStopped()
        ' 32 bytes a day (8 heaters, low and high); the day's number is in its first value.
        Dim history As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(HEATERS_HISTORY).Bytes
        ' Writes each day's number into the first byte of its 32-byte record; the second byte
        ' stays 0, so the record's first Short reads as the day itself in little-endian order.
        For day As Integer = 1 To 12
            history((day - 1) * 32) = CByte(day)
        Next
        Dim table As New PlatinumHistoryHeaters()
        table.TableCmd = HEATERS_HISTORY
        ' The PC already holds the records below index 3, and the controller has reached 12;
        ' StartReadProcess and then InitializeTable follow, in this order.
        table.PCTableIndex = 3
        table.CurrentControllerTableIndex = 12
        table.StartReadProcess()
        table.InitializeTable(Preferences())

        Dim blocks As Integer = 0
        ' Each pass requests one block and hands it to ProcessReceivedBlockOfData until the table
        ' reports the read done.
        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
            blocks += 1
        Loop Until table.DoneReadProcess()
        ' Moves the received records into TableDB, which the assertions read.
        table.DequeueData()

        ' The PC held days 1 and 2: days 3 to 12 are read from byte 64, 7 records (224 bytes) in
        ' the first 255-byte block and 3 in the second; one more call finds nothing left.
        Assert.Equal(3, blocks)
        Assert.Equal(Enumerable.Range(3, 10).ToArray(), table.TableDB.AsEnumerable().Select(Function(r) CInt(r("GrowthDay"))).ToArray())
        ' Low_1, the record's first value, holds the day number and is shown through
        ' FromNumToTime.
        Assert.Equal(Enumerable.Range(3, 10).Select(Function(d) Utilities.FromNumToTime(CShort(d))).ToArray(),
                     table.TableDB.AsEnumerable().Select(Function(r) CStr(r("Low_1"))).ToArray())
    End Sub

    <Fact>
    Public Sub HistoryCountsItsRecordsAgainWhenThePCIndexComesAfterTheControllerIndex()
        Dim history As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(HEATERS_HISTORY).Bytes
        For day As Integer = 1 To 12
            history((day - 1) * 32) = CByte(day)
        Next
        ' The PC first holds all 12 days, then is given day 3 again: days 3 to 12 are read.
        Dim table As New PlatinumHistoryHeaters()
        table.TableCmd = HEATERS_HISTORY
        ' The order of these three assignments is the case under test: the controller index is set
        ' while the PC index is past it.
        table.PCTableIndex = 13
        table.CurrentControllerTableIndex = 12
        table.PCTableIndex = 3
        table.StartReadProcess()
        table.InitializeTable(Preferences())
        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        Assert.Equal(Enumerable.Range(3, 10).ToArray(), table.TableDB.AsEnumerable().Select(Function(r) CInt(r("GrowthDay"))).ToArray())
    End Sub

    <Fact>
    Public Sub ScaleHistoryGainIsEachDaysWeightLessThePreviousDays()
        ' 10 bytes a day (CV, uniformity, count, deviation, then the weight as a Single).
        Dim history As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(SCALE_HISTORY).Bytes
        ' Each pair is a day and a weight; the weight goes at byte (day − 1) × 10 + 6, for example
        ' day 3 at 26.
        For Each day In {New Single() {1, 1.0F}, New Single() {2, 1.2F}, New Single() {3, 1.5F}}
            BitConverter.GetBytes(day(1)).CopyTo(history, CInt(day(0) - 1) * 10 + 6)
        Next
        Dim table As New PlatinumScaleHistory(SCALE_HISTORY)
        ' PC index 1 and controller index 3 give three records, days 1 to 3.
        table.PCTableIndex = 1
        table.CurrentControllerTableIndex = 3
        table.StartReadProcess()
        table.InitializeTable(Preferences())
        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        ' Gains are then 1.2 − 1.0 = 0.2 and 1.5 − 1.2 = 0.3, shown with three decimals.
        table.DequeueData()

        ' The first day's gain is its whole weight.
        Assert.Equal({"1.000", "0.200", "0.300"}, table.TableDB.AsEnumerable().Select(Function(r) CStr(r("Scale1Female1_DailyGain"))).ToArray())
    End Sub

    <Fact>
    Public Sub MenuFileWithAnExtraColumnGivesItsRowsByVersionAndMode()
        ' The language columns, eight empty ones, the attributes from column 26 and a notes column.
        Dim strFile As String = Path.Combine(m_strFolder, "MENU.CSV")
        ' Builds a row as the key, the English text, then 25 commas so the attributes start at
        ' column 26, plus a trailing comma for the empty Notes column.
        Dim row = Function(key As String, english As String, attributes As String) key & "," & english & New String(","c, 25) & attributes & ","
        ' The header has 18 named columns and then 9 commas, which puts MenuID at column 26 (18
        ' names + 8 empty columns); END_OF_MENU_ITEMS ends the list.
        File.WriteAllLines(strFile, {
            "Key,English,Spanish,Polish,Chinese,Hebrew,Russian,Portuguese,Japanese,Korean,Romanian,END_OF_LANGUAGE,ALL,Arabic,Czech,French,German,Italian" &
                New String(","c, 9) & "MenuID,ParentMenuID,MenuLevel,MenuOrder,OrderForVersion,OrderForMode,ControllerVersion,ControllerMode,IconID,AndUp,ControllerType,Notes",
            row("Menu_Item_1", "CONTROL", "1,0,1,1,0,0,ALL,ALL,0,,ALL"),
            row("Menu_Item_2", "Control Mode", "2,1,2,1,0,0,2.3;4.1,ALL,0,Up;Up,ALL"),
            row("Menu_Item_3", "Pig Weighing", "3,1,2,2,0,0,ALL,PIG,0,,ALL"),
            "END_OF_MENU_ITEMS"})
        Dim menu As New clsControllerMenu(strFile)

        ' A precision controller of version 5.0: the second row's Up admits it past 4.1, and the
        ' pig row is not for its mode.
        Assert.True(menu.BuildMenu(ControllerType.PLATINUM_PLUS, {5, 0, 0}, "PRECISION"))
        ' Only item 2 stays under CONTROL, and MenuItemKey returns its English text.
        Assert.Equal(1, CInt(menu.NumberOfMenuItems("CONTROL")))
        Assert.Equal("Control Mode", menu.MenuItemKey("CONTROL", 0))
    End Sub

    ''' <summary>
    ''' Disconnects, stops the server and removes the folder, ignoring a failed delete.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
