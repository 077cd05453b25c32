Imports System.IO
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 4.08 tables read from and send to the controller stand-in through CommunicationManager's
''' MessageAssembly, handed over in the preferences set as cController hands it.
''' </summary>
Public Class Controller408Tests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 7
    Private Const TEMP_TIMER_SETTINGS As Integer = 27
    Private Const TEMP_TIMER_SETTINGS_SIZE As Integer = 139 * 12
    Private Const STD_TABLE As Integer = 28
    Private Const SETUP As Integer = 49
    Private Const RECEIVE_ONCE As Integer = 144
    ' Units and modes (10), relays (81), analog outputs (8), five bytes, the PCI (27), level
    ' control and thermostat (2 Shorts), zero pressure and reminder (2 Singles).
    Private Const RECEIVE_ONCE_SIZE As Integer = 10 + 81 + 8 + 5 + 27 + 4 + 8
    Private Const HK_EGG_ROOM As Integer = 168
    Private Const EGG_ROOM As Integer = 174
    Private Const EGG_ROOM_SET_POINT As Integer = 98
    Private Const MAIN_SCREEN As Integer = 121
    Private Const ANALOG_SENSORS As Integer = 51
    Private Const HISTORY_EGG_ROOM As Integer = 167
    Private Const TEMP_DEFINITION As Integer = 53
    Private Const SYS_WATER_AND_FEED As Integer = 135
    Private Const SYS_WATER_AND_FEED_SIZE As Integer = 28
    Private Const TEMP_DEFINITION_SIZE As Integer = 145 * 6
    Private Const ANALOG_SENSORS_SIZE As Integer = 12
    Private Const MAIN_SCREEN_SIZE As Integer = 210

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "c408_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager
    Private ReadOnly m_listForms As New List(Of Form)

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="23" ProtocolVersion="515" SubType="4" BigEndian="false">
                    <Table Command="27" Size=<%= TEMP_TIMER_SETTINGS_SIZE %>/>
                    <Table Command="28" Size="20"/>
                    <Table Command="49" Size="12"/>
                    <Table Command="144" Size=<%= RECEIVE_ONCE_SIZE %>/>
                    <Table Command="168" Size="34"/>
                    <Table Command="174" Size="36"/>
                    <Table Command="98" Size="14"/>
                    <Table Command="51" Size="12"/>
                    <Table Command="135" Size="28"/>
                    <Table Command="53" Size=<%= TEMP_DEFINITION_SIZE %>/>
                    <Table Command="167" Size="160" RecordSize="16"/>
                    <Table Command="121" Size=<%= MAIN_SCREEN_SIZE %>/>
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
        prefs.m_objControllerCommandsSet = <Commands><%= New XElement("Command_" & command, <Size><%= size %></Size>, <Version><%= version %></Version>) %></Commands>
        ' The controller class hands its relay names in.
        prefs.SetRelayLanguageGetStringFunction = Function(code) "Relay " & code
        Return prefs
    End Function

    Private Sub ReadTable(table As cTable, prefs As TablesPreferencesInitiator, Optional related As List(Of Object) = Nothing)
        table.InitializeTable(prefs, related)
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
    End Sub

    Private Function OpenTable(table As cTable, prefs As TablesPreferencesInitiator, Optional related As List(Of Object) = Nothing) As datagridTable
        ReadTable(table, prefs, related)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    Private Function ShowGrid(dg_table As datagridTable) As datagridDisplay
        Dim form As New Form
        Dim grid As New DataGridView
        form.Controls.Add(grid)
        form.Show()
        m_listForms.Add(form)
        grid.AllowUserToAddRows = False
        grid.DataSource = dg_table.GetDataTable
        Dim dgFormat As New datagridFormat
        dgFormat.Initialize(dg_table.GetDataTable)
        Return New datagridDisplay(grid, New Label, dgFormat)
    End Function

    ''' <summary>
    ''' Runs an edit's validation, closing the range message it may show (as the user would).
    ''' </summary>
    Private Sub Validate(table As cTable, row As Integer, col As Integer, dg_table As datagridTable)
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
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
    ''' cControl_408's setup read: the relay layout in 4.08 codes, read past the PCI part with its
    ''' emergency card slots.
    ''' </summary>
    <Fact>
    Public Sub ReceiveOnceGivesTheRelayLayoutInItsCodes()
        Dim bytes(RECEIVE_ONCE_SIZE - 1) As Byte
        bytes(10 + 1) = CByte(Controller_408_Tables.modConsts.Relays.LIGHT1)
        bytes(10 + 2) = CByte(Controller_408_Tables.modConsts.Relays.HUMIDIFIER)
        ' Emergency_1 after the units, relays, analog outputs, five bytes, the L bus (8), the relay
        ' cards (16) and the extension card.
        bytes(10 + 81 + 8 + 5 + 8 + 16 + 1) = 6
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(RECEIVE_ONCE).Bytes = bytes
        Dim table As New Controller_408_Tables.ReceiveOnce()
        ReadTable(table, Preferences(RECEIVE_ONCE, RECEIVE_ONCE_SIZE, 13))

        Assert.Equal(CInt(Controller_408_Tables.modConsts.Relays.LIGHT1), CInt(table.Relay(1)))
        Assert.Equal(CInt(Controller_408_Tables.modConsts.Relays.HUMIDIFIER), CInt(table.Relay(2)))
    End Sub

    ''' <summary>
    ''' The setup read again at the house's next connect, with the emergency card slot that the
    ''' configurator kept from the last one: the slot is listed once.
    ''' </summary>
    <Fact>
    Public Sub ReceiveOnceListsTheEmergencySlotOnceWhenReadAgain()
        Dim bytes(RECEIVE_ONCE_SIZE - 1) As Byte
        bytes(10 + 81 + 8 + 5 + 8 + 16 + 1) = 8
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(RECEIVE_ONCE).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(RECEIVE_ONCE, RECEIVE_ONCE_SIZE, 13)
        prefs.EmergencyCardSlotLocation = New List(Of Integer) From {8}
        Dim table As New Controller_408_Tables.ReceiveOnce()
        ReadTable(table, prefs)

        Assert.Equal(New Integer() {8}, table.EmergencyCardSlotLocation.ToArray())
    End Sub

    ''' <summary>
    ''' Temp And Timer Settings as cControl_408 opens it (with the 4.05 STD and the 4.03 Setup):
    ''' the set temperature row (4.08 code 277) shows no off or timer, and an edit of it goes out
    ''' in STD while the relay rows are sent as offsets from it.
    ''' </summary>
    <Fact>
    Public Sub TempTimerSettingsSendTheSetTemperatureInStdAndTheRelaysAsOffsets()
        Dim stdBytes As New List(Of Byte)
        For Each value As Single In {20.0F, 0.0F, 0.0F, 0.0F, 0.0F}
            stdBytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes = stdBytes.ToArray()
        Dim timerBytes(TEMP_TIMER_SETTINGS_SIZE - 1) As Byte
        ' Relay 1 (heat 1) in use, on 1 below and off at the set temperature.
        BitConverter.GetBytes(CShort(1)).CopyTo(timerBytes, 12)
        BitConverter.GetBytes(-1.0F).CopyTo(timerBytes, 16)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_TIMER_SETTINGS).Bytes = timerBytes

        Dim setupTable As New Controller_403_Tables.Setup()
        ReadTable(setupTable, Preferences(SETUP, 12, 1))
        Dim stdTable As New Controller_405_Tables.STD()
        ReadTable(stdTable, Preferences(STD_TABLE, 20, 2))
        Dim table As New Controller_408_Tables.TempTimerSettings()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(TEMP_TIMER_SETTINGS, TEMP_TIMER_SETTINGS_SIZE, 3), New List(Of Object) From {stdTable, setupTable})

        Assert.Equal(2, dg_table.GetDataTable.Rows.Count)
        Assert.Equal("Relay 277", dg_table(0, 0).ToString)
        Assert.Equal("", dg_table(0, 2).ToString)
        Assert.Equal("Relay 1", dg_table(1, 0).ToString)
        Assert.Equal(19.0, CDbl(dg_table(1, 1)), 1)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        dg_table(0, 1) = "22"
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))

        Assert.Equal(22.0F, BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(STD_TABLE).Bytes, 0), 3)
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_TIMER_SETTINGS).Bytes
        Assert.Equal(-3.0F, BitConverter.ToSingle(sent, 16), 3)
        Assert.Equal(-2.0F, BitConverter.ToSingle(sent, 20), 3)
    End Sub

    Private Function EggRoomBytes() As Byte()
        Dim bytes As New List(Of Byte)
        For Each value As Single In {20.0F, 22.0F, 25.0F, 24.0F, 27.0F, 26.0F, 30.0F, 28.0F}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        bytes.AddRange(BitConverter.GetBytes(CShort(60)))
        bytes.AddRange(BitConverter.GetBytes(CShort(70)))
        Return bytes.ToArray()
    End Function

    ''' <summary>
    ''' The egg room points: raising the heater's on point pushes its off point up to keep the gap,
    ''' and both go back to the controller.
    ''' </summary>
    <Fact>
    Public Sub EggRoomKeepsTheHeatersGapAndSendsTheEditBack()
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(EGG_ROOM).Bytes = EggRoomBytes()
        Dim table As New Controller_408_Tables.EggRoom()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(EGG_ROOM, 36, 1))
        Assert.Equal(25.0, CDbl(dg_table(1, 1)), 1)
        Assert.Equal("70", dg_table(4, 2).ToString)

        dg_table(0, 1) = "23"
        Validate(table, 0, 1, dg_table)
        Assert.Equal(23.2, CDbl(dg_table(0, 2)), 1)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(EGG_ROOM).Bytes
        Assert.Equal(23.0F, BitConverter.ToSingle(sent, 0), 3)
        Assert.Equal(23.2F, BitConverter.ToSingle(sent, 4), 3)
        Assert.Equal(CShort(70), BitConverter.ToInt16(sent, 34))
    End Sub

    ''' <summary>
    ''' A point outside its range (temperatures 0.2 to 50, humidity 0 to 100) or not a number
    ''' goes back to the last accepted one.
    ''' </summary>
    <Theory>
    <InlineData(0, 1, "51", "20.0")>
    <InlineData(4, 2, "101", "70")>
    <InlineData(3, 2, "abc", "28.0")>
    Public Sub EggRoomKeepsTheLastAcceptedPoint(row As Integer, col As Integer, entry As String, kept As String)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(EGG_ROOM).Bytes = EggRoomBytes()
        Dim table As New Controller_408_Tables.EggRoom()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(EGG_ROOM, 36, 1))
        dg_table(row, col) = entry
        Validate(table, row, col, dg_table)
        Assert.Equal(CDbl(kept), CDbl(dg_table(row, col)), 1)
    End Sub

    ''' <summary>
    ''' The egg room alarms (set point of Egg Room): each field read from its own place, and a low
    ''' temperature set above the high one drags the high one up before both go back.
    ''' </summary>
    <Fact>
    Public Sub EggRoomSetPointDragsTheHighAlarmAboveTheLowOne()
        Dim bytes As New List(Of Byte)
        bytes.AddRange(BitConverter.GetBytes(18.0F))
        bytes.AddRange(BitConverter.GetBytes(26.0F))
        For Each value As Short In {CShort(40), CShort(70), CShort(5)}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(EGG_ROOM_SET_POINT).Bytes = bytes.ToArray()
        Dim table As New Controller_408_Tables.EggRoomSetPoint()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(EGG_ROOM_SET_POINT, 14, 1))
        Assert.Equal(26.0, CDbl(dg_table(1, 1)), 1)
        Assert.Equal("70", dg_table(3, 1).ToString)
        Assert.Equal("5", dg_table(4, 1).ToString)

        dg_table(0, 1) = "30"
        Validate(table, 0, 1, dg_table)
        Assert.Equal(30.0, CDbl(dg_table(1, 1)), 1)
        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(EGG_ROOM_SET_POINT).Bytes
        Assert.Equal(30.0F, BitConverter.ToSingle(sent, 4), 3)
        Assert.Equal(CShort(5), BitConverter.ToInt16(sent, 12))
    End Sub

    ''' <summary>
    ''' The main screen's egg room reading, which cControl_408 shows: humidity in percent (255 when
    ''' missing) and temperature in hundredths (10000 when missing).
    ''' </summary>
    <Theory>
    <InlineData(65, 2350, "65", "23.5")>
    <InlineData(255, 10000, "- - -", "- - -")>
    Public Sub MainScreenShowsTheEggRoomReading(humidity As Byte, temperature As Short, humidityShown As String, temperatureShown As String)
        Dim bytes(MAIN_SCREEN_SIZE - 1) As Byte
        ' After the alarms (12), five status bytes, lights (4), curtains (8), outputs (81) and
        ' four humidities.
        bytes(114) = humidity
        ' After the flock to circuit breaker fields (28), 18 sensors, 2 emergency, wind chill,
        ' CO2, attic and the two pressures (all Short).
        BitConverter.GetBytes(temperature).CopyTo(bytes, 194)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(MAIN_SCREEN).Bytes = bytes
        Dim table As New Controller_408_Tables.MainScreen()
        ReadTable(table, Preferences(MAIN_SCREEN, MAIN_SCREEN_SIZE, 1))

        Assert.Equal(humidityShown, table.EggRoomHumidity)
        If temperatureShown = "- - -" Then
            Assert.Equal(temperatureShown, table.EggRoomTemperature)
        Else
            Assert.Equal(CDbl(temperatureShown), CDbl(table.EggRoomTemperature), 1)
        End If
    End Sub

    ''' <summary>
    ''' Analog Sensors (install menu): a stored code shows under its name, and the entry picked in
    ''' a card's list goes back as its code (position 13 of card 1 is the egg room humidity).
    ''' </summary>
    <Fact>
    Public Sub AnalogSensorsShowTheStoredCodeAndSendThePickedOne()
        Dim bytes(ANALOG_SENSORS_SIZE - 1) As Byte
        bytes(1) = CByte(Controller_408_Tables.modConsts.AnalogSensorsCodes.HumidityOut)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(ANALOG_SENSORS).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(ANALOG_SENSORS, ANALOG_SENSORS_SIZE, 1)
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each code As String In [Enum].GetNames(GetType(Controller_408_Tables.modConsts.AnalogSensorsCodes))
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({"New_AnalogSensor_" & code, "Sensor " & code, ""})
            words.Add(word, "New_AnalogSensor_" & code)
        Next
        prefs.LangCollection = words
        Dim table As New Controller_408_Tables.AnalogSensors()
        Dim dg_table As datagridTable = OpenTable(table, prefs)
        Assert.Equal("Sensor HumidityOut", dg_table(0, 1).ToString)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        dg_display(1, 1) = 13
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(ANALOG_SENSORS).Bytes
        Assert.Equal(CByte(Controller_408_Tables.modConsts.AnalogSensorsCodes.HumidityOut), sent(1))
        Assert.Equal(CByte(Controller_408_Tables.modConsts.AnalogSensorsCodes.EggRoomHumidity), sent(2))
    End Sub

    ''' <summary>
    ''' Egg room history (collected for breeders): each day's record read in its controller order
    ''' (average, minimum, maximum), temperatures in hundredths, humidity in tenths, and a missing
    ''' reading (10000, 1000) shown as not available.
    ''' </summary>
    <Fact>
    Public Sub HistoryEggRoomReadsTheDaysFromWhereThePCStopped()
        Dim history As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(HISTORY_EGG_ROOM).Bytes
        Dim days As Short()() = {New Short() {1, 1, 2300, 2100, 2500, 655, 600, 700},
                                 New Short() {2, 2, 2300, 2200, 2400, 650, 640, 660},
                                 New Short() {3, 3, 10000, 10000, 10000, 1000, 1000, 1000}}
        For day As Integer = 0 To 2
            For field As Integer = 0 To 7
                BitConverter.GetBytes(days(day)(field)).CopyTo(history, day * 16 + field * 2)
            Next
        Next
        Dim prefs As TablesPreferencesInitiator = Preferences(HISTORY_EGG_ROOM, 16, 1)
        Dim words As New LanguageCollection(Lang.ENGLISH)
        Dim word As New ControllerLanguage(Lang.ENGLISH)
        word.KeyLanguagesStr.AddRange({"PP_na", "n/a", ""})
        words.Add(word, "PP_na")
        prefs.LangCollection = words
        Dim table As New Controller_408_Tables.HistoryEggRoom()
        table.PCTableIndex = 2
        table.CurrentControllerTableIndex = 3
        table.StartReadProcess()
        table.InitializeTable(prefs)
        Do
            Assert.True(table.ReadData(CONTROLLER_ID, 0US))
            table.ProcessReceivedBlockOfData()
        Loop Until table.DoneReadProcess()
        table.DequeueData()

        Dim rows As DataRow() = table.TableDB.AsEnumerable().ToArray()
        Assert.Equal({2, 3}, rows.Select(Function(r) CInt(r("GrowthDay"))).ToArray())
        Assert.Equal(22.0, CDbl(rows(0)("TemperateMinimum")), 1)
        Assert.Equal(23.0, CDbl(rows(0)("TemperateAverage")), 1)
        Assert.Equal(64.0, CDbl(rows(0)("HumidityMinimum")), 1)
        Assert.Equal("n/a", CStr(rows(1)("TemperateMaximum")))
        Assert.Equal("n/a", CStr(rows(1)("HumidityAverage")))
    End Sub

    ''' <summary>
    ''' Temp Definition (install menu) names its devices by their 4.08 groups: a heater with its
    ''' number, and the egg room and natural settings above the AS relays.
    ''' </summary>
    <Fact>
    Public Sub TempDefinitionNamesTheEggRoomAndTheSettingsAboveTheAsRelays()
        Dim bytes(TEMP_DEFINITION_SIZE - 1) As Byte
        Dim devices As Short() = {CShort(Controller_408_Tables.modConsts.Relays.HEAT1), CShort(Controller_408_Tables.modConsts.Relays.EGG_ROOM), CShort(Controller_408_Tables.modConsts.Relays.NATURAL)}
        For i As Integer = 0 To devices.Length - 1
            ' Record 0 is not a device; each record is the device (Short) and its sensors (Integer).
            BitConverter.GetBytes(devices(i)).CopyTo(bytes, (i + 1) * 6)
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_DEFINITION).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_DEFINITION, TEMP_DEFINITION_SIZE, 1)
        Dim words As New LanguageCollection(Lang.ENGLISH)
        For Each pair As String() In {New String() {"Temp_Def_Heaters", "Heater"}, New String() {"Temp_Def_EGG_ROOM", "Egg room"}, New String() {"Temp_Def_NATURAL", "Natural"}}
            Dim word As New ControllerLanguage(Lang.ENGLISH)
            word.KeyLanguagesStr.AddRange({pair(0), pair(1), ""})
            words.Add(word, pair(0))
        Next
        prefs.LangCollection = words
        Dim dg_table As datagridTable = OpenTable(New Controller_408_Tables.TempDefinition(), prefs)

        Assert.Equal({"Heater 1", "Egg room", "Natural"}, Enumerable.Range(0, 3).Select(Function(r) dg_table(r, 0).ToString.Trim()).ToArray())
    End Sub

    ''' <summary>
    ''' Temp Definition shows the devices up to the first empty record and sends the others back
    ''' as they were; read again (the window's refresh) it shows what the controller holds now.
    ''' </summary>
    <Fact>
    Public Sub TempDefinitionSendsOnlyTheShownDevicesAndShowsTheNewOnesWhenReadAgain()
        Dim bytes(TEMP_DEFINITION_SIZE - 1) As Byte
        BitConverter.GetBytes(CShort(Controller_408_Tables.modConsts.Relays.HEAT1)).CopyTo(bytes, 6)
        BitConverter.GetBytes(1).CopyTo(bytes, 8)
        ' Record 2 is empty; record 3 holds heater 2 with sensor 2.
        BitConverter.GetBytes(CShort(Controller_408_Tables.modConsts.Relays.HEAT2)).CopyTo(bytes, 18)
        BitConverter.GetBytes(2).CopyTo(bytes, 20)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_DEFINITION).Bytes = bytes
        Dim prefs As TablesPreferencesInitiator = Preferences(TEMP_DEFINITION, TEMP_DEFINITION_SIZE, 1)
        prefs.NofAnalogInputCards = 1
        Dim words As New LanguageCollection(Lang.ENGLISH)
        Dim word As New ControllerLanguage(Lang.ENGLISH)
        word.KeyLanguagesStr.AddRange({"Temp_Def_Heaters", "Heater", ""})
        words.Add(word, "Temp_Def_Heaters")
        prefs.LangCollection = words
        Dim table As New Controller_408_Tables.TempDefinition()
        Dim dg_table As datagridTable = OpenTable(table, prefs)
        Assert.Equal(1, dg_table.GetDataTable.Rows.Count)

        table.UpdateStruct(dg_table, ShowGrid(dg_table))
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_DEFINITION).Bytes
        Assert.Equal({1, 0, 2}, {BitConverter.ToInt32(sent, 8), BitConverter.ToInt32(sent, 14), BitConverter.ToInt32(sent, 20)})

        BitConverter.GetBytes(CShort(Controller_408_Tables.modConsts.Relays.HEAT2)).CopyTo(sent, 6)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMP_DEFINITION).Bytes = sent
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal("Heater 2", dg_table(0, 0).ToString.Trim())
    End Sub

    ''' <summary>
    ''' Water And Feed's set point on a live production house: the duration stays within 0 to 999,
    ''' and the edit goes back with the level the controller holds.
    ''' </summary>
    <Fact>
    Public Sub WaterAndFeedSetPointKeepsTheDurationInRangeAndSendsIt()
        Dim bytes As New List(Of Byte) From {0, 0, 0, 5, 0, 0}
        bytes.AddRange(BitConverter.GetBytes(CShort(30)))
        For Each value As Single In {0.0F, 0.0F, 0.0F, 0.0F, 1.0F}
            bytes.AddRange(BitConverter.GetBytes(value))
        Next
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(SYS_WATER_AND_FEED).Bytes = bytes.ToArray()
        Dim table As New Controller_408_Tables.Sys_WaterAndFeed()
        ReadTable(table, Preferences(SYS_WATER_AND_FEED, SYS_WATER_AND_FEED_SIZE, 1))
        table.ProductionType = PP_ProductionType.PP_Live_Production
        ' The table window hands in how the lower grid (the feed days) is shown.
        table.UpdateLowerGridMethod = Sub(grid) Return
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Assert.Equal("5", dg_table(0, 1).ToString)
        Assert.Equal("30", dg_table(1, 1).ToString)

        dg_table(1, 1) = "1000"
        Validate(table, 1, 1, dg_table)
        Assert.Equal("30", dg_table(1, 1).ToString)
        dg_table(1, 1) = "45"
        Validate(table, 1, 1, dg_table)

        Dim dg_display As datagridDisplay = ShowGrid(dg_table)
        Assert.True(table.PrepareGridForDisplay(dg_display))
        table.UpdateStruct(dg_table, dg_display)
        table.CopyData(DataDirection.TO_BYTES)
        Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        Dim sent As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(SYS_WATER_AND_FEED).Bytes
        Assert.Equal(CByte(5), sent(3))
        Assert.Equal(CShort(45), BitConverter.ToInt16(sent, 6))
    End Sub

    ''' <summary>
    ''' Hot key 10: the egg room reading in hundredths of a degree, 10000 when the sensor is missing.
    ''' </summary>
    <Theory>
    <InlineData(2350, "23.5")>
    <InlineData(10000, "- - -")>
    Public Sub HotKeyEggRoomShowsTheRoomTemperature(temperature As Short, shown As String)
        Dim bytes(33) As Byte
        BitConverter.GetBytes(temperature).CopyTo(bytes, 0)
        BitConverter.GetBytes(CShort(55)).CopyTo(bytes, 2)
        m_objStandIn.Controllers(CONTROLLER_ID).Tables(HK_EGG_ROOM).Bytes = bytes
        Dim table As New Controller_408_Tables.HK_EggRoom()
        Dim dg_table As datagridTable = OpenTable(table, Preferences(HK_EGG_ROOM, 34, 1))
        If shown = "- - -" Then
            Assert.Equal(shown, dg_table(0, 0).ToString)
        Else
            Assert.Equal(CDbl(shown), CDbl(dg_table(0, 0)), 1)
        End If
        Assert.Equal("55", dg_table(0, 1).ToString)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In m_listForms
            form.Dispose()
        Next
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
