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
End Class
