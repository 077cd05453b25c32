' Runs the RSW2 tables against a ControllerStandIn server holding controller 7 of type 4, whose
' tables are seeded from hex Data strings in the constructor. Each test builds a table with
' Preferences, which returns an Rsw2Preferences bound to the live MessageAssembly, with GP type,
' version 1, a size and a unit. A test may change the version before InitializeTable. Tables are
' read and copied FromController, shown in a grid through ShowTable when cells are checked, and
' sent back through UpdateStruct, CopyData and TransmitData, with StoredBytes showing the result.
' One events manager, the connection and a temp folder are shared per test instance and released
' in Dispose.
Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports RSW2_Tables
Imports SolnoLio
Imports Xunit

''' <summary>
''' The RSW2 tables read and write the controller stand-in's bytes through CommunicationManager's
''' MessageAssembly, handed to them in the preferences set as cControl_Rsw2 hands its
''' Rsw2TablesPreferencesInitiatorObj (RSW2Type, the table's version and size).
''' </summary>
<Collection("WinForms")>
Public Class RSW2TablesTests
    Implements IDisposable

    ''' <summary>
    ''' Must equal the Controller ID in the constructor's configuration, because ReadData,
    ''' TransmitData and StoredBytes all use it.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 7

    ''' <summary>
    ''' The fields cControl_Rsw2's configurator adds to TablesPreferencesInitiator that the tables read.
    ''' </summary>
    Public Class Rsw2Preferences
        Inherits TablesPreferencesInitiator
        ''' <summary>
        ''' Set to RSW2_TYPES.GP by Preferences for every test.
        ''' </summary>
        Public RSW2Type As Byte
        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub
    End Class

    ''' <summary>
    ''' A new folder for each test instance, deleted in Dispose.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "rsw2_" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Unlike the RSC2 tests, a single events manager serves both the connection and every
    ''' preferences set.
    ''' </summary>
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Feed time line 1: 06:00 to 07:00 (360, 420), on 5, off 10. Feed 1 per pulse: 0.5 kg.
        ' Breeder system parameters: Min_Fill 500, Low_Limit1 1000, Low_Limit2 2000, Resume 3,
        ' Midnight 4, kg, Auger_rate, Food_pulse, Min_portion, Stop_diff, then Max_auger_time 120.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="4" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000005020700"/>
                    <Table Command="56" Size="60" Data="6801A401050A"/>
                    <Table Command="20" Size="4" Data="0000003F"/>
                    <Table Command="79" Size="40" Data=<%= BreederSystemBytes() %>/>
                    <Table Command="26" Size="120" RecordSize="12"/>
                    <Table Command="44" Size="26" Data="00000000000000000000000096005000A00FB80B000100000101"/>
                </Controller>
            </ControllerStandIn>)
        ' The server must be listening before ConnectedToStandIn connects to its port.
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' The layout is three Singles (12 bytes), the bytes 3, 4, 0 (3), four Singles (16), a UShort
    ''' 120 (2) and five more bytes (5), which makes 38. Two zero bytes pad it to the table's 40.
    ''' The result is returned as hex with no dashes, the form that the Data attribute takes.
    ''' </summary>
    Private Shared Function BreederSystemBytes() As String
        Dim bytes As New List(Of Byte)
        For Each value As Single In {500, 1000, 2000}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        bytes.AddRange({3, 4, 0})
        For Each value As Single In {100, 1.5F, 2, 0.5F}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        bytes.AddRange(BitConverter.GetBytes(CUShort(120)))
        bytes.AddRange({0, 1, 0, 7, 9})
        ' A VB array bound is the upper index, so New Byte(40 − 38 − 1) has 2 elements.
        bytes.AddRange(New Byte(40 - bytes.Count - 1) {})
        Return BitConverter.ToString(bytes.ToArray()).Replace("-", "")
    End Function

    ''' <summary>
    ''' Table_Version is 1 and the language collection is empty. A test that needs another layout
    ''' changes the version on the returned set before InitializeTable.
    ''' </summary>
    Private Function Preferences(ByVal size As Integer, Optional ByVal weight As WeightUnits = WeightUnits.Kilo) As Rsw2Preferences
        Dim prefs As New Rsw2Preferences(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.RSW2Type = RSW2_TYPES.GP
        prefs.Table_Version = 1
        prefs.TableSize = size
        prefs.WeightUnit = weight
        Return prefs
    End Function

    ''' <summary>
    ''' As the program shows a table: the table's rows and columns in a datagridTable whose
    ''' DataTable is the grid's source, then the table prepares the grid.
    ''' </summary>
    Private Shared Function ShowTable(ByVal table As cTable, ByRef dg_display As datagridDisplay) As datagridTable
        ' The rows and columns come from the structure and must exist before the values are
        ' converted into them. The BindingContext lets a grid that is not on a form bind its
        ' DataSource.
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Dim grid As New DataGridView()
        grid.DataSource = dg_table.GetDataTable
        grid.BindingContext = New BindingContext()
        dg_display = New datagridDisplay()
        dg_display.Initialize(grid)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        Return dg_table
    End Function

    Private Function StoredBytes(ByVal command As Integer) As Byte()
        Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    <Fact>
    Public Sub MainScreenReadsTheFeedAndSiloValues()
        ' Version 3: the alarm part (12 bytes), daily feed 150 and 80, silo 4000 and 3000, mode,
        ' auger 1 on, auger 2 off, alarm, feed by quantity and feed cycle on.
        Dim prefs As Rsw2Preferences = Preferences(26)
        ' The version is raised before InitializeTable so the table uses the version 3 layout of
        ' the 26-byte table 44. On this path ReadMainScreen is asserted to return 0.
        prefs.Table_Version = 3
        Dim table As New MainScreen()
        table.InitializeTable(prefs)

        Assert.Equal(0, table.ReadMainScreen(CONTROLLER_ID, False))
        table.CopyData(DataDirection.FromController)

        Assert.Equal({150.0F, 80.0F, 4000.0F, 3000.0F}, {table.DailyFeed1, table.DailyFeed2, CSng(table.Silo1), CSng(table.Silo2)})
        Assert.True(table.Feed_By_Qty)
        Assert.True(table.RSW2Feed_Cycle)
    End Sub

    <Fact>
    Public Sub TestVersionReadsMajorMinorAndRevisionAsTheConnectDoes()
        ' Bytes 4, 3, 2 of the version table: 7, 2, 5 (the house's tab reads 7.02 from the same bytes).
        Dim table As New TestDisplayVersion()
        table.InitializeTable(Preferences(6))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromController)
        Dim dg_display As datagridDisplay = Nothing
        ' Minor 2 and revision 5 are padded to two digits, so major 7 reads as 7.02r05.
        Assert.Equal("7.02r05", CStr(ShowTable(table, dg_display)(0, 1)))
    End Sub

    <Fact>
    Public Sub FeedTimeShowsTheControllersLinesAndSendsAnEditedTimeBack()
        Dim table As New ControlFeedTime()
        table.InitializeTable(Preferences(60))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromController)
        Dim dg_display As datagridDisplay = Nothing
        Dim dg_table As datagridTable = ShowTable(table, dg_display)

        ' Columns 1 to 4 of row 0 are start, end, on and off. The start is 360 minutes, shown as
        ' 06:00.
        Assert.Equal({"06:00", "07:00", "5", "10"}, {1, 2, 3, 4}.Select(Function(col) CStr(dg_table(0, col))).ToArray())

        ' "0930" is written as 09:30; a feeder time that isn't a number goes back to the last one.
        dg_table(0, 1) = "0930"
        table.ValueValidation(0, 1, dg_table)
        dg_table(0, 4) = "ten"
        ' A non-numeric entry falls back to the value the cell held before, 10.
        table.ValueValidation(0, 4, dg_table)
        Assert.Equal("09:30", CStr(dg_table(0, 1)))
        Assert.Equal("10", CStr(dg_table(0, 4)))

        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' &H3A + 2 × 256 = 570 minutes, which is 09:30. &HA4 + 1 × 256 = 420, the unchanged 07:00.
        ' On 5 and off 10 also stay as they were.
        Assert.Equal(New Byte() {&H3A, 2, &HA4, 1, 5, 10, 0}, StoredBytes(56).Take(7).ToArray())
    End Sub

    <Fact>
    Public Sub ANumberOutOfItsRangeIsPutBackToTheLastAcceptedValue()
        ' Nothing is read here: the grid is built straight from the structure after
        ' InitializeTable. The first ValueValidation makes "500" the last accepted value.
        Dim table As New ControlAugerTime()
        table.InitializeTable(Preferences(4))
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        dg_table(0, 1) = "500"
        table.ValueValidation(0, 1, dg_table)
        dg_table(0, 1) = "12-"
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal("500", CStr(dg_table(0, 1)))

        ' Past 999 minutes: the message is shown (and closed here) and 500 comes back.
        dg_table(0, 1) = "1000"
        ' The closer has to be armed before the call, because ValueValidation blocks while its
        ' message box is open.
        CloseMessageWhenShown()
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal("500", CStr(dg_table(0, 1)))
    End Sub

    ''' <summary>
    ''' Closes the message box that the next validation shows, from the box's own message loop.
    ''' </summary>
    Private Shared Sub CloseMessageWhenShown()
        ' The timer stops itself when it closes the first modal form it finds.
        Dim timer As New System.Windows.Forms.Timer() With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                       If form.Modal Then
                                           timer.Stop()
                                           form.Close()
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    <Fact>
    Public Sub FeedPerPulseIsShownInPoundsAndSentBackInKilos()
        Dim table As New Feed1PerPulse()
        table.InitializeTable(Preferences(4, WeightUnits.Pound))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromController)
        Dim dg_display As datagridDisplay = Nothing
        Dim dg_table As datagridTable = ShowTable(table, dg_display)

        ' 0.5 kg a pulse is 1.10 lb.
        Assert.Equal("1.10", CStr(dg_table(0, 1)))

        ' 2.2026 lb ÷ 2.2026 = 1 kg, stored as a Single in the first 4 bytes of table 20 and
        ' checked to 4 decimals.
        dg_table(0, 1) = "2.2026"
        table.ValueValidation(0, 1, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(1.0F, BitConverter.ToSingle(StoredBytes(20), 0), 4)
    End Sub

    <Fact>
    Public Sub BreederSystemParametersReadEachFieldAfterTheOneBefore()
        Dim table As New ControlSystemParameterBre()
        table.InitializeTable(Preferences(40))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromController)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        ' Min_Fill, Resume_Time, Max_auger_time, Low_Limit2, Midnight, Stop_diff_correction.
        Assert.Equal({"500", "3", "120", "2000", "4", "9"},
                     {1, 2, 4, 6, 8, 13}.Select(Function(row) CStr(dg_table(row, 1))).ToArray())
    End Sub

    <Fact>
    Public Sub BreederGrowthDayAndFlockShowsTheGrowthDayReadAndSendsItBack()
        ' Version 4: flock number 12 (four bytes), then growth day 35.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(17) = New ControllerStandIn.Table With {.Command = 17, .Bytes = New Byte() {12, 0, 0, 0, 35, 0}}
        Dim prefs As Rsw2Preferences = Preferences(6)
        prefs.Table_Version = 4
        Dim table As New ManagmentGrowthDayFlockBreeder()
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromController)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal({"35", "12"}, {CStr(dg_table(0, 1)), CStr(dg_table(1, 1))})

        ' No display is passed to UpdateStruct. The unedited values must come back as the same 6
        ' bytes.
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(New Byte() {12, 0, 0, 0, 35, 0}, StoredBytes(17))
    End Sub

    <Fact>
    Public Sub SiloFillingHistoryReadsTheRecordsThePCHasNotGot()
        ' 12-byte records: DOS clock, record index, growth day, filling, inventory.
        Dim history As Byte() = StoredBytes(26)
        For record As Integer = 0 To 4
            Dim bytes As New List(Of Byte)(BitConverter.GetBytes(CUInt(&H586E6000UI + record)))
            bytes.AddRange(BitConverter.GetBytes(CUShort(record + 1)))
            bytes.AddRange(BitConverter.GetBytes(CShort(20 + record)))
            bytes.AddRange(BitConverter.GetBytes(CShort(1000 * (record + 1))))
            bytes.AddRange(BitConverter.GetBytes(CShort(5000 + record)))
            bytes.CopyTo(history, record * 12)
        Next
        Dim table As New HistorySiloFillingNew()
        ' PCTableIndex 3 with the controller at 5 reads records 3 to 5. Their fillings are 3000 to
        ' 5000 and their inventories 5002 to 5004.
        table.PCTableIndex = 3
        table.CurrentControllerTableIndex = 5
        table.StartReadProcess()
        table.InitializeTable(Preferences(0))

        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        ' The PC held records 1 and 2: records 3 to 5 of the controller's five are read.
        Assert.Equal({"3000", "4000", "5000"}, table.TableDB.AsEnumerable().Select(Function(r) CStr(r("Filling"))).ToArray())
        Assert.Equal({"5002", "5003", "5004"}, table.TableDB.AsEnumerable().Select(Function(r) CStr(r("Inventory"))).ToArray())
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

End Class
