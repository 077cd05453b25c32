Imports System.IO
Imports System.IO.Ports
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 4.06 tables read from and send to the controller stand-in through CommunicationManager's
''' MessageAssembly, handed over in the preferences set as cController hands it.
''' </summary>
Public Class Controller406Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const MIN_VENT_RAMPING As Integer = 157
    Private Const MIN_VENT_RAMPING_SIZE As Integer = 12
    Private Const ROW_RAMPING As Integer = 1
    Private Const TEMP_TIMER_SETTINGS As Integer = 27
    Private Const TEMP_TIMER_SETTINGS_SIZE As Integer = 139 * 12
    Private Const STD_TABLE As Integer = 28
    Private Const SETUP As Integer = 49

    ''' <summary>
    ''' The GUID in "N" form gives each instance its own folder, so tests running side by side never
    ''' share files.
    ''' </summary>
    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c406_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    ''' <summary>
    ''' Forms the test shows itself; Validate's closer leaves them open, and Dispose disposes them.
    ''' </summary>
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="157" Size="12"/>
                    <Table Command="27" Size=<%= TEMP_TIMER_SETTINGS_SIZE %>/>
                    <Table Command="28" Size="20"/>
                    <Table Command="49" Size="12"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    Private Function Preferences(command As Integer, size As Integer, version As Integer) As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.TemperatureUnit = TempUnits.Celsius
        ' The command set holds a single element, e.g. Preferences(157, 12, 1) yields Command_157
        ' with Size 12 and Version 1.
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        Return prefs
    End Function

    ''' <summary>
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, col As Integer, dg_table As datagridTable)
        ' The WinForms timer ticks on the UI thread while a modal dialog runs its own message
        ' loop, so it can close that dialog and let ValueValidation return.
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    ' ToList takes a snapshot, because closing a form changes
                                    ' Application.OpenForms during the loop.
                                    For Each shown As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If shown.Modal AndAlso Not m_listForms.Contains(shown) Then shown.Close()
                                    Next
                                End Sub
        closer.Start()
        Try
            table.ValueValidation(row, col, dg_table)
        Finally
            ' Stops in Finally so that a throwing validation cannot leave the timer closing later
            ' forms.
            closer.Stop()
            closer.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The ramping time lies within 10 to 300 seconds: a value beyond reverts to the
    ''' controller's, one within is taken and sent back.
    ''' </summary>
    <Fact>
    Public Sub RampingTimeStaysWithinItsRangeAndIsSentBack()
        ' Fan, ramping time, ventilation change, minimum off (Int16) and the difference (Single).
        Dim bytes As New List(Of Byte)
        ' Four Int16s plus one Single make 4*2 + 4 = 12 bytes, matching MIN_VENT_RAMPING_SIZE; the
        ' ramping time 60 lands at byte offset 2.
        For Each value As Short In {CShort(1), CShort(60), CShort(20), CShort(30)}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        bytes.AddRange(BitConverter.GetBytes(1.0F))
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(MIN_VENT_RAMPING).Bytes = bytes.ToArray()
        Dim table As New Controller_406_Tables.Sys_MinimumVentAndRampingTimer()
        table.InitializeTable(Preferences(MIN_VENT_RAMPING, MIN_VENT_RAMPING_SIZE, 1))
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal("60", dg_table(ROW_RAMPING, 1).ToString)

        ' 301 is above 300, so the cell reverts to the read 60; 120 lies within range and is kept.
        dg_table(ROW_RAMPING, 1) = "301"
        Validate(table, ROW_RAMPING, 1, dg_table)
        Assert.Equal("60", dg_table(ROW_RAMPING, 1).ToString)
        dg_table(ROW_RAMPING, 1) = "120"
        Validate(table, ROW_RAMPING, 1, dg_table)
        Assert.Equal("120", dg_table(ROW_RAMPING, 1).ToString)

        ' PrepareGridForDisplay gets a grid on a shown form; the form is listed so the closer
        ' skips it.
        Dim form As New Form
        Dim grid As New DataGridView
        form.Controls.Add(grid)
        form.Show()
        m_listForms.Add(form)
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        Dim dgFormat As New datagridFormat
        dgFormat.Initialize(dg_table.GetDataTable)
        Dim dg_display As New datagridDisplay(grid, New Label, dgFormat)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' Offset 2 is the second Int16, where the ramping time was seeded.
        Assert.Equal(CShort(120), BitConverter.ToInt16(m_objStandIn.Controllers(CONTROLLER_ID).Tables(MIN_VENT_RAMPING).Bytes, 2))
    End Sub

    ''' <summary>
    ''' Temp And Timer Settings in Fahrenheit: the set temperature is absolute, so 77 typed in the
    ''' set temperature row goes out in STD as 25 degrees Celsius.
    ''' </summary>
    <Fact>
    Public Sub TempTimerSettingsSendTheSetTemperatureTypedInFahrenheitInCelsius()
        Dim stdBytes As New List(Of Byte)
        ' Five Singles make the 20 bytes given to command 28; the first, 20 degrees Celsius, is
        ' the set temperature.
        For Each value As Single In {20.0F, 0.0F, 0.0F, 0.0F, 0.0F}
            stdBytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes = stdBytes.ToArray()
        ' Setup and STD are read before the timer table and handed to it at InitializeTable, STD
        ' first.
        Dim setupTable As New Controller_403_Tables.Setup()
        setupTable.InitializeTable(Preferences(SETUP, 12, 1))
        Assert.True(setupTable.ReadData(CONTROLLER_ID, 0US))
        setupTable.CopyData(DataDirection.FromBufferToTable)
        Dim stdTable As New Controller_405_Tables.STD()
        stdTable.InitializeTable(Preferences(STD_TABLE, 20, 2))
        Assert.True(stdTable.ReadData(CONTROLLER_ID, 0US))
        stdTable.CopyData(DataDirection.FromBufferToTable)
        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_TIMER_SETTINGS, TEMP_TIMER_SETTINGS_SIZE, 3)
        ' Only this table's preferences switch to Fahrenheit; Setup and STD were read in Celsius.
        prefs.TemperatureUnit = TempUnits.Fahrenhait
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Dim table As New Controller_406_Tables.TempTimerSettings()
        table.InitializeTable(prefs, New List(Of Object) From {stdTable, setupTable})
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        ' 20 degrees Celsius shows as 20 * 9 / 5 + 32 = 68.0.
        Assert.Equal("68.0", dg_table(0, 1).ToString)

        dg_table(0, 1) = "77"
        ' No display is passed here; the value is taken from the datagrid table.
        table.UpdateStruct(dg_table, Nothing)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        ' The edit is sent in STD, at offset 0: (77 - 32) * 5 / 9 = 25, compared to three decimal
        ' places.
        Assert.Equal(25.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes, 0), 3)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In m_listForms
            form.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            ' An IOException from a folder still in use is ignored, so cleanup never fails the
            ' test.
            Directory.Delete(m_strFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
