Imports DalnoMex
Imports Xunit

''' <summary>
''' A history opened again reads on from the rows the program stored of it,
''' each controller record once: on a 4.09 house the Temperature (its last stored day read again,
''' the controller having updated it) and, opened between, the Alarms (read on after their last).
''' </summary>
<Collection("WinForms")>
Public Class HistoryStoredRowsTests
    Inherits PlatinumHouseRun

    Public Sub New()
        MyBase.New(ControllerType.Classic_Platinum_23, {4, 9, 2})
    End Sub

    ''' <summary>The history's rows as the grid shows them: their first three columns.</summary>
    Private Function Shown(key As String) As String
        ShownTable.Rows.Clear()
        OpenHistoryAndChart(key)?.Dispose()
        Assert.True(RunUntil(Function() Control.HistoryProcessState = 0))
        Return String.Join(";", ShownTable.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1) & " " & r(2)))
    End Function

    ''' <summary>Days of average, minimum, maximum; alarms of day, index, source, state, time.</summary>
    Private Sub SetRecords(averages As Single(), alarms As Integer)
        SetHistory(83, 12, averages.SelectMany(Function(v) {v, v - 1, v + 1}).SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray())
        SetHistory(87, 12, Enumerable.Range(1, alarms).SelectMany(Function(i) {CUShort(4 + i), CUShort(i), CUShort(2 + i), 1US}.SelectMany(Function(v) BitConverter.GetBytes(v)).Concat(BitConverter.GetBytes(&H5A216000UI))).ToArray(), 175)
    End Sub

    <Fact>
    Public Sub AHistoryOpenedAgainShowsEachRecordOnce()
        SetRecords({21.0F, 22.0F, 23.0F}, 2)
        Assert.Equal("1 20.0 21.0;2 21.0 22.0;3 22.0 23.0", Shown("Temperature"))
        Assert.Equal("1 Alarm 3 5;2 Alarm 4 6", Shown("Alarms"))

        SetRecords({21.0F, 22.0F, 23.5F, 24.0F}, 3)
        Assert.Equal("1 20.0 21.0;2 21.0 22.0;3 22.5 23.5;4 23.0 24.0", Shown("Temperature"))
        Assert.Equal("1 Alarm 3 5;2 Alarm 4 6;3 Alarm 5 7", Shown("Alarms"))
    End Sub
End Class
