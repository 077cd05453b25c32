' Tests that the 4.09 controller tables read their bytes from a ControllerStandIn.StandIn, show
' them in a datagridTable, validate edits and send them back. xUnit builds a new instance for each
' test, so the constructor starts a fresh StandIn and connection and Dispose tears them down every
' time. Each test writes raw bytes into one StandIn table, builds a table object with Preferences,
' and calls ReadData and then CopyData before asserting on the table or on its grid from
' ShownTable. The feeding plan test goes the other way: UpdateStruct, CopyData(TO_BYTES) and
' TransmitData, then it checks the StandIn's bytes.
Imports System.IO
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit
Imports Relays = Controller_409_Tables.modConsts.Relays

''' <summary>
''' The 4.09 tables read from and send to the controller stand-in through CommunicationManager's
''' MessageAssembly, handed over in the preferences set as cControl_409 hands it.
''' </summary>
Public Class Controller409Tests
    Implements IDisposable

    ''' <summary>
    ''' Must equal the Controller ID in the StandIn XML, or Bytes and ReadData look up a controller
    ''' that does not exist.
    ''' </summary>
    Private Const CONTROLLER_ID As Byte = 9
    ''' <summary>
    ''' Each command/size constant pair must match a Table element in the StandIn XML, because the
    ''' tests write byte arrays of exactly these sizes.
    ''' </summary>
    Private Const RECEIVE_ONCE As Integer = 144
    Private Const RECEIVE_ONCE_SIZE As Integer = 160
    Private Const SCALE_LAYOUT As Integer = 56
    Private Const TEMP_DEFINITION As Integer = 53
    ''' <summary>
    ''' 145 * 6 = 870, the Size given for command 53 in the StandIn XML.
    ''' </summary>
    Private Const TEMP_DEFINITION_SIZE As Integer = 145 * 6
    Private Const SYS_FEED_PLAN As Integer = 171
    Private Const SYS_FEED_PLAN_SIZE As Integer = 28
    Private Const FEEDING_PLAN As Integer = 173
    ''' <summary>
    ''' 20 * 9 = 180; each feeding plan row the test writes takes 9 bytes (Short 2 + Single 4 +
    ''' three Byte shares).
    ''' </summary>
    Private Const FEEDING_PLAN_SIZE As Integer = 20 * 9

    ''' <summary>
    ''' As cControl_409.PP4_09TablesPreferencesInitiatorObj: the values ReceiveOnce_Lite read,
    ''' handed to each table by name.
    ''' </summary>
    Private Class PP409Preferences
        Inherits TablesPreferencesInitiator
        ''' <summary>
        ''' Set by Preferences; memoryVersion defaults to 0, and the feed plan tests pass 3 and 4 to
        ''' get different row layouts.
        ''' </summary>
        Public MemoryVersion As Short
        Public NofAnalogInputCards As Integer

        ''' <summary>
        ''' MessageAssembly comes from the connected CommunicationManager, so tables built with
        ''' these preferences talk to the StandIn.
        ''' </summary>
        Public Sub New(MessageAssembly As Object)
            MyBase.New(MessageAssembly)
        End Sub
    End Class

    ''' <summary>
    ''' A unique temp folder for each test instance, so parallel or repeated runs never share files.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c409_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    ''' <summary>
    ''' The folder is created before connecting because ConnectedToStandIn is handed it.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="9" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="144" Size="160"/>
                    <Table Command="56" Size="4"/>
                    <Table Command="53" Size="870"/>
                    <Table Command="171" Size="28"/>
                    <Table Command="173" Size="180"/>
                </Controller>
            </ControllerStandIn>)
        ' The StandIn must be started before ConnectedToStandIn tries to reach it.
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Builds fresh preferences for one table; version and memoryVersion choose which layout the
    ''' table uses, as the two feed plan tests show.
    ''' </summary>
    Private Function Preferences(command As Integer, size As Integer, version As Integer, Optional memoryVersion As Short = 0) As PP409Preferences
        Dim prefs As New PP409Preferences(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.WeightUnit = WeightUnits.KG
        prefs.MemoryVersion = memoryVersion
        prefs.NofAnalogInputCards = 1
        ' Holds only the one Command_<n> element with its Size and Version; the SystemParameters
        ' test adds Command_134 to this set afterwards.
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        Return prefs
    End Function

    ''' <summary>
    ''' Reads the StandIn's current bytes for a command, used after TransmitData to see what was
    ''' sent.
    ''' </summary>
    Private Function Bytes(command As Integer) As Byte()
        Return m_objStandIn.Controllers(CONTROLLER_ID).Tables(command).Bytes
    End Function

    ''' <summary>
    ''' Builds the grid in the order the table needs: counts first, then rows and columns, then
    ''' values from the structure.
    ''' </summary>
    Private Function ShownTable(table As cTable) As datagridTable
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    ''' <summary>
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, col As Integer, dg_table As datagridTable)
        ' A timer's Tick still fires while a modal message box pumps messages, so a range message
        ' shown by ValueValidation is closed instead of blocking the test.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList takes a snapshot, since closing a form changes
                                    ' Application.OpenForms while it is being enumerated.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            table.ValueValidation(row, col, dg_table)
        Finally
            ' Stopping and disposing in Finally keeps the timer from closing forms in later code
            ' even if validation throws.
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' ReceiveOnce_Lite: the relay functions and, after the production type, the feed scale byte
    ''' that 4.09 adds.
    ''' </summary>
    <Fact>
    Public Sub ReceiveOnceGivesTheRelaysAndTheFeedScale()
        ' VB array bounds are upper indexes, so this gives 160 zero bytes.
        Dim data(RECEIVE_ONCE_SIZE - 1) As Byte
        data(10 + 1) = CByte(Relays.LIGHT1)     ' relay functions start after ten setup bytes
        ' 10 + 81 + 8 + 1 + 4 = index 104.
        data(10 + 81 + 8 + 1 + 4) = 1           ' feed scale: after analog outputs, empty house and four bytes
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(RECEIVE_ONCE).Bytes = data
        Dim table As New Controller_409_Tables.ReceiveOnce()
        table.InitializeTable(Preferences(RECEIVE_ONCE, RECEIVE_ONCE_SIZE, 6))
        ' ReadData fetches the StandIn's bytes; CopyData with no argument then fills the table's
        ' fields from them.
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Assert.Equal(Relays.LIGHT1, table.Relay(1))
        Assert.Equal(Relays.NONE, table.Relay(2))
        ' FeedScale is reached through the cPlatinumTable cast.
        Assert.Equal(FeedScale.YES, CType(table, cPlatinumTable).FeedScale)
    End Sub

    ''' <summary>
    ''' ReadScaleLayout: a feed bin among the scales selects the silo.
    ''' </summary>
    <Fact>
    Public Sub ScaleLayoutSelectsTheSiloByAFeedBin()
        ' First byte set to FEED_SCALE with no feed bin, so no silo is selected.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SCALE_LAYOUT).Bytes = {CByte(Controller_409_Tables.modConsts.Installed_Scales.FEED_SCALE), 0, 0, 0}
        Dim table As New Controller_409_Tables.ScaleLayout()
        table.InitializeTable(Preferences(SCALE_LAYOUT, 4, 1))
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Assert.False(table.SiloSelected)

        ' The same table object is read again after the bytes change, showing that each ReadData
        ' and CopyData replaces the earlier state.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SCALE_LAYOUT).Bytes = {0, CByte(Controller_409_Tables.modConsts.Installed_Scales.FEED_BIN_2), 0, 0}
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Assert.True(table.SiloSelected)
    End Sub

    ''' <summary>
    ''' The temperature definition names each device by its group and number: the group bounds
    ''' are the 4.09 relay codes.
    ''' </summary>
    <Fact>
    Public Sub TempDefinitionNamesDevicesByTheirRelayGroups()
        ' The second device of each group, so each name is expected to end in " 2"; TUNNEL_OP is
        ' expected without a number.
        Dim devices As Relays() = {Relays.HEAT2, Relays.RADIANT2LOW, Relays.COOL_PAD2, Relays.CURT2_Op, Relays.TUNNEL_OP}
        Dim data As New List(Of Byte)
        ' Six leading zero bytes come before the first device entry.
        data.AddRange(New Byte(5) {})
        For Each device As Relays In devices
            ' BitConverter writes in host byte order, which matches BigEndian="false" on a
            ' little-endian machine.
            data.AddRange(BitConverter.GetBytes(CShort(device)))
            ' The literal 1 is an Integer, so this adds four bytes; each entry is therefore 2 + 4
            ' = 6 bytes, and column 1 shows "1".
            data.AddRange(BitConverter.GetBytes(1))
        Next
        ' 6 + 5 * 6 = 36 bytes written so far; the "- 1" on the upper bound pads exactly 870 - 36
        ' = 834 more.
        data.AddRange(New Byte(TEMP_DEFINITION_SIZE - data.Count - 1) {})
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_DEFINITION).Bytes = data.ToArray()
        Dim prefs As PP409Preferences = Preferences(TEMP_DEFINITION, TEMP_DEFINITION_SIZE, 1)
        Dim table As New Controller_409_Tables.TempDefinition()
        table.InitializeTable(prefs)
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Dim dg_table As datagridTable = ShownTable(table)
        Dim words As LanguageCollection = prefs.LangCollection
        ' Column 0 of the first five rows, compared in device order.
        Assert.Equal({words("Temp_Def_Heaters") & " 2", words("Temp_Def_Rad_Heaters") & " 2", words("Temp_Def_Cool_Pad") & " 2",
                      words("Temp_Def_Curtains") & " 2", words("Temp_Def_Tunnel_Curtain").ToString},
                     Enumerable.Range(0, devices.Length).Select(Function(row) dg_table(row, 0).ToString))
        Assert.Equal("1", dg_table(0, 1).ToString)
    End Sub

    ''' <summary>
    ''' The feed plan set point of memory version 3 (table version 2) starts with the start time:
    ''' it is checked as a time, and the rows below it keep their ranges one row down.
    ''' </summary>
    <Fact>
    Public Sub FeedPlanWithStartTimeChecksEachRowByItsPlace()
        ' Four Singles (16 bytes) plus six Shorts (12 bytes) make SYS_FEED_PLAN_SIZE, 28.
        Dim data As New List(Of Byte)
        For Each value As Single In {1.0F, 2.0F, 3.0F, 5.0F}
            data.AddRange(BitConverter.GetBytes(value))
        Next
        For Each value As Short In {CShort(30), CShort(100), CShort(360), CShort(20), CShort(40), CShort(1)}
            data.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SYS_FEED_PLAN).Bytes = data.ToArray()
        Dim table As New Controller_409_Tables.Sys_FeedPlan()
        ' Table version 2 with memory version 3; the next test changes only the memory version, to
        ' 4.
        table.InitializeTable(Preferences(SYS_FEED_PLAN, SYS_FEED_PLAN_SIZE, 2, 3))
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Dim dg_table As datagridTable = ShownTable(table)
        Assert.Equal("06:00", dg_table(0, 1).ToString)
        Assert.Equal("20", dg_table(8, 1).ToString)

        ' "100" is outside the range that row 8 keeps, so validation restores the earlier "20".
        dg_table(8, 1) = "100"
        Validate(table, 8, 1, dg_table)
        Assert.Equal("20", dg_table(8, 1).ToString)
        ' "0730" is accepted and shown as "07:30", because row 0 is checked as a time.
        dg_table(0, 1) = "0730"
        Validate(table, 0, 1, dg_table)
        Assert.Equal("07:30", dg_table(0, 1).ToString)
    End Sub

    ''' <summary>
    ''' A later memory version (4) has the start time row as well: ten rows, the feed tare last.
    ''' </summary>
    <Fact>
    Public Sub FeedPlanOfALaterMemoryVersionShowsItsTenRows()
        Dim data As New List(Of Byte)
        For Each value As Single In {1.0F, 2.0F, 3.0F, 5.0F}
            data.AddRange(BitConverter.GetBytes(value))
        Next
        For Each value As Short In {CShort(30), CShort(100), CShort(360), CShort(20), CShort(40), CShort(1)}
            data.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SYS_FEED_PLAN).Bytes = data.ToArray()
        Dim table As New Controller_409_Tables.Sys_FeedPlan()
        ' With memory version 4 the same bytes show the value "100" at row 9 instead of "20" at
        ' row 8.
        table.InitializeTable(Preferences(SYS_FEED_PLAN, SYS_FEED_PLAN_SIZE, 2, 4))
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Dim dg_table As datagridTable = ShownTable(table)
        Assert.Equal("06:00", dg_table(0, 1).ToString)
        Assert.Equal("100", dg_table(9, 1).ToString)
    End Sub

    ''' <summary>
    ''' The feeding plan (Device menu): each day's feed per bird and auger shares, a share over 100
    ''' is refused and an accepted one is sent back.
    ''' </summary>
    <Fact>
    Public Sub FeedingPlanKeepsSharesWithinAHundredAndSendsThem()
        ' Row 0 is Short 7 at offset 0, Single 0.125 at offset 2, and shares 60, 40 and 0 at
        ' offsets 6, 7 and 8.
        Dim data As New List(Of Byte)
        data.AddRange(BitConverter.GetBytes(CShort(7)))
        data.AddRange(BitConverter.GetBytes(0.125F))
        data.AddRange({CByte(60), CByte(40), CByte(0)})
        ' Pads the rest of the 180 bytes with zeros, so the other 19 rows are empty.
        data.AddRange(New Byte(FEEDING_PLAN_SIZE - data.Count - 1) {})
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(FEEDING_PLAN).Bytes = data.ToArray()
        Dim table As New Controller_409_Tables.FeedingPlan()
        table.InitializeTable(Preferences(FEEDING_PLAN, FEEDING_PLAN_SIZE, 1))
        Assert.True(table.ReadData(CONTROLLER_ID))
        table.CopyData()
        Dim dg_table As datagridTable = ShownTable(table)
        ' The four columns shown are the feed value, the amount per bird and the first two shares.
        Assert.Equal({"7", "0.125", "60", "40"}, Enumerable.Range(0, 4).Select(Function(col) dg_table(0, col).ToString))

        ' 101 is over 100, so validation puts back "40".
        dg_table(0, 3) = "101"
        Validate(table, 0, 3, dg_table)
        Assert.Equal("40", dg_table(0, 3).ToString)
        dg_table(0, 3) = "30"
        Validate(table, 0, 3, dg_table)
        ' UpdateStruct takes the grid's edit into the structure, and CopyData(TO_BYTES) fills the
        ' bytes that TransmitData sends; skipping either step would send the old 40.
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' Column 3 is the share at offset 7, so the accepted 30 lands there.
        Assert.Equal(CByte(30), Bytes(FEEDING_PLAN)(7))
        ' The Single at offset 2 is sent back unchanged.
        Assert.Equal(0.125F, BitConverter.ToSingle(Bytes(FEEDING_PLAN), 2))
    End Sub

    ''' <summary>
    ''' System Parameters with the new card's CO2 table (version 5): its treat-by-heaters row has its
    ''' own label and key, apart from the below-heat row.
    ''' </summary>
    <Fact>
    Public Sub SystemParametersNamesTheCO2TreatByHeatersRowApartFromBelowHeat()
        ' No bytes are read in this test; only the rows and keys that SystemParameters builds are
        ' checked.
        Dim prefs As PP409Preferences = Preferences(108, 16, 4)
        prefs.m_objControllerCommandsSet.Add(<Command_134><Size>12</Size><Version>5</Version></Command_134>)
        ' 140 relay entries, all 0, each named by the function below.
        prefs.RelaysLayout = Enumerable.Repeat(Of Object)(0, 140).ToArray()
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        ' These tables are each initialized with the same preferences and are then handed to
        ' SystemParameters, which builds its rows from them.
        Dim related As New List(Of Object) From {New Ralsator.ActiveSilo, New Ralsator.FeedQuantityUpdate, New Controller_403_Tables.Sys_Temp_Curve, New Controller_403_Tables.Sys_RadiantHeaters,
            New Controller_403_Tables.Sys_VentilationLevels, New Controller_403_Tables.Sys_StirFan, New Controller_406_Tables.Sys_StaticPressure, New Controller_403_Tables.Sys_CoolPad,
            New Controller_403_Tables.Sys_Foggers, New Controller_409_Tables.Sys_Humidity, New Controller_403_Tables.Sys_SoftMinMaxLevel, New Controller_406_Tables.Sys_VentAndCurtainLevels,
            New Controller_406_Tables.Sys_Light, New Controller_403_Tables.Sys_EmergencySet, New Ralsator.Sys_Alarm_Setting, New Controller_403_Tables.Sys_MinimumVentTimer,
            New Controller_409_Tables.Sys_CO2New, New Controller_403_Tables.Sys_WaterAndFeed, New Controller_405_Tables.Sys_STDFoggers, New Controller_405_Tables.Sys_STDVar_Speed,
            New Controller_406_Tables.Sys_VariabletHeaters}
        For Each tbl As cTable In related
            tbl.InitializeTable(prefs)
        Next
        Dim table As New Controller_409_Tables.SystemParameters()
        table.InitializeTable(prefs, related)
        ' Column 2 of the grid's DataTable holds each row's key.
        Dim keys = ShownTable(table).GetDataTable.AsEnumerable().Select(Function(r) r(2).ToString).ToList()
        ' Exactly one below-heat row, so the treat-by-heaters row is not a second copy of it under
        ' that key.
        Assert.Equal(1, keys.Where(Function(k) k = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat").Count())
        Assert.Contains("m_objSys_CO2New.HumidityTreatmentbyHeaters_New", keys)
    End Sub

    ''' <summary>
    ''' Disconnects before stopping the StandIn, so the connection is not left pointing at a stopped
    ''' server.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        ' An IOException while deleting is ignored so cleanup cannot fail the test.
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
