Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' A Smart (1.6) house through cControl_Smart as the site loads it, against the controller stand-in.
''' </summary>
<Collection("WinForms")>
Public Class SmartControllerTests

    ' Receive once (version 2): relay 3 drives cooler 1 (group 9, device 0), the other relays
    ' none; one cooler; a Smart Cool, Celsius. Main screen: relay 3 on, growth day 21. Settings:
    ' cooling to humidity 70 (byte 178). System (layout 2): relay 3 the cooler, the other relays 0
    ' (the choice "None"), curtain 1 open 30 and close 45, the clock 12:30, the rest 0. History: its
    ' property table (signatures 7 and 9, the controller at record 3) and three hourly records
    ' (hour, day, humidity, temperatures, water, feed, index).
    Friend Shared Function StandIn() As XElement
        Dim none As String = "00FFFF00"
        Dim receiveOnce As String = none & none & "09000000" & String.Concat(Enumerable.Repeat(none, 7)) &
            String.Concat(Enumerable.Range(0, 12).Select(Function(i) If(i = 9, "01000000", "00000000"))) &
            "0000000000000000" & "020000000000000000"
        Dim mainScreen As String = New String("0"c, 24) & none & "00000000" & none & "00000000" & "0900000001000000" & String.Concat(Enumerable.Repeat(none & "00000000", 7)) &
            New String("0"c, 52) & "1500"
        Dim history As String = String.Concat(Enumerable.Range(1, 3).Select(Function(r) BitConverter.ToString(
            New Short() {7, 21, 653, 2500, 2400, 2600, 2300, 2500, 2500, 2500, 1500, CShort(10 * r), 20, CShort(r)}.
            SelectMany(Function(value) BitConverter.GetBytes(value)).ToArray()).Replace("-", "")))
        Dim settings As String = New String("0"c, 356) & "4600"
        Dim system As String = New String("0"c, 16) & "09000000" & New String("0"c, 56) & "1E002D0000000000" & "0C1E0000" & New String("0"c, 36)
        Return _
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="61" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000000060100"/>
                    <Table Command="12" Size="105" Data=<%= receiveOnce %>/>
                    <Table Command="11" Size="153" Data=<%= mainScreen %>/>
                    <Table Command="26" Size="432" Data=<%= settings %>/>
                    <Table Command="27" Size="70" Data=<%= system %>/>
                    <Table Command="14" Size="12" Data="070000000900000003000000"/>
                    <Table Command="15" Size="280" RecordSize="28" Data=<%= history %>/>
                </Controller>
            </ControllerStandIn>
    End Function

    <Fact>
    Public Sub ShowsTheMainScreenAndSendsEditedSettings()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Smart(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.SMART)

            Assert.Equal(MainScreenTableReadProcessStates.READ_TABLE_SUCCEEDED, control.ReadAndDisplayMainScreenData())
            Dim manager As clsMainScreenParametersManager = program.MainScreenParameters
            Assert.Equal("21", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.Growth_Day, ProgramController.CONTROLLER_ID)))
            ' One cooler, on: the active relay count of its group.
            Assert.Equal("1", CStr(manager.GetItemValueByKey(MainScreenParametersKeys.Cooling, ProgramController.CONTROLLER_ID)))

            ' The settings rows: text, value, key.
            Dim table As DataTable = program.OpenTable(control, "MAIN", "Settings")
            Dim toHumidity As DataRow = table.Rows.Cast(Of DataRow)().First(Function(row) row(2).ToString() = "CoolingSetting.To_Hum")
            Assert.Equal("70", CStr(toHumidity(1)))
            toHumidity(1) = 80
            program.SendTable(control)
            Assert.Equal(New Byte() {80, 0}, program.StoredBytes(26).Skip(178).Take(2).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub OpensTheSystemTableAndSendsAChangedRelay()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Smart(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.SMART)

            Dim table As DataTable = program.OpenTable(control, "MAIN", "System")
            Dim value As Func(Of String, String) = Function(key) CStr(table.Rows.Cast(Of DataRow)().First(Function(row) row(2).ToString() = key)(1))
            Assert.Equal({"30", "45", "12:30"}, {value("System.Curt1.Open"), value("System.Curt1.Close"), value("System.Time")})

            ' The relay rows (a Smart Cool has four) show each relay's choice; one changed and sent.
            Dim relays As DataRow() = table.Rows.Cast(Of DataRow)().Where(Function(row) row(0).ToString().StartsWith("Relay")).ToArray()
            Assert.Equal({"None", "None", "Cool", "None"}, relays.Select(Function(row) CStr(row(1)).Trim()).ToArray())
            Dim expected As Byte() = program.StoredBytes(27).ToArray()
            expected(0) = 3
            relays(0)(1) = "Fan 1"
            program.SendTable(control)
            ' Relay 1 now fan 1 (group 3); relay 3's cooler, the curtains and the clock as they were.
            Assert.Equal(expected, program.StoredBytes(27))
        End Using
    End Sub

    <Fact>
    Public Sub ShowsTheHistoryAndItsChart()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Smart(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.SMART)

            control.SetReferenceToRequestedControllerTable("HISTORY", "History", "Historia", New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() program.FormMember(Of DataTable)("dt_tables").Rows.Count = 3 AndAlso control.HistoryProcessState = 0)
            Assert.DoesNotContain("Set_Reference", program.LoggedText())
            Dim table As DataTable = program.FormMember(Of DataTable)("dt_tables")
            Assert.Equal({"10", "20", "30"}, table.AsEnumerable().Select(Function(row) CStr(row("Water"))).ToArray())

            control.LoadChart()
            Dim chart As Form = Application.OpenForms.OfType(Of Form)().Single(Function(f) f.GetType().Name = "frmChart")
            Try
                Assert.NotEmpty(chart.Controls.Find("Chart", True).OfType(Of Dundas.Charting.WinControl.Chart)().Single().Series(0).Points)
            Finally
                chart.Dispose()
            End Try
        End Using
    End Sub

End Class
