' Runs the RSC2 scale tables end to end against a ControllerStandIn server on the loopback
' address, holding one controller with ID 3. Each test seeds a table's raw bytes through
' TableBytes and builds the table with Preferences, which carries the connection's
' MessageAssembly. Settings tables are then read and shown through Open, edited with
' ValueValidation, and sent back with UpdateStruct, CopyData and TransmitData, after which the
' test checks the bytes the server holds. History tables instead loop ReadData and
' ProcessReceivedBlockOfData until DoneReadProcess, then inspect TableDB. The server, the
' connection and a temp folder are made per test instance in the constructor and released in
' Dispose.
Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports RSC2_Tables
Imports Xunit

''' <summary>
''' The RSC2 scale tables, as a caller uses the library: each table gets a preferences set whose
''' CommunicationMessageAssembly talks to the controller stand-in (an RSC2 broiler, type 10).
''' </summary>
<Collection("WinForms")>
Public Class RSC2Tests
    Implements IDisposable

    ''' <summary>
    ''' Must equal the Controller ID in the constructor's configuration, because TableBytes and
    ''' every ReadData and TransmitData call address the controller by this value.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 3
    ''' <summary>
    ''' Command numbers of the tables, matching the Table Command attributes that the constructor
    ''' configures.
    ''' </summary>
    Private Const MAIN_SCREEN As Integer = 10
    Private Const SYSTEM_PARAMETER As Integer = 13
    Private Const SYSTEM As Integer = 14
    Private Const CURVE As Integer = 17
    Private Const REFERENCE As Integer = 21
    Private Const HISTORY As Integer = 25
    Private Const HISTORY_BREEDER As Integer = 26

    ''' <summary>
    ''' The GUID makes a new folder for each test instance, so runs never share the files the
    ''' CommunicationManager writes there. Dispose deletes it.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "rsc2_" & Guid.NewGuid().ToString("N"))
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Port 0 lets the server take any free port, which Connect later reads back from
        ' m_objStandIn.Port. Each Size is the byte count a test must fill. The main screen's 42 is
        ' 1 + 2 + 2 + 2 × (1 + 8 × 2) + 3. History holds 120 / 12 = 10 records, and the breeder
        ' history holds 60 / 20 = 3.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="3" Type="10" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="10" Size="42"/>
                    <Table Command="13" Size="6"/>
                    <Table Command="14" Size="8"/>
                    <Table Command="17" Size="284"/>
                    <Table Command="21" Size="4"/>
                    <Table Command="25" Size="120" RecordSize="12"/>
                    <Table Command="26" Size="60" RecordSize="20"/>
                </Controller>
            </ControllerStandIn>)
        ' Start has to come before Connect, because the port Connect uses is known only once the
        ' server is listening.
        m_objStandIn.Start()
        Dim eErrorCode As CommunicationErrorCodes
        ' Uses the Internet transporter, with result callbacks that do nothing. The folder is
        ' passed with a trailing separator.
        m_objCommunication = New CommunicationManager(Protocols.VelvonoNetProtocol, TransportersType.Internet, 3000,
            Sub(Result) Return, Nothing, Sub(Result) Return, New clsEventsManager(), m_strFolder & Path.DirectorySeparatorChar,
            "", "", "", eErrorCode, Nothing, 255, 90000, "COM1", 9600, Handshake.None, "", 1024, "", "", "")
        m_objCommunication.Connect(90000, "COM1", 9600, Handshake.None, "", "", 1024, "", "", "127.0.0.1", "", m_objStandIn.Port)
    End Sub

    ''' <summary>
    ''' The client disconnects before the server stops. Any exception from deleting the folder is
    ''' caught, so cleanup never fails a test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gets or replaces the whole byte array of one table of controller 3 on the server. Setting it
    ''' before a read seeds what the table receives, and reading it after TransmitData shows what
    ''' was sent.
    ''' </summary>
    Private Property TableBytes(command As Integer) As Byte()
        Get
            Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
        End Get
        Set(value As Byte())
            m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes = value
        End Set
    End Property

    ''' <summary>
    ''' Each call makes a new preferences set with its own events manager, bound to the live
    ''' MessageAssembly. Each language entry gets the key, the English text and an empty third
    ''' string, and is added under its key. These are the labels the tests assert: for example,
    ''' alarm byte 1 shows as "On" and scale type 3 as "Pullets F".
    ''' </summary>
    Private Function Preferences(size As Integer, Optional unit As WeightUnits = WeightUnits.KG) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = New clsEventsManager()
        prefs.TableSize = size
        prefs.WeightUnit = unit
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each pair As String() In {New String() {"RSC2_ScaleType3", "Pullets F"}, New String() {"RSC2_OFF_ON1", "On"},
                                      New String() {"RSC2_UpperRange", "Upper range"}, New String() {"RSC2_KG_LB0", "Kg"},
                                      New String() {"RSC2_KG_LB1", "Lb"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            words.Add(word, pair(0))
        Next
        prefs.LangCollection = words
        Return prefs
    End Function

    ''' <summary>
    ''' As the program opens a settings table: read, bytes to the structure, the structure to the
    ''' grid's table, and the grid prepared by the table.
    ''' </summary>
    Private Function Open(table As cTable, size As Integer, ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay,
                          Optional unit As WeightUnits = WeightUnits.KG) As cTable
        ' The order matters because each step uses the previous one. The structure is filled from
        ' the read buffer, its shape gives the rows and columns, and those must exist before
        ' values are converted into them. The read is asserted, so a failed exchange stops the
        ' test here.
        table.InitializeTable(Preferences(size, unit))
        table.SetDateFormat()
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        dg_table = New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        ' A grid that is not on a form has no BindingContext, so one is given here for the
        ' DataSource to produce rows. Turning off AllowUserToAddRows keeps the grid to the table's
        ' own rows.
        Dim grid As New DataGridView()
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        grid.BindingContext = New BindingContext()
        Dim dgFormat As New datagridFormat()
        dgFormat.Initialize(dg_table.GetDataTable)
        dg_display = New datagridDisplay(grid, New Label(), dgFormat)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        Return table
    End Function

    ''' <summary>
    ''' Runs action and closes each message box it shows (the range message of a rejected value);
    ''' returns how many were shown.
    ''' </summary>
    Private Shared Function MessagesShown(action As Action) As Integer
        ' The WinForms timer ticks on the test thread only while a message loop runs, which is the
        ' modal box's loop during action. Each tick closes and counts every modal form that is
        ' open. When action shows no box, no tick runs and the result stays 0. Disposing the timer
        ' at End Using stops it.
        Dim shown As Integer = 0
        Using timer As New Timer() With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                                           box.Close()
                                           shown += 1
                                       Next
                                   End Sub
            timer.Start()
            action()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub MainScreenReadsEveryFieldInTheControllersOrder()
        ' Layout, 42 bytes: alarm byte 1, time 615 minutes (10 × 60 + 15 = 10:15) and growth day
        ' 21 as little-endian Shorts, two scale blocks of a type byte plus eight Shorts, and three
        ' curve bytes.
        Dim bytes As New List(Of Byte)({1})
        bytes.AddRange(BitConverter.GetBytes(615S))        ' time 10:15
        bytes.AddRange(BitConverter.GetBytes(21S))         ' growth day
        ' The asserts fix the order of the eight Shorts: average, reference, count, SD,
        ' uniformity, daily gain, CV, last weight. Weights are thousandths, so 2350 becomes 2.35,
        ' 210 becomes 0.21, -50 becomes -0.05 and -120 becomes -0.12. Count 150, uniformity 82 and
        ' CV 9 stay whole numbers.
        For Each scale As Short() In {New Short() {3, 2350, 2400, 150, 210, 82, -50, 9, -120}, New Short() {0, 1000, 1100, 10, 0, 0, 0, 0, 0}}
            bytes.Add(CByte(scale(0)))
            For i As Integer = 1 To 8
                bytes.AddRange(BitConverter.GetBytes(scale(i)))
            Next
        Next
        bytes.AddRange({1, 0, 2})
        TableBytes(MAIN_SCREEN) = bytes.ToArray()
        Dim screen As New MainScreen()
        ' Size 0 is passed, yet TableSize is asserted as 42, so the main screen fixes its own size
        ' in InitializeTable.
        screen.InitializeTable(Preferences(0))

        Assert.Equal(42, screen.TableSize)
        Assert.True(screen.ReadData(CONTROLLER_ID, 0US))
        screen.CopyData(DataDirection.FromBufferToTable)

        Assert.Equal({"On", "10:15", "Pullets F"}, {screen.AlarmStatus, screen.ttime, screen(10)})
        Assert.Equal(21, screen.Growth_Day)
        Assert.Equal({2.35F, 2.4F, 0.21F, -0.05F, -0.12F, 1.0F},
                     {screen.AvWeight_1, screen.ReferenceWeight_1, screen.S_D_1, screen.Daily_Gain_1, screen.LastWeight_1, screen.AvWeight_2})
        Assert.Equal({150US, 82US, 9US, 10US}, {screen.NoOfWeights_1, screen.Uniformity_1, screen.C_V_1, screen.NoOfWeights_2})
        Assert.Equal({1, 0, 2}, {CInt(screen.Curve), CInt(screen.CurveBreScale1), CInt(screen.CurveBreScale2)})
    End Sub

    <Fact>
    Public Sub SystemParameterBytesGoToTheGridAndTheEditBackWithCountKept()
        ' Three little-endian Shorts: 80, 20 and 7. Only the first two appear in the checked
        ' cells, so the final bytes show that the untouched 7 survives the round trip while 20
        ' becomes 35.
        TableBytes(SYSTEM_PARAMETER) = {80, 0, 20, 0, 7, 0}
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As cTable = Open(New SystemParameter(), 6, dg_table, dg_display)

        ' Column 0 holds the label found under RSC2_UpperRange, and column 1 holds the values.
        Assert.Equal("Upper range", dg_table(0, 0))
        Assert.Equal({80, 20}, {CInt(dg_table(0, 1)), CInt(dg_table(1, 1))})

        dg_table(1, 1) = "35"
        table.ValueValidation(1, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        ' The server's copy is zeroed first, so the last assertion can only pass on bytes that
        ' TransmitData actually sent.
        TableBytes(SYSTEM_PARAMETER) = New Byte(5) {}
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Assert.Equal(New Byte() {80, 0, 35, 0, 7, 0}, TableBytes(SYSTEM_PARAMETER))
    End Sub

    <Fact>
    Public Sub RangeValidationRevertsEmptyAndOutOfRangeEntriesToTheLastAccepted()
        TableBytes(SYSTEM_PARAMETER) = {80, 0, 20, 0, 0, 0}
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As cTable = Open(New SystemParameter(), 6, dg_table, dg_display)

        ' 100 is the top of the range and passes silently. It also becomes the value that a later
        ' rejected entry falls back to.
        dg_table(0, 1) = "100"
        Assert.Equal(0, MessagesShown(Sub() table.ValueValidation(0, 1, dg_table)))
        Assert.Equal("100", CStr(dg_table(0, 1)))

        ' Above 100: the range is shown and the last accepted value (100, not 80) comes back.
        dg_table(0, 1) = "101"
        Assert.Equal(1, MessagesShown(Sub() table.ValueValidation(0, 1, dg_table)))
        Assert.Equal("100", CStr(dg_table(0, 1)))

        ' Emptied: back without a message.
        dg_table(1, 1) = ""
        Assert.Equal(0, MessagesShown(Sub() table.ValueValidation(1, 1, dg_table)))
        Assert.Equal(20, CInt(dg_table(1, 1)))
    End Sub

    <Fact>
    Public Sub CurveShowsDaysAndWeightsInThousandthsConvertedToTheUnit()
        ' Day 7 at offset 4 and 2450 at offset 6 appear in row 1. Rows are therefore 4 bytes each
        ' (a UShort day and a UShort weight), and 284 / 4 = 71 rows.
        Dim bytes(283) As Byte
        Array.Copy(BitConverter.GetBytes(7US), 0, bytes, 4, 2)
        Array.Copy(BitConverter.GetBytes(2450US), 0, bytes, 6, 2)
        TableBytes(CURVE) = bytes
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Open(New Curve(), 284, dg_table, dg_display, WeightUnits.LB)

        ' 2450 thousandths is 2.45 kg, and 2.45 × 2.2026 = 5.396, shown to two decimals as 5.40.
        Assert.Equal(71, dg_table.GetDataTable.Rows.Count)
        Assert.Equal(7, CInt(dg_table(1, 0)))
        ' 2.45 kg in pounds (2.2026 per kilo); the curve can't be edited.
        Assert.Equal("5.40", CStr(dg_table(1, 1)))
        Assert.True(dg_display.TheDataGrid.ReadOnly)
    End Sub

    <Fact>
    Public Sub ReferenceWeightIsEditedInTheUnitShownAndSentInThousandthsOfAKilo()
        ' The reference is a Single in thousandths of a kilo: 2250 is 2.25 kg, and 2.25 × 2.2026 =
        ' 4.956, shown as 4.96 lb.
        TableBytes(REFERENCE) = BitConverter.GetBytes(2250.0F)
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As cTable = Open(New ReferenceBroCurve(), 4, dg_table, dg_display, WeightUnits.LB)
        Assert.Equal("4.96", CStr(dg_table(0, 1)))

        ' The limit of 30 kg is 66.08 lb: 60 lb passes, 70 lb is refused.
        dg_table(0, 1) = "70"
        Assert.Equal(1, MessagesShown(Sub() table.ValueValidation(0, 1, dg_table)))
        Assert.Equal("4.96", CStr(dg_table(0, 1)))
        dg_table(0, 1) = "60"
        Assert.Equal(0, MessagesShown(Sub() table.ValueValidation(0, 1, dg_table)))

        ' 60 lb is sent as 60 / 2.2026 = 27.24 kg, stored as about 27240.5 thousandths. The
        ' assertion allows one decimal of difference.
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(60000 / 2.2026, BitConverter.ToSingle(TableBytes(REFERENCE), 0), 1)
    End Sub

    <Fact>
    Public Sub SystemTimeIsCheckedAndDateTimeAndUnitAreSentFromTheGrid()
        ' 08:00, 5 March 2026, weekday 4, pounds.
        TableBytes(SYSTEM) = {224, 1, 5, 3, 26, 4, 1, 0}
        ' Byte layout: minutes as a UShort (224 + 1 × 256 = 480, so 08:00), day, month, two-digit
        ' year, weekday, unit (1 shows as "Lb" from RSC2_KG_LB1), and a final byte.
        Dim dg_table As datagridTable = Nothing, dg_display As datagridDisplay = Nothing
        Dim table As cTable = Open(New SystemBro(), 8, dg_table, dg_display)
        Assert.Equal("Lb", CStr(dg_table(0, 1)))
        Assert.Equal(String.Format("{0:dd-MMM-yyyy}", New Date(2026, 3, 5)), CStr(dg_table(1, 1)))
        Assert.Equal("08:00", CStr(dg_table(2, 1)))

        ' A time typed as digits is written as HH:MM; one past 23:59 is refused and goes back.
        dg_table(2, 1) = "0930"
        Assert.Equal(0, MessagesShown(Sub() table.ValueValidation(2, 1, dg_table)))
        Assert.Equal("09:30", CStr(dg_table(2, 1)))
        dg_table(2, 1) = "2575"
        Assert.Equal(1, MessagesShown(Sub() table.ValueValidation(2, 1, dg_table)))
        Assert.Equal("09:30", CStr(dg_table(2, 1)))

        ' The unit is changed through dg_display, not through the table cell, and 0 is sent as Kg.
        ' In the expected bytes, 58 + 2 × 256 = 570 minutes (09:30), and 31, 1, 27 is the new
        ' date. The weekday byte keeps the 4 that was read.
        dg_display(0, 1) = 0
        dg_table(1, 1) = String.Format("{0:dd-MMM-yyyy}", New Date(2027, 1, 31))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(New Byte() {58, 2, 31, 1, 27, 4, 0, 0}, TableBytes(SYSTEM))
    End Sub

    <Fact>
    Public Sub HistoryReadsItsRecordsAndGivesEachDayItsGain()
        ' Each 12-byte record holds a UShort index (1 to 4), a Short growth day (20 to 23), a
        ' UShort average weight, a UShort count, a Short SD, then CV and uniformity bytes. The
        ' rest of the 120 bytes stays zero.
        Dim bytes(119) As Byte
        For i As Integer = 0 To 3
            Dim record As New List(Of Byte)
            record.AddRange(BitConverter.GetBytes(CUShort(i + 1)))
            record.AddRange(BitConverter.GetBytes(CShort(20 + i)))
            record.AddRange(BitConverter.GetBytes(New UShort() {1200, 1350, 1500, 1450}(i)))
            record.AddRange(BitConverter.GetBytes(CUShort(100 + i)))
            record.AddRange(BitConverter.GetBytes(95S))
            record.AddRange({8, 80})
            record.CopyTo(bytes, i * 12)
        Next
        TableBytes(HISTORY) = bytes
        Dim table As New HistoryRSC2()
        ' With PCTableIndex 2 and the controller at index 4, only records 2 to 4 come back. Their
        ' growth days are 21 to 23, as asserted below.
        table.PCTableIndex = 2
        table.CurrentControllerTableIndex = 4
        table.StartReadProcess()
        table.InitializeTable(Preferences(0))

        ' Each pass reads one block and processes it, and DoneReadProcess ends the loop.
        ' DequeueData then moves the processed rows into TableDB.
        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        ' The PC held record 1 (its next is 2): records 2 to 4 are read. The first gain read is the
        ' whole weight, then the difference from the day before (a loss below zero).
        Dim rows = table.TableDB.AsEnumerable()
        Assert.Equal({"21", "22", "23"}, rows.Select(Function(r) CStr(r("GrowthDay"))).ToArray())
        Assert.Equal({"1.350", "1.500", "1.450"}, rows.Select(Function(r) CStr(r("AverageWeights"))).ToArray())
        ' 1350 is the first row's whole weight. Then 1500 − 1350 = 150 and 1450 − 1500 = −50
        ' thousandths give 0.150 and −0.050.
        Assert.Equal({"1.350", "0.150", "-0.050"}, rows.Select(Function(r) CStr(r("Gain"))).ToArray())
        Assert.Equal({"0.095", "8", "80", "102"}, {CStr(rows.ElementAt(1)("SD")), CStr(rows.ElementAt(1)("CV")), CStr(rows.ElementAt(1)("Uniformity")), CStr(rows.ElementAt(1)("NumOfWeight"))})

        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.ConvertDataFromStructureToDataTable(dg_table)
        ' The grid leaves out the RecordIndex kept in TableDB and shows 7 columns.
        Assert.False(dg_table.GetDataTable.Columns.Contains("RecordIndex"))
        Assert.Equal(7, dg_table.GetDataTable.Columns.Count)
    End Sub

    <Fact>
    Public Sub BreederHistoryStartsEachScalesGainAtDayZero()
        ' Days 0 to 2: scale 1 weighs 40, 95, 160 g; scale 2 weighs 50, 45 (a loss), 120 g.
        Dim bytes As New List(Of Byte)
        ' Each 20-byte record is an index and a day, then per scale a weight, count 30, SD 4, and
        ' bytes 10 and 90. That is 2 + 2 + 2 × 8 = 20, filling the 60-byte table with three
        ' records.
        For day As Integer = 0 To 2
            bytes.AddRange(BitConverter.GetBytes(CUShort(day + 1)))
            bytes.AddRange(BitConverter.GetBytes(CShort(day)))
            For Each weight As UShort In {New UShort() {40, 95, 160}(day), New UShort() {50, 45, 120}(day)}
                bytes.AddRange(BitConverter.GetBytes(weight))
                bytes.AddRange(BitConverter.GetBytes(CUShort(30)))
                bytes.AddRange(BitConverter.GetBytes(4S))
                bytes.AddRange({10, 90})
            Next
        Next
        TableBytes(HISTORY_BREEDER) = bytes.ToArray()
        Dim table As New HistoryRSC2Bre()
        ' PCTableIndex 1 with the controller at 3 reads all three records, days 0 to 2.
        table.PCTableIndex = 1
        table.CurrentControllerTableIndex = 3
        table.StartReadProcess()
        table.InitializeTable(Preferences(0))

        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        Dim rows = table.TableDB.AsEnumerable()
        ' Day 0 gives 0.000 even though the weights are 40 and 50 g. Later days subtract: 95 − 40
        ' = 55 and 160 − 95 = 65 for scale 1, and 45 − 50 = −5 and 120 − 45 = 75 for scale 2.
        Assert.Equal({"0.000", "0.055", "0.065"}, rows.Select(Function(r) CStr(r("Gain1"))).ToArray())
        Assert.Equal({"0.000", "-0.005", "0.075"}, rows.Select(Function(r) CStr(r("Gain2"))).ToArray())
        Assert.Equal({"0.120", "30", "90"}, {CStr(rows.ElementAt(2)("AverageWeights2")), CStr(rows.ElementAt(2)("NumOfWeight2")), CStr(rows.ElementAt(2)("Uniformity2"))})
    End Sub

    <Fact>
    Public Sub BreederHistoryFromALaterDayGivesEachRecordItsGain()
        ' Days 20 and 21: scale 1 weighs 900 and 960 g, scale 2 800 and 870 g.
        Dim bytes As New List(Of Byte)
        ' Records 1 and 2 carry days 20 and 21. The six bytes per scale are count 30 and SD 4 as
        ' little-endian words, then 10 and 90.
        For day As Integer = 20 To 21
            bytes.AddRange(BitConverter.GetBytes(CUShort(day - 19)))
            bytes.AddRange(BitConverter.GetBytes(CShort(day)))
            For Each weight As UShort In {New UShort() {900, 960}(day - 20), New UShort() {800, 870}(day - 20)}
                bytes.AddRange(BitConverter.GetBytes(weight))
                bytes.AddRange({30, 0, 4, 0, 10, 90})
            Next
        Next
        TableBytes(HISTORY_BREEDER) = bytes.ToArray()
        Dim table As New HistoryRSC2Bre()
        table.PCTableIndex = 1
        table.CurrentControllerTableIndex = 2
        table.StartReadProcess()
        table.InitializeTable(Preferences(0))

        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        ' The first record read has no day before it: its gain is its whole weight.
        Dim rows = table.TableDB.AsEnumerable()
        ' Unlike day 0, the first record here gives its full weight: 900 and 800 g. The second
        ' gives 960 − 900 = 60 and 870 − 800 = 70 thousandths.
        Assert.Equal({"0.900", "0.060"}, rows.Select(Function(r) CStr(r("Gain1"))).ToArray())
        Assert.Equal({"0.800", "0.070"}, rows.Select(Function(r) CStr(r("Gain2"))).ToArray())
    End Sub

End Class
