Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' An RFS6 (5.2) house through cControl_RFS6 as the site loads it, against the controller stand-in.
''' </summary>
<Collection("WinForms")>
Public Class RFS6ControllerTests

    ' Receive once: kg, a single line. Main screen: the alarm part, mode 2 (feeding), silo 2500
    ' (a Single at byte 26). Feed time line 1: 06:00 to 07:00, hopper 1 50.
    Private Shared Function StandIn() As XElement
        Dim mainScreen As String = New String("0"c, 24) & "02" & New String("0"c, 26) & "00401C45"
        Return _
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="5" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000000020500"/>
                    <Table Command="33" Size="4" Data="00010001"/>
                    <Table Command="21" Size="42" Data=<%= mainScreen %>/>
                    <Table Command="9" Size="120" Data="6801A4013200"/>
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

End Class
