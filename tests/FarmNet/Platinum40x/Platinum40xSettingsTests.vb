Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' The 4.0x models through their own classes, made and loaded as clsSite does (PlatinumHouseRun):
''' the relay test the Test menu opens, and the Control menu's Temperature Curve and Timer Settings
''' (their sizes and layouts from the program's DB) read, edited and sent, also after a history view,
''' and its Min/Max Level, the table of the house's level control.
''' </summary>
<Collection("WinForms")>
Public Class Platinum40xSettingsTests
    Inherits PlatinumHouseRun

    Private Const TEMPERATURE_CURVE As Integer = 29
    Private Const TIMER_SETTINGS As Integer = 35
    Private Const HISTORY_TEMPERATURE As Integer = 83
    Private Const CONTROL_MODE As Integer = 43

    ''' <summary>
    ''' The relay test reads its table (command 72: the 4.03's 40 bytes, the 4.05 on 81 records of
    ''' relay, enable, current and limits) and shows the form with the relays of the first page.
    ''' </summary>
    <Theory>
    <InlineData(3)>
    <InlineData(5)>
    <InlineData(6)>
    <InlineData(9)>
    Public Sub TheRelayTestOpensWithTheHousesRelays(minor As Integer)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        Control.SetReferenceToRequestedControllerTable("TEST", "Switches And Relays", "Switches And Relays", New List(Of TableGridEventsHandlerDefinition))
        Dim relays As Form = Nothing
        Assert.True(RunUntil(Function()
                                 relays = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "frmRelays")
                                 Return relays IsNot Nothing AndAlso relays.Controls.Find("lblSwitchNo40", True).Any(Function(c) c.Text = "40")
                             End Function), "the relay test is shown")
        relays.Close()
    End Sub

    ''' <summary>
    ''' After History / Temperature, the curve and then the timer settings are shown, each edited
    ''' and sent (a curve row: day, vent, heat, cool, low and high alarm; a timer: on, off).
    ''' </summary>
    <Theory>
    <InlineData(3)>
    <InlineData(5)>
    <InlineData(6)>
    <InlineData(8)>
    <InlineData(9)>
    Public Sub TheCurveAndTimerSettingsAreEditedAndSentAfterAHistoryView(minor As Integer)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        If minor < 9 Then
            SetHistory(HISTORY_TEMPERATURE, 12, {20.0F, 21.0F, 22.0F, 21.0F, 22.5F, 23.0F}.SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
            Dim chart As Form = OpenHistoryAndChart("Temperature")
            If chart IsNot Nothing Then chart.Dispose()
        End If
        Dim curve As New List(Of Byte)(New Byte(21) {})
        curve.AddRange(BitConverter.GetBytes(1S))
        For Each value As Single In {25.0F, 23.0F, 27.0F, 20.0F, 30.0F}
            curve.AddRange(BitConverter.GetBytes(value))
        Next
        SetBytes(TEMPERATURE_CURVE, curve.ToArray())
        OpenTable("CONTROL", "Temperature Curve")
        EditAndSend(0, 1, "26", TEMPERATURE_CURVE)
        Assert.Equal(26.0F, BitConverter.ToSingle(Bytes(TEMPERATURE_CURVE), 24))
        ' Heat, cool and the alarms stay as read.
        Assert.Equal(27.0F, BitConverter.ToSingle(Bytes(TEMPERATURE_CURVE), 32))
        Assert.Equal(30.0F, BitConverter.ToSingle(Bytes(TEMPERATURE_CURVE), 40))
        Assert.True(RunUntil(Function() Control.ReadingTableProcessState() = ReadWriteTablesStates.TRANSMIT_PROCESS_COMPLETED))

        SetBytes(TIMER_SETTINGS, {0, 0, 0, 0, 5, 0, 10, 0})
        OpenTable("CONTROL", "Timer Settings")
        Assert.Equal("10", ShownTable.Rows(0)(1).ToString)
        EditAndSend(0, 2, "7", TIMER_SETTINGS)
        Assert.Equal(7S, BitConverter.ToInt16(Bytes(TIMER_SETTINGS), 4))
    End Sub

    ''' <summary>
    ''' Control > Min/Max Level keeps the table of the house's level control (table 43's Min_Max, a
    ''' place in the 4.03-4.09's list: by day, by time, soft minimum), shows the stand-in's first
    ''' record (31: day, cold minimum, minimum, maximum, a spare; 32: minimum, maximum, from) and
    ''' sends an edit of its second column.
    ''' </summary>
    <Theory>
    <InlineData(3, 0, "8,3,7", 31, 9)>
    <InlineData(5, 1, "06:00,4,6", 32, 4)>
    <InlineData(3, 2, "8,1,3,7", 31, 8)>
    Public Sub MinMaxLevelOpensTheTableOfTheLevelControl(minor As Integer, levelControl As Byte, firstRow As String, command As Integer, editedByte As Integer)
        Start(ControllerType.Classic_Platinum_23, {4, minor, 1})
        SetBytes(CONTROL_MODE, {0, 0, 0, 0, 0, levelControl})
        SetBytes(31, {0, 0, 0, 0, 0, 0, 8, 0, 1, 3, 7})
        SetBytes(32, {0, 0, 0, 0, 4, 6, 104, 1})
        OpenTable("CONTROL", "Min/Max Level")
        Assert.Equal(firstRow, String.Join(",", ShownTable.Rows(0).ItemArray.Take(firstRow.Split(","c).Length)))
        EditAndSend(0, 1, "2", command)
        Assert.Equal(CByte(2), Bytes(command)(editedByte))
    End Sub
End Class
