Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' Installation / Relay Layout of a 2.23 from firmware 3.01 (its PCI layout, 8) on a house whose
''' receive once names no relay card: the relays are listed, each on no card.
''' </summary>
<Collection("WinForms")>
Public Class RelayLayout223Tests
    Inherits PlatinumHouseRun

    <Fact>
    Public Sub RelayLayoutOpensOnAHouseWithNoRelayCard()
        Start(ControllerType.Classic_Platinum_23, {3, 23, 1})
        ' Relay 1 (layout 8: a Short function, a Short mode a relay, from relay 0) is heater 1.
        SetBytes(50, {0, 0, 0, 0, 1, 0, 0, 0})
        OpenTable("INSTALLATION", "Relay Layout")
        Assert.Equal(80, ShownTable.Rows.Count)
        Assert.Equal("HEAT1", CStr(ShownTable.Rows(0)(1)))
    End Sub

    ''' <summary>
    ''' Relay Layout's card grid on a 2.23 whose receive once (144, its version 10 tail) names relay
    ''' cards 1-3 (bytes 107-109: 1, 2, 3): the card of the relay clicked in the table grid is shown.
    ''' </summary>
    <Fact>
    Public Sub RelayLayoutShowsTheCardOfTheClickedRelay()
        Start(ControllerType.Classic_Platinum_23, {3, 23, 1})
        Dim receiveOnce(109) As Byte
        receiveOnce(107) = 1 : receiveOnce(108) = 2 : receiveOnce(109) = 3
        SetBytes(144, receiveOnce)
        Control.ReceiveOnce()
        Control.InitiateTablePreferences()
        Dim frmMain As Object = OpenOnTheSettingsScreen("INSTALLATION", "Relay Layout")
        Dim field As Func(Of String, Object) = Function(name) frmMain.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frmMain)
        Dim dogGrid As DataGridView = CType(field("_dogGrid"), DataGridView)
        Dim cards As DataGridView = CType(field("_doggrid2"), DataGridView)
        Assert.True(RunUntil(Function() dogGrid.Visible AndAlso dogGrid.Rows.Count = 80 AndAlso cards.Visible), "the relays and their card are shown")
        Dim shown As New List(Of String)
        For Each relay As Integer In {1, 6, 11}
            ' A click in the relay's row (the grid's CellClick, which the table asks for).
            GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(dogGrid, {New DataGridViewCellEventArgs(1, relay - 1)})
            shown.Add(CStr(cards.Rows(0).Cells(0).Value))
        Next
        Assert.Equal({"Normally Open", "Normally Closed", "Winch"}, shown)
    End Sub

    ''' <summary>
    ''' Test / Relays Extension on a 2.23 from firmware 3.01 whose receive once (144) names the
    ''' relay extension card (byte 123, after the 16 relay cards) and no analog input card: the
    ''' relays test window opens, with no "no relay extension" message (the analog card was asked for).
    ''' </summary>
    <Fact>
    Public Sub TheRelaysExtensionTestOpensWithTheExtensionCardAndNoAnalogCard()
        Start(ControllerType.Classic_Platinum_23, {3, 23, 1})
        Dim receiveOnce(123) As Byte
        receiveOnce(123) = 1
        SetBytes(144, receiveOnce)
        Control.ReceiveOnce()
        Dim boxes As New List(Of String)
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name.Contains("MessageBox")).ToList()
                                        boxes.Add(f.Text) : f.Close()
                                    Next
                                End Sub
        closer.Start()
        Control.SetReferenceToRequestedControllerTable("TEST", "Relays Extension", "Relays Extension", New List(Of TableGridEventsHandlerDefinition))
        Dim opened As Boolean = RunUntil(Function() boxes.Count > 0 OrElse Application.OpenForms.Cast(Of Form)().Any(Function(f) f.GetType().Name = "frmRelays"))
        closer.Stop()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o.GetType().Name = "frmRelays").ToList()
            f.Close()
        Next
        Assert.Empty(boxes)
        Assert.True(opened, "the relays test window opens")
    End Sub
End Class
