Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 4.05 tables read from and send to the controller stand-in through CommunicationManager's
''' MessageAssembly, handed over in the preferences set as cController hands it.
''' </summary>
Public Class Controller405Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    ''' <summary>
    ''' Command 159 holds 21 slots of six Shorts (12 bytes each), 252 bytes: slot 0, then grid rows
    ''' for slots 1 to 20.
    ''' </summary>
    Private Const STD_FOGGERS As Integer = 159
    Private Const STD_FOGGERS_SIZE As Integer = 21 * 12
    Private Const SETUP As Integer = 49
    Private Const MIN_VENT_TIMER As Integer = 157
    Private Const TEMP_TIMER_SETTINGS As Integer = 27
    Private Const TEMP_TIMER_SETTINGS_SIZE As Integer = 139 * 12
    Private Const STD_TABLE As Integer = 28
    ' Columns of the STD foggers grid.
    Private Const COL_FROM As Integer = 1
    Private Const COL_HUM As Integer = 3
    Private Const COL_ON As Integer = 4

    ''' <summary>
    ''' A per-instance temp folder, unique by GUID, deleted in Dispose.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c405_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        ' Declares every command this class reads, each with its byte size; a test puts bytes in
        ' Tables(command).Bytes before reading.
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="159" Size="252"/>
                    <Table Command="49" Size="12"/>
                    <Table Command="157" Size="8"/>
                    <Table Command="27" Size=<%= TEMP_TIMER_SETTINGS_SIZE %>/>
                    <Table Command="28" Size="20"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Same command-set XML as the 4.03 tests; the version argument picks the layout, for example
    ''' STD version 2 and TempTimerSettings version 3 below.
    ''' </summary>
    Private Function Preferences(command As Integer, size As Integer, version As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.TemperatureUnit = TempUnits.Celsius
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        Return prefs
    End Function

    ''' <summary>
    ''' Related tables pass straight to InitializeTable, Nothing when the table needs none;
    ''' SetRowsAndColsNum runs before the grid's rows and columns are added.
    ''' </summary>
    Private Function OpenTable(table As cTable, prefs As TablesPreferencesInitiator, Optional related As List(Of Object) = Nothing) As datagridTable
        table.InitializeTable(prefs, related)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    ''' <summary>
    ''' Binds the grid on a shown, tracked form and returns the display that PrepareGridForDisplay
    ''' and UpdateStruct take; no blank new-row line is added.
    ''' </summary>
    Private Function ShowGrid(dg_table As datagridTable) As datagridDisplay
        Dim form As New Form
        Dim grid As New DataGridView
        Dim caption As New Label
        form.Controls.Add(grid)
        form.Controls.Add(caption)
        form.Show()
        m_listForms.Add(form)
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
        ' Same message closer as the 4.03 tests, with a column parameter because the foggers grid
        ' validates From, Humidity and On cells.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' Copied with ToList because closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            table.ValueValidation(row, col, dg_table)
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Slot 0 and then the twenty rows: day, from, to (minutes of the day), to-humidity, on and off seconds.
    ''' </summary>
    Private Function FoggerBytes() As Byte()
        ' Every slot holds day = slot number, from 390 (06:30), to 1080 (18:00), humidity 75, on
        ' 20 and off 40 seconds; 21 × 6 × 2 = 252 bytes.
        Dim bytes As New List(Of Byte)
        For slot As Integer = 0 To 20
            For Each value As Short In {CShort(slot), CShort(390), CShort(1080), CShort(75), CShort(20), CShort(40)}
                bytes.AddRange(BitConverter.GetBytes(value))
            Next
        Next
        Return bytes.ToArray()
    End Function

    <Fact>
    Public Sub StdFoggersShowTheControllersBytesAndSendTheEditBack()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_FOGGERS).Bytes = FoggerBytes()
        Dim table As New Controller_405_Tables.STDFoggers()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(STD_FOGGERS, STD_FOGGERS_SIZE, 1))

        ' Grid row 0 is slot 1.
        Assert.Equal("1", dg_table(0, 0).ToString)
        Assert.Equal("06:30", dg_table(0, COL_FROM).ToString)
        Assert.Equal("75", dg_table(0, COL_HUM).ToString)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        ' Each edit is validated before UpdateStruct; 07:15 becomes 7 × 60 + 15 = 435 minutes.
        dg_table(0, COL_FROM) = "07:15"
        Validate(table, 0, COL_FROM, dg_table)
        dg_table(0, COL_ON) = "25"
        Validate(table, 0, COL_ON, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        ' Slot 1 starts at byte 12: from at +2 is 435 and on at +8 is 25, while slot 20's to at 12
        ' × 20 + 4 keeps 1080.
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_FOGGERS).Bytes
        Assert.Equal(CShort(435), BitConverter.ToInt16(sent, 12 + 2))
        Assert.Equal(CShort(25), BitConverter.ToInt16(sent, 12 + 8))
        Assert.Equal(CShort(1080), BitConverter.ToInt16(sent, 12 * 20 + 4))
    End Sub

    <Fact>
    Public Sub StdFoggersKeepTheLastAcceptedValueForWhatAFieldCannotHold()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_FOGGERS).Bytes = FoggerBytes()
        Dim table As New Controller_405_Tables.STDFoggers()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(STD_FOGGERS, STD_FOGGERS_SIZE, 1))

        ' Humidity is a percentage.
        dg_table(0, COL_HUM) = "101"
        ' 101 is above the percentage range and -5 is below zero seconds; each reverts to the
        ' value read, 75 and 20.
        Validate(table, 0, COL_HUM, dg_table)
        Assert.Equal("75", dg_table(0, COL_HUM).ToString)
        dg_table(0, COL_ON) = "-5"
        Validate(table, 0, COL_ON, dg_table)
        Assert.Equal("20", dg_table(0, COL_ON).ToString)
        ' A start time must lie within the day.
        dg_table(0, COL_FROM) = "25:00"
        ' 25:00 falls outside the day and reverts to 06:30.
        Validate(table, 0, COL_FROM, dg_table)
        Assert.Equal("06:30", dg_table(0, COL_FROM).ToString)
    End Sub

    ''' <summary>
    ''' The 4.05 Setup names its rows by Setups; the growing zone row takes 1 to 4.
    ''' </summary>
    <Fact>
    Public Sub SetupChecksTheGrowingZoneRow()
        ' Byte 4 holds 2, read as the growing zone value.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SETUP).Bytes = New Byte() {0, 0, 0, 0, 2, 0, 0, 0, 0, 0, 0, 0}
        Dim table As New Controller_405_Tables.Setup()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(SETUP, 12, 1))
        ' The row comes from the Setups constant rather than a fixed number.
        Dim row As Integer = Controller_405_Tables.modConsts.Setups.Growing_Zone_pos

        Assert.Equal("2", dg_table(row, 1).ToString)
        dg_table(row, 1) = "5"
        ' 5 lies outside 1 to 4 and is refused; 3 is accepted and stays.
        Validate(table, row, 1, dg_table)
        Assert.Equal("2", dg_table(row, 1).ToString)
        dg_table(row, 1) = "3"
        Validate(table, row, 1, dg_table)
        Assert.Equal("3", dg_table(row, 1).ToString)
    End Sub

    ''' <summary>
    ''' The stored fan is a position in the fan list: 0 no fan, 1 to 20 the tunnel fans, 21 to 30
    ''' the exhaust fans (relay codes 85 to 94).
    ''' </summary>
    <Fact>
    Public Sub MinimumVentTimerShowsTheStoredFan()
        ' The Short 21 is the first exhaust-fan position, shown as relay code 85 through the relay
        ' name function.
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(MIN_VENT_TIMER).Bytes = New Byte() {21, 0, 5, 0, 0, 0, 0, 0}
        Dim table As New Controller_405_Tables.Sys_MinimumVentAndRampingTimer()
        Dim prefs As TablesPreferencesInitiator = Preferences(MIN_VENT_TIMER, 8, 1)
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim dg_table As datagridTable = OpenTable(table, prefs)

        Assert.Equal("Relay 85", dg_table(0, 1).ToString)
    End Sub

    ''' <summary>
    ''' Temp And Timer Settings in Fahrenheit: the set temperature is absolute, so 77 typed in the
    ''' set temperature row goes out in STD as 25 degrees Celsius.
    ''' </summary>
    <Fact>
    Public Sub TempTimerSettingsSendTheSetTemperatureTypedInFahrenheitInCelsius()
        Dim stdBytes As New List(Of Byte)
        For Each value As Single In {20.0F, 0.0F, 0.0F, 0.0F, 0.0F}
            stdBytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes = stdBytes.ToArray()
        Dim setupTable As New Controller_403_Tables.Setup()
        setupTable.InitializeTable(Preferences(SETUP, 12, 1))
        Assert.True(setupTable.ReadData(CONTROLLER_ID, 0US))
        setupTable.CopyData(DataDirection.FromBufferToTable)
        Dim stdTable As New Controller_405_Tables.STD()
        ' STD version 2 here and TempTimerSettings version 3 below select the 4.05 layouts.
        stdTable.InitializeTable(Preferences(STD_TABLE, 20, 2))
        Assert.True(stdTable.ReadData(CONTROLLER_ID, 0US))
        stdTable.CopyData(DataDirection.FromBufferToTable)
        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_TIMER_SETTINGS, TEMP_TIMER_SETTINGS_SIZE, 3)
        prefs.TemperatureUnit = TempUnits.Fahrenhait
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim table As New Controller_405_Tables.TempTimerSettings()
        Dim dg_table As datagridTable = OpenTable(table, prefs, New List(Of Object) From {stdTable, setupTable})
        ' 20 Celsius reads as 20 × 9/5 + 32 = 68.0 Fahrenheit, an absolute conversion unlike a
        ' diff.
        Assert.Equal("68.0", dg_table(0, 1).ToString)

        ' 77 converts back as (77 - 32) × 5/9 = 25, which the send must place in STD's first
        ' Single.
        dg_table(0, 1) = "77"
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Assert.Equal(25.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes, 0), 3)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In m_listForms
            form.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            ' An IOException while deleting the folder is swallowed so teardown still completes.
            Directory.Delete(m_strFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
