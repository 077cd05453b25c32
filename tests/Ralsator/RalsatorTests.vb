Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports Ralsator
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 2.23 tables read from and send to the controller stand-in through CommunicationManager's
''' MessageAssembly, handed over in the preferences set as cController hands it.
''' </summary>
Public Class RalsatorTests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const CURTAIN_LEVELS As Integer = 110
    Private Const WATER_AND_FEED As Integer = 39
    ' Rows of the version 7 curtain levels grid in precision mode.
    Private Const ROW_INLET2_LEVEL As Integer = 4
    ''' <summary>
    ''' Rows 10 and 12 only hold these fields in the precision-mode layout of version 7; version 5
    ''' and 6 tests use row 8 instead.
    ''' </summary>
    Private Const ROW_ATTIC_FROM_TIME As Integer = 10
    Private Const ROW_ATTIC_TEMPERATURE As Integer = 12

    ''' <summary>
    ''' A GUID makes the folder unique to each test instance, so parallel or leftover runs never
    ''' share files.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "ralsator_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    ''' <summary>
    ''' Forms shown by ShowGrid are recorded here so that Validate's closer skips them and Dispose
    ''' frees them.
    ''' </summary>
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="110" Size="26"/>
                    <Table Command="39" Size="510"/>
                    <Table Command="19" Size="54"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    ''' <summary>
    ''' Builds the preferences a table reads on InitializeTable, with the temperature unit always
    ''' set to Fahrenheit.
    ''' </summary>
    Private Function Preferences(command As Integer, size As Integer, version As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        Dim words As New LanguageCollection(Lang.ENGLISH)
        ' Each word's KeyLanguagesStr holds the key, the English text and an empty third entry,
        ' and the word is added under its key.
        For Each pair As String() In {New String() {"PP_Yes_No0", "No"}, New String() {"PP_Yes_No1", "Yes"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            words.Add(word, pair(0))
        Next
        prefs.LangCollection = words
        prefs.TemperatureUnit = TempUnits.Fahrenhait
        ' Produces, for example,
        ' <Commands><Command_110><Size>26</Size><Version>7</Version></Command_110></Commands>,
        ' from which the table takes its size and version.
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        Return prefs
    End Function

    ''' <summary>
    ''' Reads the table from the stand-in and fills its grid, as the program opens a table.
    ''' </summary>
    Private Function OpenTable(table As cTable, prefs As TablesPreferencesInitiator) As datagridTable
        ' The order matters: the table is initialized from prefs before ReadData, and the bytes
        ' are copied into the structure before rows are counted and the grid is filled.
        table.InitializeTable(prefs)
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
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, dg_table As datagridTable)
        ' This is a WinForms timer, so it only ticks while a message loop runs, such as the one a
        ' modal message runs while ValueValidation is blocked.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList takes a copy first, because closing a form removes it
                                    ' from OpenForms while the loop is still going through it.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            ' Every row in this class edits column 1, the value column.
            table.ValueValidation(row, 1, dg_table)
        Finally
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    Private Function CurtainLevelsBytes() As Byte()
        ' The layout is 10 header bytes at offsets 0 to 9, six shorts at offsets 10 to 21, and one
        ' float at offset 22, for 26 bytes in all.
        Dim bytes As New List(Of Byte) From {2, 3, 1, 0, 10, 12, 20, 0, 1, 0}
        For Each value As Short In {5, 7, 100, 200, 390, 1080}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        ' 25 °C is shown as 77.0 °F (25 × 9/5 + 32).
        bytes.AddRange(BitConverter.GetBytes(25.0F))
        Return bytes.ToArray()
    End Function

    <Fact>
    Public Sub CurtainLevelsShowTheControllersValuesInTheUsersUnitAndSendTheEditBack()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(CURTAIN_LEVELS).Bytes = CurtainLevelsBytes()
        Dim table As New Sys_VentAndCurtainLevels()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(CURTAIN_LEVELS, 26, 7))

        ' 06:30 is read from the short 390 at offset 18 (6 × 60 + 30 = 390).
        Assert.Equal("06:30", dg_table(ROW_ATTIC_FROM_TIME, 1).ToString)
        Assert.Equal("77.0", dg_table(ROW_ATTIC_TEMPERATURE, 1).ToString)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        ' The display must be prepared before UpdateStruct is handed it at 229.
        Assert.True(table.PrepareGridForDisplay(dg_display))

        ' 86 °F is sent back as 30 °C ((86 − 32) × 5/9).
        dg_table(ROW_ATTIC_TEMPERATURE, 1) = "86"
        Validate(table, ROW_ATTIC_TEMPERATURE, dg_table)
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(CURTAIN_LEVELS).Bytes
        Assert.Equal(30.0F, BitConverter.ToSingle(sent, 22), 3)
        ' The fields that were not edited must come back unchanged, like this time and header byte
        ' 8.
        Assert.Equal(CShort(390), BitConverter.ToInt16(sent, 18))
        Assert.Equal(CByte(1), sent(8))
    End Sub

    ''' <summary>
    ''' Fills the grid from the table's own structure, as the program does after a read.
    ''' </summary>
    Private Function ShowTable(table As cTable, prefs As TablesPreferencesInitiator) As datagridTable
        ' Nothing is read here, so the grid shows whatever the structure holds after
        ' InitializeTable.
        table.InitializeTable(prefs)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    ''' <summary>
    ''' The table's grid on a shown form, as the program shows it.
    ''' </summary>
    Private Function ShowGrid(dg_table As datagridTable) As datagridDisplay
        Dim form As New Form
        Dim grid As New DataGridView
        Dim caption As New Label
        form.Controls.Add(grid)
        form.Controls.Add(caption)
        ' The form is shown before the grid is bound, so the grid's display exists when it gets
        ' its data.
        form.Show()
        m_listForms.Add(form)
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        Dim dgFormat As New datagridFormat
        dgFormat.Initialize(dg_table.GetDataTable)
        Return New datagridDisplay(grid, caption, dgFormat)
    End Function

    <Fact>
    Public Sub CurtainLevelsKeepTheLastAcceptedValueForWhatAFieldCannotHold()
        Dim table As New Sys_VentAndCurtainLevels()
        Dim dg_table As datagridTable = ShowTable(table, Preferences(CURTAIN_LEVELS, 26, 7))

        ' Inlet 2 level takes 1 to 30.
        dg_table(ROW_INLET2_LEVEL, 1) = "31"
        Validate(table, ROW_INLET2_LEVEL, dg_table)
        ' 31 is rejected and the cell falls back to the last accepted value, here the structure's
        ' 0.
        Assert.Equal("0", dg_table(ROW_INLET2_LEVEL, 1).ToString)
        dg_table(ROW_INLET2_LEVEL, 1) = "30"
        Validate(table, ROW_INLET2_LEVEL, dg_table)
        dg_table(ROW_INLET2_LEVEL, 1) = ""
        ' An empty cell is rejected too, and 30, the last value accepted, comes back.
        Validate(table, ROW_INLET2_LEVEL, dg_table)
        Assert.Equal("30", dg_table(ROW_INLET2_LEVEL, 1).ToString)

        ' A time must be HH:MM within the day.
        dg_table(ROW_ATTIC_FROM_TIME, 1) = "06:30"
        Validate(table, ROW_ATTIC_FROM_TIME, dg_table)
        dg_table(ROW_ATTIC_FROM_TIME, 1) = "25:00"
        ' 25:00 is past the day's last hour, so the cell goes back to 06:30.
        Validate(table, ROW_ATTIC_FROM_TIME, dg_table)
        Assert.Equal("06:30", dg_table(ROW_ATTIC_FROM_TIME, 1).ToString)
    End Sub

    ''' <summary>
    ''' Versions 5 and 6 in the standard mode: the attic temperature (row 8) takes 0.5 to 70 °C, 32.9 to
    ''' 158 °F here.
    ''' </summary>
    <Theory>
    <InlineData(5)>
    <InlineData(6)>
    Public Sub CurtainLevelsInTheStandardModeKeepTheAtticTemperatureInItsRange(version As Integer)
        Dim table As New Sys_VentAndCurtainLevels()
        ' The mode is set on the table itself rather than in prefs, before the grid is built.
        table.VentMode = VentMode.StandardMode
        Dim dg_table As datagridTable = ShowTable(table, Preferences(CURTAIN_LEVELS, 26, version))
        ' The loaded value is kept so that a rejected edit can be checked against it, whatever the
        ' structure's default is.
        Dim loaded As String = dg_table(8, 1).ToString

        ' 200 °F is above the 158 °F upper bound.
        dg_table(8, 1) = "200"
        Validate(table, 8, dg_table)
        Assert.Equal(loaded, dg_table(8, 1).ToString)
        dg_table(8, 1) = "86"
        Validate(table, 8, dg_table)
        Assert.Equal("86", dg_table(8, 1).ToString)
    End Sub

    <Fact>
    Public Sub CurtainLevelsKeepATemperatureTypedInFahrenheitAsCelsius()
        Dim table As New Sys_VentAndCurtainLevels()
        Dim dg_table As datagridTable = ShowTable(table, Preferences(CURTAIN_LEVELS, 26, 7))
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))

        dg_table(ROW_ATTIC_TEMPERATURE, 1) = "86"
        Validate(table, ROW_ATTIC_TEMPERATURE, dg_table)
        table.UpdateStruct(dg_table, dg_display)

        ' Only the unit changes: the grid is rebuilt from the stored structure, so the 86 °F
        ' entered earlier must come back as 30.0 °C.
        table.TemperatureUnit = TempUnits.Celsius
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal("30.0", dg_table(ROW_ATTIC_TEMPERATURE, 1).ToString)
    End Sub

    <Fact>
    Public Sub WaterAndFeedReadsItsRecordsIntoTheGrid()
        ' Record 0 is not shown: grid row 0 is record 1 (day 3 at 06:30), 10 bytes a record.
        Dim bytes(509) As Byte
        ' With 10 bytes a record, record 1 starts at offset 10, with its day there and its time at
        ' 12.
        BitConverter.GetBytes(CShort(3)).CopyTo(bytes, 10)
        BitConverter.GetBytes(CShort(390)).CopyTo(bytes, 12)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(WATER_AND_FEED).Bytes = bytes
        Dim table As New WaterAndFeed()
        Dim prefs As TablesPreferencesInitiator = Preferences(WATER_AND_FEED, 510, 5)
        ' The layout is set on prefs before OpenTable, because InitializeTable reads prefs.
        prefs.RelaysLayout = Enumerable.Repeat(Of Object)(0, 81).ToArray()
        Dim dg_table As datagridTable = OpenTable(table, prefs)

        Assert.Equal("3", dg_table(0, 0).ToString)
        Assert.Equal("06:30", dg_table(0, 1).ToString)
    End Sub

    ''' <summary>
    ''' The 3.01 temperature calibration (command 19, one card) sends the factor edited in its grid.
    ''' </summary>
    <Fact>
    Public Sub TempCalibrationVersion3SendsTheEditedFactor()
        ' Only offsets 0 and 36 are set, and the rest of the 54 bytes stay zero.
        Dim bytes(53) As Byte
        BitConverter.GetBytes(500S).CopyTo(bytes, 0)
        BitConverter.GetBytes(2350S).CopyTo(bytes, 36)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(19).Bytes = bytes
        Dim table As New TempCalibrationVersion3()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(19, 54, 3))
        ' The test expects 500 at offset 0 to show as factor 1.0 in column 2.
        Assert.Equal(1.0, CDbl(dg_table(0, 2)), 3)

        dg_table(0, 2) = "3"
        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' The factor 3 must go back as 1500, the same scale as 500 for 1.0.
        Assert.Equal(1500S, BitConverter.ToInt16(m_objStandIn.Controllers(CONTROLLER_ID).Tables(19).Bytes, 0))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each shown As Form In m_listForms
            shown.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        ' A failed folder delete is ignored, so cleanup never fails a test.
        Try
            Directory.Delete(m_strFolder, True)
        Catch
        End Try
    End Sub
End Class
