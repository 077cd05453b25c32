Imports System.IO
Imports System.IO.Ports
Imports System.Reflection
Imports Communication
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' The 2.82 tables read and send their bytes through CommunicationManager's MessageAssembly, which
''' talks to the controller stand-in, as cControl2_82 hands it to them in the preferences set.
''' </summary>
<Collection("WinForms")>
Public Class BelrirelTests
    Implements IDisposable

    Private Const CONTROLLER_ID As Byte = 9
    Private Const TEMPERATURE_CURVE As Short = 30
    ''' <summary>
    ''' A 2-byte day plus five 4-byte Singles makes 2+20=22 bytes per record, so the 242 bytes of
    ''' command 30 hold 11 records.
    ''' </summary>
    Private Const CURVE_RECORD As Integer = 22

    Private ReadOnly m_strFolder As String = Path.Combine(Path.GetTempPath(), "belrirel_" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_objEventManager As New clsEventsManager
    Private m_objStandIn As ControllerStandIn.StandIn
    Private m_objCommunication As CommunicationManager

    Public Sub New()
        Directory.CreateDirectory(m_strFolder)
        m_objStandIn = New ControllerStandIn.StandIn(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="9" Type="28" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="30" Size="242"/>
                    <Table Command="126" Size="164"/>
                </Controller>
            </ControllerStandIn>)
        m_objStandIn.Start()
        m_objCommunication = ConnectedToStandIn(m_objStandIn, m_objEventManager, m_strFolder)
    End Sub

    Private Function Preferences() As TablesPreferencesInitiator
        Dim prefs As New TablesPreferencesInitiator(m_objCommunication.MessageAssembly)
        prefs.EventManager = m_objEventManager
        prefs.LangCollection = New LanguageCollection(Lang.ENGLISH)
        prefs.m_objControllerCommandsSet = <Commands>
                                              <Command_30><Size>242</Size><Version>1</Version></Command_30>
                                              <Command_126><Size>164</Size><Version>6</Version></Command_126>
                                          </Commands>
        Return prefs
    End Function

    ''' <summary>Day, vent, heat, cool, low and high alarm of one curve record.</summary>
    Private Sub PutCurveRecord(ByVal record As Integer, ByVal day As Short, ParamArray temperatures As Single())
        ' Record r starts at r*22, with the day first and each temperature at +2, +6, +10 and so
        ' on, so record 2's vent lies at 46.
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMPERATURE_CURVE).Bytes
        BitConverter.GetBytes(day).CopyTo(bytes, record * CURVE_RECORD)
        For i As Integer = 0 To temperatures.Length - 1
            BitConverter.GetBytes(temperatures(i)).CopyTo(bytes, record * CURVE_RECORD + 2 + 4 * i)
        Next
    End Sub

    ''' <summary>
    ''' Field 0 is vent, 1 heat, 2 cool, 3 low alarm and 4 high alarm, in the order PutCurveRecord
    ''' writes them.
    ''' </summary>
    Private Function CurveValue(ByVal record As Integer, ByVal field As Integer) As Single
        Return BitConverter.ToSingle(m_objStandIn.Controllers(CONTROLLER_ID).Tables(TEMPERATURE_CURVE).Bytes, record * CURVE_RECORD + 2 + 4 * field)
    End Function

    ''' <summary>Reads the temperature curve and lays it into a grid, as the table window does.</summary>
    Private Function OpenCurve(ByVal table As Belrirel.TemperatureCurve) As datagridTable
        table.InitializeTable(Preferences())
        Assert.True(table.ReadData(CONTROLLER_ID, 0US))
        table.CopyData(DataDirection.FromBufferToTable)
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)
        Return dg_table
    End Function

    <Fact>
    Public Sub MainScreenReadAsFarmNetReadsItGivesTheRecordAndTheNack()
        ' Alarm block: one critical alarm (5); relay output 3 in Normal; growth day 21.
        Dim bytes As Byte() = m_objStandIn.Controllers(CONTROLLER_ID).Tables(126).Bytes
        BitConverter.GetBytes(&H101S).CopyTo(bytes, 0)
        BitConverter.GetBytes(5S).CopyTo(bytes, 2)
        ' Relay statuses are one byte each from offset 32, so output 3 is byte 35; the growth day
        ' Short sits at 74.
        bytes(32 + 3) = RelayStatus.Normal
        BitConverter.GetBytes(21S).CopyTo(bytes, 74)
        Dim screen As New Belrirel.MainScreen()
        screen.InitializeTable(Preferences())

        ' ReadMainScreen returns the protocol result as a number. The bytes it got are decoded
        ' only by the FROM_RAW_DATA_TO_TABLE copy.
        Assert.Equal(CInt(ProtocolError.SUCCESS), screen.ReadMainScreen(CONTROLLER_ID, False))
        screen.CopyData(DataDirection.FROM_RAW_DATA_TO_TABLE)
        Assert.Equal(21S, screen.MainScreen.Day)
        ' Only output 3 was set to Normal and counts as on; output 4, left at 0, does not.
        Assert.True(screen.RelayStatusOn(3))
        Assert.False(screen.RelayStatusOn(4))
        Assert.Equal(Alarm_Status.Critical_Alarm, screen.Global_Alarm_Status)

        m_objStandIn.Controllers(CONTROLLER_ID).Tables.Remove(126)
        Assert.Equal(CInt(ProtocolError.NackUnknown), screen.ReadMainScreen(CONTROLLER_ID, False))
    End Sub

    <Fact>
    Public Sub TemperatureCurveShowsTheControllersBytesAndSendsTheEditBack()
        ' Grid row 1 shows record 2, day 7, as the asserts below check; record 0 stays zero.
        PutCurveRecord(1, 1, 32.0F, 31.0F, 35.0F, 29.0F, 38.0F)
        PutCurveRecord(2, 7, 28.0F, 27.0F, 31.0F, 25.0F, 34.0F)
        Dim table As New Belrirel.TemperatureCurve()
        Dim dg_table As datagridTable = OpenCurve(table)

        ' The grid sits on a shown form, which gives it the binding context it needs to build rows
        ' for PrepareGridForDisplay and the cell asserts.
        Using form As New Form
            Dim grid As New DataGridView
            Dim caption As New Label
            form.Controls.Add(grid)
            form.Controls.Add(caption)
            form.Show()
            grid.AllowUserToAddRows = False
            grid.DataSource = dg_table.GetDataTable
            Dim dgFormat As New datagridFormat
            dgFormat.Initialize(dg_table.GetDataTable)
            Dim dg_display As New datagridDisplay(grid, caption, dgFormat)
            Assert.True(table.PrepareGridForDisplay(dg_display))
            Assert.Equal("7", CStr(grid.Rows(1).Cells(0).Value))
            Assert.Equal(28.0, Val(grid.Rows(1).Cells(1).Value))

            ' Vent 26 is below the row's heat (27), so heat follows it down; low alarm (25) stays.
            dg_table(1, 1, -1) = "26"
            table.ValueValidation(1, 1, dg_table)
            Assert.Equal(26.0, Val(dg_table(1, 2, -1)))
            ' UpdateStruct pulls the edited row back into the structure, then ToPeripheralArray
            ' fills the bytes TransmitData writes to command 30.
            table.UpdateStruct(dg_table, dg_display)
            table.CopyData(DataDirection.ToPeripheralArray)
            Assert.True(table.TransmitData(CONTROLLER_ID, 0US))
        End Using

        ' Record 2 now holds vent 26 and heat 26, while cool 31 and low alarm 25 are unchanged;
        ' record 1 keeps vent 32.
        Assert.Equal({26.0F, 26.0F, 31.0F, 25.0F}, {CurveValue(2, 0), CurveValue(2, 1), CurveValue(2, 2), CurveValue(2, 3)})
        Assert.Equal(32.0F, CurveValue(1, 0))
    End Sub

    <Fact>
    Public Sub DraggingACurvePointWritesTheValueIntoTheGridThroughItsRules()
        ' SettingFolder points at the test's temp folder, which Dispose deletes.
        DalnoMex.modConsts.SettingFolder = m_strFolder & Path.DirectorySeparatorChar
        PutCurveRecord(1, 1, 32.0F, 31.0F, 35.0F, 29.0F, 38.0F)
        PutCurveRecord(2, 7, 28.0F, 27.0F, 31.0F, 25.0F, 34.0F)
        Dim table As New Belrirel.TemperatureCurve()
        Dim dg_table As datagridTable = OpenCurve(table)
        Assert.True(table.LoadChart(dg_table, m_strFolder & Path.DirectorySeparatorChar, "Controller:9"))
        ' The chart is private to cTable and is taken from m_objChart by reflection.
        Dim chart As ZalviNo.Chart = GetType(cTable).GetField("m_objChart", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(table)
        Try
            ' The vent point of day 7 is dragged down to 24.5 and the mouse let go.
            Dim drawn As Dundas.Charting.WinControl.Chart = chart.ActiveChart
            ' Point 1 of series 0 is day 7's vent; calling OnMouseUp by reflection acts as the
            ' user letting go after a drag.
            drawn.Series(0).Points(1).YValues(0) = 24.5
            GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(drawn, {New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0)})

            Assert.Equal("24.5", CStr(dg_table(1, 1, -1)))
            ' Heat and low alarm are pulled down with vent, and the chart shows what the grid holds.
            Assert.Equal(24.5, Val(dg_table(1, 2, -1)))
            Assert.Equal(24.5, Val(dg_table(1, 4, -1)))
            ' Series 1 is heat, and its day 7 point shows the 24.5 the grid rules set, not the 27
            ' it was read with.
            Assert.Equal(24.5, drawn.Series(1).Points(1).YValues(0))
        Finally
            ' CloseChart runs even when an assert fails.
            chart.CloseChart()
        End Try
    End Sub

    <Fact>
    Public Sub ByTimeLevelsKeepTheMinimumBelowTheMaximumAndTimesInTheClock()
        ' The preferences carry only the version and the language, so the grid starts from the
        ' table's empty structure.
        Dim table As New Belrirel.MinMaxLevelByTime()
        table.InitializeTable(New TablesPreferencesInitiator() With {.Table_Version = 1, .LangCollection = New LanguageCollection(Lang.ENGLISH)})
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        ' Column 2 is the maximum and column 1 the minimum: a minimum of 8 above a maximum of 5
        ' raises the maximum to 8.
        dg_table(0, 2, -1) = "5"
        table.ValueValidation(0, 2, dg_table)
        dg_table(0, 1, -1) = "8"
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal({"8", "8"}, {CStr(dg_table(0, 1, -1)), CStr(dg_table(0, 2, -1))})

        ' Text that is no number gets the last accepted value back; a time is written as the clock.
        dg_table(0, 1, -1) = "x"
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal("8", CStr(dg_table(0, 1, -1)))
        ' Column 0 is the time, and 1230 is rewritten as 12:30.
        dg_table(0, 0, -1) = "1230"
        table.ValueValidation(0, 0, dg_table)
        Assert.Equal("12:30", CStr(dg_table(0, 0, -1)))
    End Sub

    <Fact>
    Public Sub SoftMinLevelsKeepColdMinMinAndMaxInOrder()
        Dim table As New Belrirel.MinMaxLevelDay()
        ' The level control mode is set before InitializeTable.
        table.LevelControl = Belrirel.modConsts.LevelControl.CM_SoftMin
        table.InitializeTable(New TablesPreferencesInitiator() With {.Table_Version = 1, .LangCollection = New LanguageCollection(Lang.ENGLISH)})
        table.SetRowsAndColsNum()
        Dim dg_table As New datagridTable()
        dg_table.Initialize(New DataTable())
        table.AddRowsAndColumnsToDatatable(dg_table)
        table.ConvertDataFromStructureToDataTable(dg_table)

        ' Max 4, min 3, then a cold min of 6: min and max both come up to it.
        dg_table(0, 3, -1) = "4"
        table.ValueValidation(0, 3, dg_table)
        dg_table(0, 2, -1) = "3"
        table.ValueValidation(0, 2, dg_table)
        ' Cold min in column 1 is the lowest of the three, so 6 above min 3 and max 4 pulls both
        ' up to 6.
        dg_table(0, 1, -1) = "6"
        table.ValueValidation(0, 1, dg_table)
        Assert.Equal({6.0, 6.0, 6.0}, {Val(dg_table(0, 1, -1)), Val(dg_table(0, 2, -1)), Val(dg_table(0, 3, -1))})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_objCommunication.Disconnect()
        m_objStandIn.Stop()
        Try
            Directory.Delete(m_strFolder, True)
        Catch ex As Exception
        End Try
    End Sub

End Class
