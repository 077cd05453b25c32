' Runs the RFS6 tables end to end against a ControllerStandIn served on 127.0.0.1. The constructor
' starts that server and connects a CommunicationManager to it. Each test seeds bytes in a served
' table, builds preferences through Preferences, and drives a table through InitializeTable,
' ReadData, CopyData and the grid. Edits go back through UpdateStruct, CopyData and TransmitData,
' and the test then checks the bytes the server holds. Dispose disconnects before stopping the
' server and then removes the temporary folder.
Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports RFS6_Tables
Imports SolnoLio
Imports Xunit

''' <summary>
''' The RFS6 tables talk to the controller stand-in through CommunicationManager's MessageAssembly,
''' with a preferences set that carries the RFS6 type and line count as cControl_RFS6's does, and
''' each table's size and version from the controller's commands set.
''' </summary>
<Collection("WinForms")>
Public Class RFS6TablesTests
    Implements IDisposable

    ''' <summary>
    ''' Every ReadData and TransmitData call sends this ID, and Controllers(CONTROLLER_ID) finds the
    ''' entry the tests seed, so it must equal the Controller ID="4" in the constructor's XML.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 4

    ''' <summary>
    ''' As cControl_RFS6.RFS6TablesPreferencesInitiatorObj: the type and line count that ReceiveOnce
    ''' read, handed to each table by name.
    ''' </summary>
    Private Class RFS6Preferences
        Inherits TablesPreferencesInitiator
        ''' <summary>
        ''' Set by Preferences and read by the tables for their layout: a single-line SysVar has 10
        ''' rows, and a multi-line one with 2 lines has 12.
        ''' </summary>
        Public RFS6Type As RFS6_TYPES
        ''' <summary>
        ''' Gives the hopper column count of a multi-line feeder: 3 lines make 6 ControlFeedTime
        ''' columns (row number, from, to plus three). A single-line feeder gets 4 columns even with
        ''' 0 here.
        ''' </summary>
        Public Lines_Qty As Byte

        ''' <summary>
        ''' The MessageAssembly is typed Object and is passed to the base unchanged; the tables send
        ''' their reads and transmits through it.
        ''' </summary>
        Public Sub New(MessageAssembly As Object)
            MyBase.New(MessageAssembly)
        End Sub
    End Class

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own folder, created in New
    ''' and deleted in Dispose.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "rfs6_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' One event manager is shared by the connection and by every preferences object built in
    ''' Preferences.
    ''' </summary>
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Each table's Size matches the Size of the same command in Preferences. Table 24 holds
        ' 180 bytes as 18-byte records, so it has room for ten records. Only command 1 carries
        ' preset Data, which the version test reads.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="4" Type="43" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="128305000000"/>
                    <Table Command="3" Size="1"/>
                    <Table Command="11" Size="25"/>
                    <Table Command="21" Size="42"/>
                    <Table Command="24" Size="180" RecordSize="18"/>
                    <Table Command="30" Size="12"/>
                </Controller>
            </ControllerStandIn>)
        ' The server is started before ConnectedToStandIn, so the connection has something to
        ' reach.
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Builds a new preferences object for each table. Each table takes its command's Size and
    ''' Version from this commands set: Command_11 at version 2 gives the SysVar layout with
    ''' Auger2Time and TravelTime, and Command_24 at version 3 gives 18-byte history records.
    ''' </summary>
    Private Function Preferences(type As RFS6_TYPES, lines As Byte) As RFS6Preferences
        Dim prefs As New RFS6Preferences(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.RFS6Type = type
        prefs.Lines_Qty = lines
        prefs.ControllerCommandsSet =
            <Version_50200>
                <Command_1><Size>6</Size><Version>1</Version></Command_1>
                <Command_3><Size>1</Size><Version>0</Version></Command_3>
                <Command_9><Size>120</Size><Version>2</Version></Command_9>
                <Command_11><Size>25</Size><Version>2</Version></Command_11>
                <Command_15><Size>4</Size><Version>1</Version></Command_15>
                <Command_21><Size>42</Size><Version>1</Version></Command_21>
                <Command_24><Size>18</Size><Version>3</Version></Command_24>
                <Command_30><Size>12</Size><Version>1</Version></Command_30>
            </Version_50200>
        ' Only the keys the tests look up are listed. Each ControllerLanguage holds the key, the
        ' English text and an empty third entry, and is stored under its key. Mode 2 shows as
        ' RFS_Mode2, "Feeding".
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each pair As String() In {New String() {"RFS_Sys_Var10", "Auger 2 time"}, New String() {"RFS_Sys_Var11", "Travel time"},
                                      New String() {"RFS6_NO_YES0", "No"}, New String() {"RFS6_NO_YES1", "Yes"},
                                      New String() {"RFS_Mode2", "Feeding"}, New String() {"RFS6_OFF_ON1", "On"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            words.Add(word, pair(0))
        Next
        prefs.LangCollection = words
        Return prefs
    End Function

    ''' <summary>
    ''' The table's rows in a DataTable that is a grid's DataSource, as the main form shows them.
    ''' </summary>
    Private Shared Function ShowTable(table As cTable, ByRef dg_table As datagridTable) As datagridDisplay
        ' The order matters: counts are set first, then the columns and rows are built, then the
        ' structure's values are filled in, and only then is the grid bound.
        table.SetRowsAndColsNum()
        dg_table = New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Dim grid As New DataGridView()
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        ' The grid has no form, so it gets its own binding context; this lets it build its rows
        ' from the DataSource.
        grid.BindingContext = New BindingContext()
        Dim dgFormat As New datagridFormat
        dgFormat.Initialize(dg_table.GetDataTable)
        Dim dg_display As New datagridDisplay(grid, New Label, dgFormat)
        ' The table must accept the grid. dg_table is returned ByRef so callers can edit its cells
        ' directly.
        Assert.True(table.PrepareGridForDisplay(dg_display))
        Return dg_display
    End Function

    <Fact>
    Public Sub MainScreenIsReadAsCControlRFS6ReadsIt()
        ' The alarm part (info and five alarms, 12 bytes), mode, stage, ten relays, hopper sensor,
        ' yellow tank, silo quantity, feed supply, target feed, feed weight.
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(21).Bytes
        ' The mode byte sits right after the 12-byte alarm part; the value 2 should display as
        ' "Feeding".
        bytes(12) = 2
        ' The stage is at 13 and the ten relays take bytes 14–23, so byte 17 is Relays(3). The
        ' test expects main_screen.Relays2 to show "On".
        bytes(17) = 1                                       ' Relays(3)
        ' The hopper sensor is at 24 and the yellow tank at 25, so the 4-byte Silo_Qty float takes
        ' bytes 26–29. Feed supply takes 30–33, so Target_Feed starts at 34.
        BitConverter.GetBytes(2500.0F).CopyTo(bytes, 26)    ' Silo_Qty
        BitConverter.GetBytes(640UI).CopyTo(bytes, 34)      ' Target_Feed
        ' Declared As Object, so Mode, Relays2, ReadData and the other members are late-bound
        ' calls.
        Dim main_screen As Object = New MainScreen()
        main_screen.InitializeTable(Preferences(RFS6_TYPES.RFS6_SINGLE_LINE, 1))

        ' MainScreen's ReadData returns a protocol code, not a Boolean, so the result is cast and
        ' compared with SUCCESSFUL.
        Assert.Equal(Communication.ProtocolError.SUCCESSFUL, CType(main_screen.ReadData(CONTROLLER_ID, False), Communication.ProtocolError))
        main_screen.CopyData(DataDirection.Read)

        Assert.Equal({"Feeding", "On", "2500", "640"}, {CStr(main_screen.Mode), CStr(main_screen.Relays2), CStr(main_screen.Silo_Qty), CStr(main_screen.Target_Feed)})
    End Sub

    <Fact>
    Public Sub SystemParametersOfAMultiLineFeederShowItsSecondAugerAndSendTheEditBack()
        ' Version 2: Auger2Time and TravelTime (Shorts) sit between MaxPortion and SiloLowLimit.
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(11).Bytes
        ' MaxPortion is a Short at 7–8, followed by Auger2Time at 9, TravelTime at 11 and the
        ' SiloLowLimit float at 13–16.
        bytes(1) = 45                                       ' MaxAugerTime
        BitConverter.GetBytes(300S).CopyTo(bytes, 7)        ' MaxPortion
        BitConverter.GetBytes(12S).CopyTo(bytes, 9)         ' Auger2Time
        BitConverter.GetBytes(20S).CopyTo(bytes, 11)        ' TravelTime
        BitConverter.GetBytes(1500.0F).CopyTo(bytes, 13)    ' SiloLowLimit
        Dim table As New SysVar()
        ' With two lines the table has 12 rows: the 10 shared rows plus Auger 2 time at row 10 and
        ' Travel time at row 11.
        table.InitializeTable(Preferences(RFS6_TYPES.RFS6_MULTI_LINE, 2))

        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        Dim dg_table As datagridTable = Nothing
        Dim dg_display As datagridDisplay = ShowTable(table, dg_table)

        Assert.Equal(12, dg_display.TheDataGrid.Rows.Count)
        ' Grid order differs from byte order: row 0 is MaxPortion (300), row 1 MaxAugerTime (45)
        ' and row 3 SiloLowLimit (1500).
        Assert.Equal({"300", "45", "1500", "12", "20"}, {dg_table(0, 1), dg_table(1, 1), dg_table(3, 1), dg_table(10, 1), dg_table(11, 1)}.Select(Function(v) CStr(v)).ToArray())
        Assert.Equal("Travel time", dg_display.Item(11, 0))

        ' A grid edit reaches the controller in this order: ValueValidation, UpdateStruct,
        ' CopyData(ToLocalData), then TransmitData.
        dg_table(11, 1) = "35"
        table.ValueValidation(11, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.ToLocalData)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        ' The new TravelTime, 35, is back at offset 11, and the float at 13 still reads 1500.
        Assert.Equal(35S, BitConverter.ToInt16(m_objStandIn.Controllers(CONTROLLER_ID).Tables(11).Bytes, 11))
        Assert.Equal(1500.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(11).Bytes, 13))
    End Sub

    <Fact>
    Public Sub ASingleLineFeederHasTheTenSharedParametersAndOneHopperColumn()
        Dim sysvar As New SysVar()
        sysvar.InitializeTable(Preferences(RFS6_TYPES.RFS6_SINGLE_LINE, 1))
        sysvar.SetRowsAndColsNum()
        ' A single-line feeder shows only the ten shared parameters.
        Assert.Equal(10, sysvar.TableTotalRows)

        ' A multi-line feeder gets one hopper column a line after row number, from and to.
        Dim multi As New ControlFeedTime()
        multi.InitializeTable(Preferences(RFS6_TYPES.RFS6_MULTI_LINE, 3))
        multi.SetRowsAndColsNum()
        Dim one As New ControlFeedTime()
        ' Single-line with 0 lines, to show that the line count does not drop the one hopper
        ' column.
        one.InitializeTable(Preferences(RFS6_TYPES.RFS6_SINGLE_LINE, 0))
        one.SetRowsAndColsNum()
        Assert.Equal({6, 4}, {multi.TableTotalColumns, one.TableTotalColumns})
    End Sub

    <Fact>
    Public Sub EditedCellsAreCheckedAndARejectedOneGoesBack()
        Dim table As New ControlFeedTime()
        table.InitializeTable(Preferences(RFS6_TYPES.RFS6_MULTI_LINE, 2))
        Dim dg_table As datagridTable = Nothing
        ShowTable(table, dg_table)

        ' A time typed as digits is written as HH:MM; an amount that is no number goes back to the
        ' last one.
        dg_table(0, 1) = "0930"
        ' ValueValidation rewrites the cell in place, so the test reads the result back from
        ' dg_table.
        table.ValueValidation(0, 1, dg_table)
        dg_table(0, 4) = "5kg"
        table.ValueValidation(0, 4, dg_table)
        Assert.Equal({"09:30", "0"}, {CStr(dg_table(0, 1)), CStr(dg_table(0, 4))})

        ' The silo weight typed in column 0 is added to the weight in column 1.
        Dim silo As New ManagmentSiloWeight()
        silo.InitializeTable(Preferences(RFS6_TYPES.RFS6_SINGLE_LINE, 1))
        Dim dg_silo As datagridTable = Nothing
        ShowTable(silo, dg_silo)
        dg_silo(0, 1) = "1200"
        dg_silo(0, 0) = "300"
        ' Validating column 0 adds its value to column 1: 1200 + 300 = 1500.
        silo.ValueValidation(0, 0, dg_silo)
        Assert.Equal(1500, CInt(dg_silo(0, 1)))
    End Sub

    <Fact>
    Public Sub AlarmResetSendsTheYesChosen()
        Dim table As New ManagmentAlarmReset()
        table.InitializeTable(Preferences(RFS6_TYPES.RFS6_SINGLE_LINE, 1))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        Dim dg_table As datagridTable = Nothing
        Dim dg_display As datagridDisplay = ShowTable(table, dg_table)

        ' The value is set on the display, not on dg_table; UpdateStruct takes it into the
        ' structure from there.
        dg_display(0, 1) = 1
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.ToLocalData)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        ' The one-byte command-3 table now holds 1, the index of "Yes" (RFS6_NO_YES1).
        Assert.Equal(New Byte() {1}, m_objStandIn.Controllers(CONTROLLER_ID).Tables(3).Bytes)
    End Sub

    <Fact>
    Public Sub VersionIsReadFromTheControllersBytes()
        Dim table As New TestVersion()
        table.InitializeTable(Preferences(RFS6_TYPES.RFS6_SINGLE_LINE, 1))

        ' Reads the version bytes of command 1 together with the control type.
        Assert.True(table.ReadDataAndControlType(CONTROLLER_ID, 0))
        table.CopyData(DataDirection.FromBufferToTable)

        ' com &H8312 (bit 15 masked off), software &H000005 read from bytes 12 83 05 00 00 00.
        Assert.Equal({"3.18", "0.00  r05"}, {table.DisplayCommVersion(), table.DisplaySoftVersion()})
    End Sub

    <Fact>
    Public Sub FeedConsumptionReadsTheRecordsUpToTheIndexOfItsPropertyTable()
        ' Property table: master and table signatures, then the controller's index (3).
        Dim prop As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(30).Bytes
        ' The master signature is at 0, the table signature at 4 and the index at 8; an index of 3
        ' means three records are read.
        BitConverter.GetBytes(7UI).CopyTo(prop, 0)
        BitConverter.GetBytes(9UI).CopyTo(prop, 4)
        BitConverter.GetBytes(3UI).CopyTo(prop, 8)
        ' Version 3 records of 18 bytes: date, index, daily, four hoppers, total.
        Dim history As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(24).Bytes
        For record As Integer = 1 To 3
            ' Records start at 0, 18 and 36.
            Dim at As Integer = (record - 1) * 18
            ' Dates run 22630–22632, the record index is at +2 and daily feed at +4 (100, 200,
            ' 300). Hopper 2 is at +8 (7, 14, 21) and the UInteger total at +14 (1000–3000).
            BitConverter.GetBytes(CUShort(22629 + record)).CopyTo(history, at)
            BitConverter.GetBytes(CUShort(record)).CopyTo(history, at + 2)
            BitConverter.GetBytes(CShort(100 * record)).CopyTo(history, at + 4)
            BitConverter.GetBytes(CShort(7 * record)).CopyTo(history, at + 8)
            BitConverter.GetBytes(CUInt(1000 * record)).CopyTo(history, at + 14)
        Next
        Dim prefs As RFS6Preferences = Preferences(RFS6_TYPES.RFS6_MULTI_LINE, 2)
        Dim index As New HistoryFeedIndexes()
        index.InitializeTable(prefs)
        ' The index table is read first, because its CurrentControllerTableIndex sets how many
        ' records each history table fetches.
        Assert.True(index.ReadData(CONTROLLER_ID, 0US))
        index.CopyData(DataDirection.READ)

        Dim feed As New HistoryFeedConsumption()
        Dim hoppers As New HistoryHopperConsumption()
        For Each table As cHistoryTable In {CType(feed, cHistoryTable), hoppers}
            ' Per table: set the index, StartReadProcess, InitializeTable, read blocks until
            ' DoneReadProcess, then DequeueData fills TableDB.
            table.CurrentControllerTableIndex = index.CurrentControllerTableIndex
            table.StartReadProcess()
            table.InitializeTable(prefs)
            Do
                Assert.True(table.ReadData(CONTROLLER_ID, 0US))
                table.ProcessReceivedBlockOfData()
            Loop Until table.DoneReadProcess()
            table.DequeueData()
        Next

        Assert.Equal({"100", "200", "300"}, feed.TableDB.AsEnumerable().Select(Function(r) CStr(r("Daily"))).ToArray())
        Assert.Equal({"1000", "2000", "3000"}, feed.TableDB.AsEnumerable().Select(Function(r) CStr(r("Total"))).ToArray())
        ' The first record's date, 22630, converted the way the table converts it.
        Assert.Equal(Utilities.FromIntToDate_DosFormat(22630S).ToShortDateString, feed.TableDB.Rows(0)("Date"))
        ' One hopper column a line; the second hopper is the Short after the first.
        Assert.Equal({"Date", "Hopper1", "Hopper2"}, hoppers.TableDB.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).Where(Function(n) n <> "RecordIndex").ToArray())
        Assert.Equal({"7", "14", "21"}, hoppers.TableDB.AsEnumerable().Select(Function(r) CStr(r("Hopper2"))).ToArray())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The client disconnects before the server stops. A failed folder delete is swallowed, so
        ' teardown never throws because of it.
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
