Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' An RSW2 (7.3) house through cControl_Rsw2 as the site loads it, against the controller stand-in.
''' </summary>
<Collection("WinForms")>
Public Class Rsw2ControllerTests

    ' Receive once: kg, GP, feed by quantity, feed cycle. Main screen (version 3): the alarm part,
    ' daily feed 150 and 80, silo 4321 and 7777 (odd amounts), mode, auger 1 on, auger 2 off, alarm, feed by
    ' quantity and feed cycle on. Feed time line 1: 06:00 to 07:00, on 5, off 10. Light line 1:
    ' 06:00 to 18:00. Feed supply
    ' history: its property table (signatures 7 and 9, the controller at record 3) and three records
    ' (date, growth day, index, supply 1 and 2, inventory 1 and 2).
    Friend Shared Function StandIn() As XElement
        ' Each record is seven little-endian Shorts, 14 bytes as RecordSize says; for r = 2 they
        ' are 22631, 2, 2, 200, 100, 3800, 3000. Replace drops BitConverter.ToString's dashes so
        ' the bytes read as one hex string, e.g. 200 becomes C800.
        Dim history As String = String.Concat(Enumerable.Range(1, 3).Select(Function(r) BitConverter.ToString(
            New Short() {CShort(22629 + r), CShort(r), CShort(r), CShort(100 * r), CShort(50 * r), CShort(4000 - 100 * r), 3000}.
            SelectMany(Function(value) BitConverter.GetBytes(value)).ToArray()).Replace("-", "")))
        ' All values are little-endian. The main screen holds 12 zero bytes, then 9600 = 150 and
        ' 5000 = 80, then E110 = 0x10E1 = 4321 and 611E = 0x1E61 = 7777, then six flag bytes.
        ' Command 43's 2602 is 0x0226 = 550 = 9 × 60 + 10, the 09:10 read at key 4. Feed time
        ' 6801A401 is 360 and 420 (06:00, 07:00); light 68013804 is 360 and 1080 (06:00, 18:00).
        Return _
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="4" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000000030700"/>
                    <Table Command="53" Size="4" Data="00000101"/>
                    <Table Command="44" Size="26" Data="00000000000000000000000096005000E110611E000100000101"/>
                    <Table Command="43" Size="2" Data="2602"/>
                    <Table Command="56" Size="60" Data="6801A401050A"/>
                    <Table Command="57" Size="40" Data="68013804"/>
                    <Table Command="30" Size="12" Data="070000000900000003000000"/>
                    <Table Command="34" Size="140" RecordSize="14" Data=<%= history %>/>
                </Controller>
            </ControllerStandIn>
    End Function

    <Fact>
    Public Sub ShowsTheMainScreenAndSendsAnEditedFeedTime()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RSW2)

            ' This class reports ReadComplete on success, where the RFS6 and Smart classes return
            ' other members of the same enum.
            Assert.Equal(MainScreenTableReadProcessStates.ReadComplete, control.ReadAndDisplayMainScreenData())
            Dim manager As clsMainScreenParametersManager = program.MainScreenParameters
            ' Keys are plain numbers: 89 gives the 150 from 9600, and 101 and 102 give the two
            ' silos, which differ, so swapped slots would fail.
            Assert.Equal("150", CStr(manager.GetItemValueByKey(89, ProgramController.CONTROLLER_ID)))
            Assert.Equal({"4321", "7777"}, {CStr(manager.GetItemValueByKey(101, ProgramController.CONTROLLER_ID)), CStr(manager.GetItemValueByKey(102, ProgramController.CONTROLLER_ID))})
            Assert.Equal("09:10", CStr(manager.GetItemValueByKey(4, ProgramController.CONTROLLER_ID)))

            Dim table As DataTable = program.OpenTable(control, "CONTROL", "Feed Time")
            Assert.Equal("06:00", CStr(table.Rows(0)(1)))
            table.Rows(0)(1) = "09:30"
            program.SendTable(control)
            ' 09:30 is 570 minutes, 0x023A, so the first two bytes become 3A 02, while the end
            ' time and the on 5 and off 10 stay as read.
            Assert.Equal(New Byte() {&H3A, 2, &HA4, 1, 5, 10}, program.StoredBytes(56).Take(6).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub OpensTheLightTableWithTheControllersTimes()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RSW2)

            Dim table As DataTable = program.OpenTable(control, "CONTROL", "Light")
            Assert.Equal({"06:00", "18:00"}, {CStr(table.Rows(0)(1)), CStr(table.Rows(0)(2))})
        End Using
    End Sub

    ''' <summary>
    ''' Send To from the open Light table to another RSW2 (house 8): the bytes reach it, its result
    ''' shows, and the wait box closes when the send ends (it stayed for its own 30 seconds).
    ''' </summary>
    <Fact>
    Public Sub SendToWritesTheOtherHouseAndClosesTheWaitBox()
        Using program As New ProgramController(StandIn())
            ' A second RSW2 as house 8, its 40-byte light table all zeros, so its bytes can only
            ' equal house 7's if Send To wrote them.
            program.StandIn.Controllers(8) = New ControllerStandIn.Controller With {.ID = 8, .Type = 4, .ProtocolVersion = 515}
            program.StandIn.Controllers(8).Tables(57) = New ControllerStandIn.Table With {.Command = 57, .Bytes = New Byte(39) {}}
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RSW2)
            ' The site is a private shared field of modGlobals, so it is read by reflection and
            ' used late-bound through Object.
            Dim site As Object = GetType(modGlobals).GetField("mySite", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
            ' House 7 goes first in the site's list and its AddFirst result becomes the house in
            ' focus; house 8 needs only its number and name.
            site.m_objHouseInFocus = site.controllers_list.AddFirst(control)
            site.controllers_list.AddLast(New cControl_Rsw2(program.Communication.MessageAssembly) With {.ControlNumber = 8, .NameItem = "8"})
            program.OpenTable(control, "CONTROL", "Light")

            ' The Send To button, house 8 checked, Send.
            site.ShowSendTo()
            Dim sendTo As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.GetType().Name = "frmNewSendTo")
            sendTo.Controls.Find("clbHouses", True).OfType(Of CheckedListBox)().Single().SetItemChecked(0, True)
            sendTo.Controls.Find("btnSend", True).OfType(Of Button)().Single().PerformClick()
            Dim results As DataGridView = sendTo.Controls.Find("DataGridView1", True).OfType(Of DataGridView)().Single()
            Dim waitBox = Function() Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "frmUserMessages")
            ' The box must appear first, and only then the result row with the box gone; WaitFor
            ' gives up after 20 seconds, so a box that stayed its own 30 seconds fails the later
            ' check.
            ProgramController.WaitFor(Function() waitBox())
            Assert.True(waitBox(), "no wait box")
            ProgramController.WaitFor(Function() results.Rows.Count > 0 AndAlso Not waitBox())
            Try
                Assert.Equal("Send To Transmit OK", CStr(results.Rows(0).Cells(1).Value))
                Assert.False(waitBox(), "the wait box stays")
                Assert.Equal(program.StoredBytes(57), program.StandIn.Controllers(8).Tables(57).Bytes)
            Finally
                sendTo.Dispose()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ShowsTheFeedSupplyHistoryAndItsChart()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RSW2)

            control.SetReferenceToRequestedControllerTable("HISTORY", "Feed Supply", "Feed Supply", New List(Of TableGridEventsHandlerDefinition))
            ProgramController.WaitFor(Function() program.FormMember(Of DataTable)("dt_tables").Rows.Count = 3 AndAlso control.HistoryProcessState = 0)
            Dim table As DataTable = program.FormMember(Of DataTable)("dt_tables")
            Assert.Equal({"100", "200", "300"}, table.AsEnumerable().Select(Function(row) CStr(row("Supply1"))).ToArray())

            ' The chart comes without a "No Graph" message (a modal box, closed here if shown).
            Dim message As String = Nothing
            ' A WinForms timer ticks on this thread even while a modal box inside LoadChart runs
            ' its own message loop. Each tick records and closes any modal form, so message stays
            ' Nothing only if no box appeared.
            Dim timer As New System.Windows.Forms.Timer() With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                           message = box.Text : box.Close()
                                       Next
                                   End Sub
            timer.Start()
            control.LoadChart()
            timer.Dispose()
            Dim chart As Form = Application.OpenForms.OfType(Of Form)().Single(Function(f) f.GetType().Name = "frmChart")
            Try
                Assert.Null(message)
                Dim series As Dundas.Charting.WinControl.Series = chart.Controls.Find("Chart", True).OfType(Of Dundas.Charting.WinControl.Chart)().Single().Series(0)
                Assert.Equal({100.0, 200.0, 300.0}, series.Points.Take(3).Select(Function(point) point.YValues(0)).ToArray())
            Finally
                chart.Dispose()
            End Try
        End Using
    End Sub

End Class
