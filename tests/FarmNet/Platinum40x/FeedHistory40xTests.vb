Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' History / Feed on a 4.06 house (001's HistoryFeed, which cControl_405 makes for the 4.05-4.09):
''' the records of table 85 after the property table's index are read once, and the grid shows each
''' record with its day, total and four feeders and their changes, under their headers.
''' </summary>
<Collection("WinForms")>
Public Class FeedHistory40xTests
    Inherits PlatinumHouseRun

    Private Const HISTORY_FEED As Integer = 85

    Public Sub New()
        MyBase.New(ControllerType.Classic_Platinum_23, {4, 6, 1})
    End Sub

    <Fact>
    Public Sub TheFeedHistoryShowsEachRecordOnce()
        ' Three 34-byte records: growth day, index, the five changes (Shorts), total and feeders 1-4
        ' (tenths).
        Dim records As New List(Of Byte)
        For index As Integer = 1 To 3
            For Each value As Short In {CShort(10 + index), CShort(index), 5S, 1S, 2S, 3S, 4S}
                records.AddRange(BitConverter.GetBytes(value))
            Next
            For Each value As Integer In {1000 * index, 100, 200, 300, 400 * index}
                records.AddRange(BitConverter.GetBytes(value))
            Next
        Next
        SetHistory(HISTORY_FEED, 34, records.ToArray())
        OpenHistoryAndChart("Feed")?.Dispose()
        Assert.Equal(3, ShownTable.Rows.Count)
        Assert.Equal(11, ShownTable.Columns.Count)
        Assert.Equal({"11", "12", "13"}, ShownTable.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()))
        Assert.Equal("120", ShownTable.Rows(2)(9).ToString())
        Assert.Equal("4", ShownTable.Rows(2)(10).ToString())
        Dim grid As DataGridView = CType(Application.OpenForms("mfrmMain").Controls.Find("dogGrid", True).Single(), DataGridView)
        Assert.Equal({"Feeder 3", "Feeder 3 Change", "Feeder 4", "Feeder 4 Change"}, grid.Columns.Cast(Of DataGridViewColumn)().Skip(7).Select(Function(c) c.HeaderText))
    End Sub
End Class
