Imports DalnoMex
Imports Xunit

''' <summary>
''' Control / System Parameters on the 4.06 (its four silos' feed inventory, which the house's
''' tables took from the settings' two-bin list) and the 4.09 (its CO2 rows from Sys_CO2, the table
''' the house gives below the new card's memory version), and the 4.03's Service / Feeders And
''' Drinkers (each record's day, feeder, drinker and feed line at their own bytes): each opens with
''' the stand-in's values and sends an edit.
''' </summary>
<Collection("WinForms")>
Public Class SystemParametersFeeders40xTests
    Inherits PlatinumHouseRun

    Private Const SYS_EMERGENCY As Integer = 113
    Private Const RECEIVE_ONCE As Integer = 144
    Private Const FEEDERS_AND_DRINKERS As Integer = 137
    Private Const FEED_CALIBRATION As Integer = 47

    <Theory>
    <InlineData(6)>
    <InlineData(9)>
    Public Sub SystemParametersOpensWithTheHousesValuesAndSendsAnEdit(minor As Integer)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        ' Emergency: fans delay, a dummy byte, then minimum vent day 1 on (a Short).
        SetBytes(SYS_EMERGENCY, {0, 0, 7, 0})
        OpenTable("CONTROL", "System Parameters")
        Dim row As Integer = ShownTable.Rows.IndexOf(ShownTable.Select("[" & ShownTable.Columns(2).ColumnName & "] = 'Sys_EmergencySet_Struct.MV_Day_1_On'")(0))
        Assert.Equal("7", ShownTable.Rows(row)(1).ToString)

        EditAndSend(row, 1, "9", SYS_EMERGENCY)
        Assert.Equal(9S, BitConverter.ToInt16(Bytes(SYS_EMERGENCY), 2))
    End Sub

    <Fact>
    Public Sub FeedersAndDrinkersOpensWithTheHousesRecordsAndSendsAnEdit()
        Start(ControllerType.Classic_Platinum_23, {4, 3, 1})
        ' Receive once: relays 1 and 2 the feed line up and down (the table's feed line column),
        ' the first analog output the vent controller (the 4.03's gate for this table).
        Dim once As Byte() = Bytes(RECEIVE_ONCE)
        once(11) = 154
        once(12) = 155
        once(91) = CByte(Ralsator.modConsts.Analog_Outputs.Vent_Controller_AO)
        SetBytes(RECEIVE_ONCE, once)
        Control.ReceiveOnce()
        Control.InitiateTablePreferences()
        ' Records of 8 bytes: day, feeder, dummy, drinker, feed line (tenths).
        SetBytes(FEEDERS_AND_DRINKERS, {5, 0, 0, 0, 0, 0, 125, 0, 9, 0, 0, 0, 0, 0, 130, 0})
        OpenTable("SERVICE", "Feeders And Drinkers")
        Assert.Equal("9", ShownTable.Rows(1)(0).ToString)
        Assert.Equal(12.5, CDbl(ShownTable.Rows(0)(1)), 1)

        EditAndSend(0, 1, "20", FEEDERS_AND_DRINKERS)
        Assert.Equal(200S, BitConverter.ToInt16(Bytes(FEEDERS_AND_DRINKERS), 6))
        Assert.Equal(9S, BitConverter.ToInt16(Bytes(FEEDERS_AND_DRINKERS), 8))
    End Sub

    ''' <summary>
    ''' Service / Feed Calibration on the 2.23 (firmware 3.23) and the 4.03 (FeedCalibration, table 47
    ''' at layout 5): per silo, of two, the count method, a spare byte and the amount (a Single). The
    ''' page is read-only (no Send, no Set window), as on the 4.05-4.09 and the Pro.
    ''' </summary>
    <Theory>
    <InlineData(3, 23)>
    <InlineData(4, 3)>
    Public Sub FeedCalibrationShowsTheHousesValues(major As Integer, minor As Integer)
        Start(ControllerType.Classic_Platinum_23, {major, minor, 1})
        SetBytes(FEED_CALIBRATION, {1, 0, 0, 0, &H20, &H40, 0, 0, 0, 0, &HA0, &H3F})
        OpenTable("SERVICE", "Feed Calibration")
        Assert.Equal({"Time", "Pulse", "2.500", "1.250"}, ShownTable.Rows.Cast(Of DataRow).Select(Function(row) CStr(row(1))).ToArray())
    End Sub
End Class
