Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' An RSW2 (7.3) house through cControl_Rsw2 as the site loads it, against the controller stand-in.
''' </summary>
<Collection("WinForms")>
Public Class Rsw2ControllerTests

    ' Receive once: kg, GP, feed by quantity, feed cycle. Main screen (version 3): the alarm part,
    ' daily feed 150 and 80, silo 4000 and 3000, mode, auger 1 on, auger 2 off, alarm, feed by
    ' quantity and feed cycle on. Feed time line 1: 06:00 to 07:00, on 5, off 10.
    Private Shared Function StandIn() As XElement
        Return _
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="4" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000000030700"/>
                    <Table Command="53" Size="4" Data="00000101"/>
                    <Table Command="44" Size="26" Data="00000000000000000000000096005000A00FB80B000100000101"/>
                    <Table Command="43" Size="2" Data="2602"/>
                    <Table Command="56" Size="60" Data="6801A401050A"/>
                </Controller>
            </ControllerStandIn>
    End Function

    <Fact>
    Public Sub ShowsTheMainScreenAndSendsAnEditedFeedTime()
        Using program As New ProgramController(StandIn())
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RSW2)

            Assert.Equal(MainScreenTableReadProcessStates.ReadComplete, control.ReadAndDisplayMainScreenData())
            Dim manager As clsMainScreenParametersManager = program.MainScreenParameters
            Assert.Equal("150", CStr(manager.GetItemValueByKey(89, ProgramController.CONTROLLER_ID)))
            Assert.Equal("4000", CStr(manager.GetItemValueByKey(101, ProgramController.CONTROLLER_ID)))
            Assert.Equal("09:10", CStr(manager.GetItemValueByKey(4, ProgramController.CONTROLLER_ID)))

            Dim table As DataTable = program.OpenTable(control, "CONTROL", "Feed Time")
            Assert.Equal("06:00", CStr(table.Rows(0)(1)))
            table.Rows(0)(1) = "09:30"
            program.SendTable(control)
            Assert.Equal(New Byte() {&H3A, 2, &HA4, 1, 5, 10}, program.StoredBytes(56).Take(6).ToArray())
        End Using
    End Sub

End Class
