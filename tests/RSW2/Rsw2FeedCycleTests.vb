Imports System.Windows.Forms
Imports DalnoMex
Imports FarmNet
Imports Xunit

''' <summary>
''' The RSW2's Feed Cycle (23) in the table screen: a check box a day, checked for each bit the
''' controller holds (Mono's check box shows a check only for a Boolean value).
''' </summary>
<Collection("WinForms")>
Public Class Rsw2FeedCycleTests

    <Fact>
    Public Sub EachSetBitShowsAsACheckedDayAndATickedDayIsSentAsItsBit()
        Using program As New ProgramController(
            <ControllerStandIn Address="127.0.0.1" Port="0">
                <Controller ID="7" Type="4" ProtocolVersion="515" SubType="0" BigEndian="false">
                    <Table Command="1" Size="6" Data="000000030700"/>
                    <Table Command="53" Size="4" Data="00000101"/>
                    <Table Command="44" Size="26"/>
                    <Table Command="43" Size="2"/>
                    <Table Command="23" Size="1" Data="05"/>
                </Controller>
            </ControllerStandIn>)
            Dim control As New cControl_Rsw2(program.Communication.MessageAssembly)
            program.Load(control, ControllerType.RSW2)

            program.OpenTable(control, "CONTROL", "Feed Cycle")
            Dim days As DataGridViewCellCollection = program.FormMember(Of DataGridView)("dogGrid").Rows(0).Cells
            Assert.Equal(New Object() {True, False, True, False, False, False, False}, days.Cast(Of DataGridViewCell)().Take(7).Select(Function(c) c.Value).ToArray())

            days(1).Value = True
            program.SendTable(control)
            Assert.Equal(7, program.StoredBytes(23)(0))
        End Using
    End Sub
End Class
