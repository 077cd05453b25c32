Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' An RFS6 (5.2) house through cControl_RFS6 as the site loads it, against the controller stand-in.
''' </summary>
<Collection("WinForms")>
Public Class RFS6ControllerTests

    ' Receive once: kg, a single line. Feed consumption history: its property table (signatures 7
    ' and 9, the controller at record 3) and three records (date, index, daily, hoppers, total). Main screen: the alarm part, mode 2 (feeding), silo 2500
    ' (a Single at byte 26). Feed time line 1: 06:00 to 07:00, hopper 1 50.
    Friend Shared Function StandIn() As XElement
        Dim history As String = String.Concat(Enumerable.Range(1, 3).Select(Function(r) BitConverter.ToString(
            BitConverter.GetBytes(CUShort(22629 + r)).Concat(BitConverter.GetBytes(CUShort(r))).Concat(BitConverter.GetBytes(CShort(100 * r))).
            Concat(New Byte(7) {}).Concat(BitConverter.GetBytes(CUInt(1000 * r))).ToArray()).Replace("-", "")))
        Dim mainScreen As String = New String("0"c, 24) & "02" & New String("0"c, 26) & "00401C45"
        Return _
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="5" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000000020500"/>
                    <Table Command="33" Size="4" Data="00010001"/>
                    <Table Command="21" Size="42" Data=<%= mainScreen %>/>
                    <Table Command="9" Size="120" Data="6801A4013200"/>
                    <Table Command="30" Size="12" Data="070000000900000003000000"/>
                    <Table Command="24" Size="180" RecordSize="18" Data=<%= history %>/>
                </Controller>
            </ControllerStandIn>
    End Function

    <Fact>
    Public Sub ShowsTheMainScreenAndSendsAnEditedFeedTime()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_RFS6(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RFS6)

            Assert.Equal(MainScreenTableReadProcessStates.Complete, control.ReadAndDisplayMainScreenData())
            Dim manager As clsMainScreenParametersManager = program.MainScreenParameters
            Assert.Equal("2500", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.Silo_1, ProgramController.CONTROLLER_ID)))
            Assert.Equal("Mode2", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.Mode, ProgramController.CONTROLLER_ID)))

            Dim table As DataTable = program.OpenTable(control, "CONTROL", "Feed Time")
            Assert.Equal({"06:00", "07:00", "50"}, {CStr(table.Rows(0)(1)), CStr(table.Rows(0)(2)), CStr(table.Rows(0)(3))})
            table.Rows(0)(1) = "09:30"
            program.SendTable(control)
            Assert.Equal(New Byte() {&H3A, 2, &HA4, 1, 50, 0}, program.StoredBytes(9).Take(6).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ShowsTheFeedConsumptionHistoryAndItsChart()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_RFS6(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RFS6)

            control.SetReferenceToRequestedControllerTable("HISTORY", "Feed Consumption", "Feed Consumption", New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() program.FormMember(Of DataTable)("dt_tables").Rows.Count = 3 AndAlso control.HistoryProcessState = 0)
            Assert.DoesNotContain("Set_Reference", program.LoggedText())
            Dim table As DataTable = program.FormMember(Of DataTable)("dt_tables")
            Assert.Equal({"100", "200", "300"}, table.AsEnumerable().Select(Function(row) CStr(row("Daily"))).ToArray())

            control.LoadChart()
            Dim chart As Form = Application.OpenForms.OfType(Of Form)().Single(Function(f) f.GetType().Name = "frmChart")
            Try
                Dim series As Dundas.Charting.WinControl.Series = chart.Controls.Find("Chart", True).OfType(Of Dundas.Charting.WinControl.Chart)().Single().Series(0)
                Assert.Equal({100.0, 200.0, 300.0}, series.Points.Take(3).Select(Function(point) point.YValues(0)).ToArray())
                ' The series is named by the grid's column header (the language file's text).
                Assert.Equal("Daily", series.Name)
            Finally
                chart.Dispose()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The collect's tables made after a history was opened on screen: each keeps its own name (the
    ''' preferences hold the screen's) and saves through the collect manager the site hands the house.
    ''' </summary>
    <Fact>
    Public Sub TheCollectTablesAfterAHistoryOnScreenKeepTheirNamesAndTheCollectsSave()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_RFS6(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RFS6)
            control.SetReferenceToRequestedControllerTable("HISTORY", "Feed Consumption", "Feed Consumption", New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() program.FormMember(Of DataTable)("dt_tables").Rows.Count = 3 AndAlso control.HistoryProcessState = 0)

            ' clsSite's collect of the house: its collect manager, then its chosen tables.
            Dim collect As New clsHistoryCollectManager(False)
            control.SetCollectManagerObject(collect)
            control.ForSensorDBUpload = True
            control.SetTableForCollectList(New List(Of String) From {"Feed Consumption", "Alarms"})
            Dim tables As List(Of Object) = control.GetCollectHistoryTablesList()
            Assert.Equal({"Alarms", "Feed Consumption"}, tables.Select(Function(table) CStr(table.TableName)).ToArray())
            Assert.All(tables, Sub(table) Assert.Same(collect, CType(table, SolnoLio.cHistoryTable).SaveHistoryTableDatabaseFunction.Target))
        End Using
    End Sub

    ''' <summary>
    ''' A 5.1 controller gives no line count (ReceiveOnce is read from 5.2): History > Hoppers
    ''' Consumption shows its records by their dates.
    ''' </summary>
    <Fact>
    Public Sub ShowsTheHoppersConsumptionOfAControllerWithNoLineCount()
        Dim settings As XElement = StandIn()
        settings...<Table>.First(Function(table) table.@Command = "1").@Data = "000000010500"
        Using program As New ProgramController(settings)
            Dim control As New cControl_RFS6(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RFS6)

            control.SetReferenceToRequestedControllerTable("HISTORY", "Hoppers Consumption", "Hoppers Consumption", New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() program.FormMember(Of DataTable)("dt_tables").Rows.Count = 3 AndAlso control.HistoryProcessState = 0)
            Dim table As DataTable = program.FormMember(Of DataTable)("dt_tables")
            Assert.Equal({New Date(2024, 3, 6), New Date(2024, 3, 8)}.Select(Function(day) day.ToShortDateString()).ToArray(), {CStr(table.Rows(0)("Date")), CStr(table.Rows(2)("Date"))})
        End Using
    End Sub

End Class
