' Checks clsHotKeysManager and FrmHotKeys against a stub table, with no controller behind them.
' HotKeyTable answers every read with its ReadOK flag and leaves every other override empty, so
' only the manager's repeat, report and removal logic runs. The manager's reports arrive through
' registered actions, so the tests hand them ManualResetEventSlim signals and wait with a
' five-second limit. The last test builds the window the way the site does and checks its layout
' and its close report.
Imports System.Threading
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports Xunit

''' <summary>
''' A hot key: the controller hands its table to clsHotKeysManager, which reads it again and again
''' and reports each read with {hot key number, house}; the site shows it in a FrmHotKeys window,
''' whose closing reports the same pair back.
''' </summary>
<Collection("WinForms")>
Public Class HotKeysTests

    ''' <summary>
    ''' A hot key table whose read from the controller succeeds or fails as the test says.
    ''' </summary>
    Private Class HotKeyTable
        Inherits cTable
        ''' <summary>
        ''' A public field, so a test can make every read fail.
        ''' </summary>
        Public ReadOK As Boolean = True
        ''' <summary>
        ''' Both arguments are ignored, and the result alone decides whether the manager reports an
        ''' OK read or a failed one.
        ''' </summary>
        Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
            Return ReadOK
        End Function
        Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        End Sub
        Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        End Sub
        Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
            Return True
        End Function
        Public Overrides Sub SetRowsAndColsNum()
        End Sub
        Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        End Sub
        Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        End Sub
        ''' <summary>
        ''' RemoveHotKeyTable matches on this name, together with the house and the hot key number.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return "HK_TempAndHumidity"
        End Function
    End Class

    ''' <summary>
    ''' Wait returns False after 5000 ms, so a missing report fails the assertion instead of hanging
    ''' the test.
    ''' </summary>
    Private Shared Function WaitFor(ByVal signal As ManualResetEventSlim) As Boolean
        Return signal.Wait(5000)
    End Function

    <Fact>
    Public Sub ReadsTheHotKeyAgainAndAgainUntilItIsRemoved()
        Dim manager As New FarmNet.clsHotKeysManager(New List(Of String) From {"Temp & RH", "Curve"})
        Dim reads As New List(Of Integer())
        Dim twoReads As New ManualResetEventSlim(False)
        Dim removed As New ManualResetEventSlim(False)
        Dim removedData As Integer() = Nothing
        manager.RegisterForReadCompleteOKAction(Sub(data)
                                                    ' Locked because the list is filled from the
                                                    ' manager's callback and read by the test; the
                                                    ' signal fires on the second read, which shows the
                                                    ' table is read again.
                                                    SyncLock reads
                                                        reads.Add(data)
                                                        If reads.Count >= 2 Then twoReads.Set()
                                                    End SyncLock
                                                End Sub)
        manager.RegisterForReadFailedAction(Sub(data) Assert.Fail("no read fails here"))
        manager.RegisterForHotKeyRemoved(Sub(data)
                                             removedData = data
                                             removed.Set()
                                         End Sub)
        Dim table As New HotKeyTable

        ' House 7 with the Curve hot key; the first report, {1, 7}, gives the pair as hot key
        ' number, then house.
        manager.AddHotKeyTable(table, 7, CByte(FarmNet.HotKeysCaptionsIndexes.Curve))

        Assert.True(WaitFor(twoReads))
        Assert.Equal(New Integer() {1, 7}, reads(0))
        ' Only the table of that name, house and hot key is removed.
        Assert.False(manager.RemoveHotKeyTable(table.ToString, 8, 1))
        Assert.True(manager.RemoveHotKeyTable(table.ToString, 7, 1))
        Assert.True(WaitFor(removed))
        Assert.Equal(New Integer() {1, 7}, removedData)
        ' A second removal finds nothing and returns False.
        Assert.False(manager.RemoveHotKeyTable(table.ToString, 7, 1))
    End Sub

    <Fact>
    Public Sub AFailedReadIsReportedOnceAndClosesTheHotKey()
        Dim manager As New FarmNet.clsHotKeysManager(New List(Of String))
        Dim events As New List(Of String)
        Dim removed As New ManualResetEventSlim(False)
        manager.RegisterForReadCompleteOKAction(Sub(data) events.Add("ok"))
        manager.RegisterForReadFailedAction(Sub(data) events.Add("failed " & data(0) & "/" & data(1)))
        manager.RegisterForHotKeyRemoved(Sub(data)
                                             events.Add("removed " & data(0) & "/" & data(1))
                                             removed.Set()
                                         End Sub)
        Dim table As New HotKeyTable With {.ReadOK = False}

        manager.AddHotKeyTable(table, 3, 0)

        Assert.True(WaitFor(removed))
        ' One more read interval plus 200 ms gives a further read time to be recorded. The list
        ' must hold exactly the failure and the removal, so one failed read ends the hot key.
        Thread.Sleep(FarmNet.clsHotKeysManager.READ_INTERVAL + 200)
        Assert.Equal(New String() {"failed 0/3", "removed 0/3"}, events.ToArray)
    End Sub

    ''' <summary>
    ''' As clsSite does it: the window's dt is filled through dgTable, bound to its grid and laid
    ''' out; closing the window hands {hot key number, house} to the site's close handler.
    ''' </summary>
    <Fact>
    Public Sub TheHotKeyWindowShowsTheTableAndReportsItsClosing()
        Dim closed As Integer() = Nothing
        Using form As New FarmNet.FrmHotKeys
            ' dgTable is initialized on dt, so the 2 × 2 cells set through it land in the
            ' DataTable the grid is bound to.
            form.dt = New DataTable
            form.dgTable = New datagridTable
            form.dgTable.Initialize(form.dt)
            form.dgTable.AddColumns(2)
            form.dgTable.AddRows(2)
            form.dgTable.Cell(0, 0) = "Inside"
            form.dgTable.Cell(0, 1) = 24.5
            form.dgTable.Cell(1, 0) = "Humidity"
            form.dgTable.Cell(1, 1) = 61
            form.HotKeyNumber = 0
            form.HouseID = 4
            form.CloseFormHandler = Function(data)
                                        closed = data
                                        Return True
                                    End Function
            Dim grid As DataGridView = CType(form.Controls("datagrid"), DataGridView)
            Dim caption As Label = CType(form.Controls("lblGridCaption"), Label)
            ' The grid is hidden before binding; the visibility check below shows that the layout
            ' steps show it again.
            grid.Hide()
            grid.DataSource = form.dt
            form.dgFormat.Initialize(form.dt)
            form.dgDisplay.Initialize("Arial", 10, FontStyle.Bold)
            form.Show()
            form.BuildFormLayout(2, 2, "Temp & RH", False, False)
            form.dgDisplay.ConfigureTheGridCaption(form.MainGridCaptionLabelHeight, "Temp & RH", Color.Navy.ToArgb, Color.White.ToArgb)

            Assert.True(grid.Visible)
            Assert.Equal(2, grid.Rows.Count)
            Assert.Equal("Humidity", grid.Rows(1).Cells(0).FormattedValue)
            Assert.Equal("Temp & RH", caption.Text)
            ' The window is fitted around the whole grid, under its caption.
            Assert.True(form.ClientSize.Height >= grid.Bottom)
            Assert.Equal(caption.Bottom, grid.Top)

            form.Close()
        End Using
        ' The pair is the HotKeyNumber and HouseID set above, in that order.
        Assert.Equal(New Integer() {0, 4}, closed)
    End Sub

End Class
