Imports System.Reflection
Imports System.Windows.Forms
Imports DalnoMex
Imports Xunit

''' <summary>
''' History > History Setup of the 2.23 family: the 2.23's own table (Ralsator) and the 4.0x's (the
''' 4.03's, which the 4.06 and 4.09 keep) open through the site's history manager with a named row
''' an item, and an item ticked in the grid goes to the controller.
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
        ' 2.23 resets its history view's index (82) with a send. The record has the target temperature
        ' (item 2) ticked: the 2.23 keeps a byte an item, the 4.0x a byte and the item's group.
        Dim itemBytes As Integer = If(major = 3, 1, 2)
        Dim record(1023) As Byte
        record(2 * itemBytes) = 1
        SetHistory(HISTORY_SETUP, items * itemBytes, record)
        tables(11) = New ControllerStandIn.Table With {.Command = 11, .Bytes = {5, 0}}
        tables(82) = New ControllerStandIn.Table With {.Command = 82, .Bytes = {5, 0}}
        Dim manager As FieldInfo = GetType(FarmNet.cController).GetField("m_objHistoryDBManager", BindingFlags.Instance Or BindingFlags.NonPublic)
        manager.SetValue(Control, New FarmNet.clsHistoryTableReadManager(Control, False))
        Control.SetReferenceToRequestedControllerTable("HISTORY", "History Setup", "History Setup", New List(Of TableGridEventsHandlerDefinition))
        Assert.True(RunUntil(Function() ShownTable IsNot Nothing AndAlso ShownTable.Rows.Count > 0), "History Setup is shown")
        Assert.Equal(items, ShownTable.Rows.Count)
        Assert.Equal("Temp 1 Min", ShownTable.Rows(6)(0).ToString)
        Assert.Equal({False, True, False}, {1, 2, 3}.Select(Function(row) CBool(ShownTable.Rows(row)(1))))

        ShownTable.Rows(6)(1) = True
        ProgramWindow.WhenShown("MessageBoxForm", Sub(box) box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        Control.TransmitAll()
        Assert.True(RunUntil(Function() Bytes(HISTORY_SETUP)(6 * itemBytes) = 1 AndAlso Bytes(HISTORY_SETUP)(2 * itemBytes) = 1 AndAlso Not FarmNet.modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Enabled), "the ticked item is sent")
    End Sub
End Class
