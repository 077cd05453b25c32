Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' History > History Setup of the 2.23 family: the 2.23's own table (Ralsator) and the 4.0x's (the
''' 4.03's, which the 4.06 and 4.09 keep) open through the site's history manager with a named row
''' an item, read whole from the table of the DB's size, and an item ticked in the grid goes to the
''' controller; the 2.23's History View then shows the ticked items' columns.
''' </summary>
<Collection("WinForms")>
Public Class HistorySetupTests
    Inherits PlatinumHouseRun

    Private Const HISTORY_SETUP As Integer = 45

    <Theory>
    <InlineData(3, 23, 48)>
    <InlineData(4, 6, 51)>
    Public Sub HistorySetupOpensWithItsItemsAndSendsATickedOne(major As Integer, minor As Integer, items As Integer)
        Start(ControllerType.Classic_Platinum_23, {major, minor, 1})
        Dim tables As Dictionary(Of Integer, ControllerStandIn.Table) = m_objStandIn.Controllers(CONTROLLER_ID).Tables
        ' The history's index: the 2.23's growth day (11), the 4.0x's property table (SetHistory); the
        ' 2.23 resets its history view's index (82) with a send. The table holds the size the DB gives
        ' (48 bytes on the 2.23, a byte an item; 102 on the 4.0x, a byte and the item's group), with
        ' the growth day, the time and the target temperature (items 0-2) ticked.
        Dim itemBytes As Integer = If(major = 3, 1, 2)
        Dim record(items * itemBytes - 1) As Byte
        record(0) = 1 : record(itemBytes) = 1 : record(2 * itemBytes) = 1
        SetHistory(HISTORY_SETUP, items * itemBytes, record)
        tables(11) = New ControllerStandIn.Table With {.Command = 11, .Bytes = {5, 0}}
        tables(82) = New ControllerStandIn.Table With {.Command = 82, .Bytes = {5, 0}}
        Dim manager As FieldInfo = GetType(FarmNet.cController).GetField("m_objHistoryDBManager", BindingFlags.Instance Or BindingFlags.NonPublic)
        manager.SetValue(Control, New FarmNet.clsHistoryTableReadManager(Control, False))
        OpenHistory("History Setup", Function() ShownTable IsNot Nothing AndAlso ShownTable.Rows.Count > 0)
        Assert.Equal(items, ShownTable.Rows.Count)
        Assert.Equal("Temp 1 Min", ShownTable.Rows(6)(0).ToString)
        Assert.Equal({True, True, False}, {1, 2, 3}.Select(Function(row) CBool(ShownTable.Rows(row)(1))))

        ShownTable.Rows(6)(1) = True
        ProgramWindow.WhenShown("MessageBoxForm", Sub(box) box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        Control.TransmitAll()
        Assert.True(RunUntil(Function() Bytes(HISTORY_SETUP)(6 * itemBytes) = 1 AndAlso Bytes(HISTORY_SETUP)(2 * itemBytes) = 1 AndAlso Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled), "the ticked item is sent")
        If major = 4 Then Return

        ' The 2.23's History View reads History Setup with it for its columns; its records (82) hold
        ' a Short an item ticked, the first one's growth day its index: 50 days, read in more than one block.
        tables(82).Bytes = Enumerable.Range(1, 50).SelectMany(Function(i) {CShort(If(i = 1, 200, 10 + i)), CShort(600 + i), CShort(200 + i), CShort(190 + i)}).SelectMany(Function(v) BitConverter.GetBytes(v)).ToArray()
        OpenHistory("History View", Function() ShownTable.Columns.Count = 4 AndAlso ShownTable.Rows.Count = 50)
        Assert.Equal(50, ShownTable.Rows.Cast(Of DataRow)().Select(Function(r) r(0).ToString()).Distinct().Count())
        Assert.Equal({"060", "10:50", "25.0", "24.0"}, ShownTable.Select("[" & ShownTable.Columns(0).ColumnName & "] = '060'")(0).ItemArray.Select(Function(v) v.ToString()))
    End Sub

    ''' <summary>
    ''' The history menu's item, until it is shown; a message (a refused read) is closed and fails it.
    ''' </summary>
    Private Sub OpenHistory(key As String, shown As Func(Of Boolean))
        Dim boxes As New List(Of String)
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                            boxes.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(box)))
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            Control.SetReferenceToRequestedControllerTable("HISTORY", key, key, New List(Of TableGridEventsHandlerDefinition))
            Assert.True(RunUntil(Function() boxes.Count > 0 OrElse shown()) AndAlso boxes.Count = 0, key & " is shown " & String.Join("; ", boxes))
        End Using
    End Sub
End Class
