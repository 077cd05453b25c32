Imports DalnoMex

''' <summary>
''' The set table window: the controller (cController.Show_Set / ReadSetDataDone) binds the set
''' table it read to datagrid through dt, dgFormat and its datagridDisplay; edits are checked by
''' the controller cell by cell (CheckValSet) and sent back by Send (TransmitSet). A table with a
''' lower grid fills datagrid2 through ConfigureDownGrid / UpdateDownGrid.
''' </summary>
Public Class frmSet

    Public dt As DataTable
    Public dgFormat As New datagridFormat
    ''' <summary>
    ''' The grid events the set table asked for (SetTableObj.RegisterForGridEvents).
    ''' </summary>
    Public ListSetTablesGridEventRequest As New List(Of TableGridEventsHandlerDefinition)

    Private m_boolTablesAreReadOnly As Boolean
    Private m_objLowerCellValueBeforeEdit As Object

    ''' <summary>
    ''' A read-only table (user password level) can't be edited or sent.
    ''' </summary>
    Public Property TableAreReadOnly As Boolean
        Get
            Return m_boolTablesAreReadOnly
        End Get
        Set(value As Boolean)
            m_boolTablesAreReadOnly = value
            datagrid.ReadOnly = value
            datagrid2.ReadOnly = value
            datagrid3.ReadOnly = value
            cmdSend.Visible = Not value
        End Set
    End Property

    Public ReadOnly Property MainGridCaptionLabelHeight As Integer
        Get
            Return lblGridCaption.Height
        End Get
    End Property

    ''' <summary>
    ''' Sizes the grid to its columns and rows (its cells' texts, the special columns' texts and the list cells' items widen
    ''' their columns, the caption the first one), places the note, the lower grid and the Send button under it and fits the
    ''' window around them, on the screen.
    ''' </summary>
    Public Sub BuildFormLayout(ByVal SpecialColumnsText As SortedList(Of Integer, String))
        Dim intWidth As Integer = 0
        Dim intHeight As Integer = 0
        If SpecialColumnsText IsNot Nothing Then
            For Each col As KeyValuePair(Of Integer, String) In SpecialColumnsText
                If col.Key < datagrid.Columns.Count Then
                    datagrid.Columns(col.Key).Width = Math.Max(datagrid.Columns(col.Key).Width, TextRenderer.MeasureText(col.Value, datagrid.Font).Width + 10)
                End If
            Next
        End If
        For Each row As DataGridViewRow In datagrid.Rows
            For Each col As DataGridViewColumn In datagrid.Columns
                If SpecialColumnsText Is Nothing OrElse Not SpecialColumnsText.ContainsKey(col.Index) Then col.Width = Math.Max(col.Width, TextRenderer.MeasureText(Convert.ToString(row.Cells(col.Index).Value), row.Cells(col.Index).InheritedStyle.Font).Width + 10)
            Next
            For Each cell As DataGridViewComboBoxCell In row.Cells.OfType(Of DataGridViewComboBoxCell)()
                For Each item As Object In cell.Items
                    cell.OwningColumn.Width = Math.Max(cell.OwningColumn.Width, TextRenderer.MeasureText(item.ToString, datagrid.Font).Width + 10 + SystemInformation.VerticalScrollBarWidth)
                Next
            Next
        Next
        intWidth = VisibleColumnsWidth(datagrid)
        ' The caption reads in full: the first column takes the room it lacks, as the main window's set point grid
        ' takes its caption's (clsGridDesiner.ConfigureGridForCompleteForm).
        Dim intCaptionWidth As Integer = TextRenderer.MeasureText(lblGridCaption.Text, lblGridCaption.Font).Width + 30
        If intWidth < intCaptionWidth Then
            datagrid.Columns(0).Width += intCaptionWidth - intWidth
            intWidth = intCaptionWidth
        End If
        If datagrid.ColumnHeadersVisible Then intHeight = datagrid.ColumnHeadersHeight
        For Each row As DataGridViewRow In datagrid.Rows
            If row.Visible Then intHeight += row.Height
        Next
        datagrid.ScrollBars = ScrollBars.None
        datagrid.Left = lblGridCaption.Left
        datagrid.Top = lblGridCaption.Top + MainGridCaptionLabelHeight
        datagrid.Width = intWidth + 3
        datagrid.Height = Math.Min(intHeight + 3, Screen.PrimaryScreen.WorkingArea.Height * 2 \ 3)
        If datagrid.Height < intHeight + 3 Then
            datagrid.ScrollBars = ScrollBars.Vertical
            datagrid.Width += SystemInformation.VerticalScrollBarWidth
        End If
        lblGridCaption.Width = datagrid.Width
        LocateLowerControls()
    End Sub

    ''' <summary>
    ''' Shows the lower grid of the table under the main grid (a copy of its data).
    ''' </summary>
    Public Sub ConfigureDownGrid(ByVal DownGridProperties As GridProperties)
        ' Scrolled back to the first column, hidden so that no paint comes between: Mono keeps the first shown column
        ' when the columns go, however the grid was scrolled (its scroll bar, a cell's move), and fewer columns (a shorter
        ' feed cycle) failed to bind and paint. Only a move of the current cell scrolls it back, and the grid's rows may
        ' already be gone (the table rebuilds the day table an edit handed it from the grid), so the first column alone
        ' is bound first: its binding makes its first cell current and scrolls back, where it needs no scroll bar.
        datagrid2.Visible = False
        datagrid2.DataSource = Nothing
        datagrid2.Columns.Clear()
        If DownGridProperties.Data IsNot Nothing Then
            If DownGridProperties.Data.Columns.Count > 0 Then datagrid2.DataSource = New DataView(DownGridProperties.Data).ToTable(False, DownGridProperties.Data.Columns(0).ColumnName)
            datagrid2.DataSource = DownGridProperties.Data.Copy
            datagrid2.ColumnHeadersVisible = DownGridProperties.ShowColumnsHeaders
            datagrid2.ReadOnly = DownGridProperties.IsReadOnly Or m_boolTablesAreReadOnly
            datagrid2.Visible = True
            ' The table's cell definitions (its read-only labels), as the main window applies them; after Visible,
            ' as Mono binds the rows anew when the grid is shown and they would be lost.
            Call New clsGridDesiner().ConfigureGridCell(datagrid2, DownGridProperties)
        End If
        LocateLowerControls()
    End Sub

    ''' <summary>
    ''' The table calls this (UpdateLowerGridMethod) when its lower grid's data change, also from
    ''' the reading thread.
    ''' </summary>
    Public Sub UpdateDownGrid(ByVal DownGridProperties As GridProperties)
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateDownGridDelegate(AddressOf UpdateDownGrid), New Object() {DownGridProperties})
        Else
            ConfigureDownGrid(DownGridProperties)
        End If
    End Sub

    ''' <summary>
    ''' The widths of the grid's visible columns (Mono's Columns.GetColumnsWidth gives 0 for them).
    ''' </summary>
    Private Shared Function VisibleColumnsWidth(ByVal grid As DataGridView) As Integer
        Dim intWidth As Integer = 0
        For Each col As DataGridViewColumn In grid.Columns
            If col.Visible Then intWidth += col.Width
        Next
        Return intWidth
    End Function

    Private Sub LocateLowerControls()
        Dim intTop As Integer = datagrid.Bottom + 6
        ' The note a table shows under its grid (lblNote, looked up by name on the grid's parent).
        If lblNote.Visible Then
            lblNote.Left = datagrid.Left
            lblNote.Top = intTop
            intTop = lblNote.Bottom + 6
        End If
        For Each objPair As Control() In {New Control() {Label2, datagrid2}, New Control() {Label3, datagrid3}}
            If objPair(1).Visible Then
                If objPair(0).Visible Then
                    objPair(0).Top = intTop
                    intTop = objPair(0).Bottom
                End If
                objPair(1).Left = datagrid.Left
                objPair(1).Top = intTop
                objPair(1).Width = datagrid.Width
                Dim objGrid As DataGridView = CType(objPair(1), DataGridView)
                Dim intRowsHeight As Integer = If(objGrid.ColumnHeadersVisible, objGrid.ColumnHeadersHeight, 0)
                For Each row As DataGridViewRow In objGrid.Rows
                    intRowsHeight += row.Height
                Next
                ' Columns wider than the grid bring a horizontal scroll bar under the rows.
                If If(objGrid.RowHeadersVisible, objGrid.RowHeadersWidth, 0) + VisibleColumnsWidth(objGrid) > objGrid.Width - 3 Then intRowsHeight += SystemInformation.HorizontalScrollBarHeight
                objPair(1).Height = intRowsHeight + 3
                intTop = objPair(1).Bottom + 6
            End If
        Next
        If combo1.Visible Then
            combo1.Left = datagrid.Left
            combo1.Top = intTop
            intTop = combo1.Bottom + 6
        End If
        cmdSend.Top = intTop
        cmdSend.Left = datagrid.Right - cmdSend.Width
        Me.ClientSize = New Size(Math.Max(Math.Max(datagrid.Right, cmdSend.Right), If(lblNote.Visible, lblNote.Right, 0)) + datagrid.Left, cmdSend.Bottom + 10)
        Dim objArea As Rectangle = Screen.PrimaryScreen.WorkingArea
        Me.Location = New Point(Math.Max(objArea.Left, Math.Min(Left, objArea.Right - Width)), Math.Max(objArea.Top, Math.Min(Top, objArea.Bottom - Height)))
    End Sub

    ''' <summary>
    ''' The set table goes with its window: a later Send To sends the table on the main screen.
    ''' </summary>
    Private Sub frmSet_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SetTableObj = Nothing
    End Sub

    Private Sub cmdSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        datagrid.EndEdit()
        mySite.m_objHouseInFocus.Value.TransmitSet()
    End Sub

    Private Sub datagrid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles datagrid.CellEndEdit
        mySite.m_objHouseInFocus.Value.CheckValSet(e.RowIndex, e.ColumnIndex)
        Call CheckForRequestForGridEvent(DataGridViewEvents.CellEndEdit, e)
    End Sub

    Private Sub datagrid2_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles datagrid2.CellBeginEdit
        m_objLowerCellValueBeforeEdit = datagrid2(e.ColumnIndex, e.RowIndex).Value
    End Sub

    Private Sub datagrid2_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles datagrid2.CellEndEdit
        mySite.m_objHouseInFocus.Value.CheckValSet2(e.RowIndex, e.ColumnIndex)
        Try
            Call CheckForRequestForGridEvent(DataGridViewEvents.CellEndEdit, e)
        Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            ' A value the table can't read (a letter or a number too long for it in Water And Feed's feed
            ' day, a cell it asks as a choice) is refused as its grid error handler (HandleGridError) would:
            ' the edit is cancelled.
            datagrid2(e.ColumnIndex, e.RowIndex).Value = m_objLowerCellValueBeforeEdit
        End Try
    End Sub

    Private Sub datagrid3_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles datagrid3.CellEndEdit
        mySite.m_objHouseInFocus.Value.CheckValSet3(e.RowIndex, e.ColumnIndex)
    End Sub

    Private Sub datagrid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles datagrid.CellClick
        Call CheckForRequestForGridEvent(DataGridViewEvents.CellClick, e)
    End Sub

    Private Sub datagrid_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles datagrid.CellEnter
        Call CheckForRequestForGridEvent(DataGridViewEvents.CellEnter, e)
    End Sub

    ''' <summary>
    ''' The set table reads its rows back by their place (UpdateStruct), so its columns don't sort on a header
    ''' click, as clsGridDesiner keeps the main window's (a sort rebound the rows and lost their combo cells).
    ''' </summary>
    Private Sub datagrid_ColumnAdded(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles datagrid.ColumnAdded, datagrid2.ColumnAdded, datagrid3.ColumnAdded
        e.Column.SortMode = DataGridViewColumnSortMode.NotSortable
    End Sub

    Private Sub datagrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles datagrid.DataError, datagrid2.DataError, datagrid3.DataError
        Utilities.WriteErrorToFile("frmSet", "datagrid_DataError", 0, 0, "e.ColumnIndex=" & e.ColumnIndex & vbTab & "e.RowIndex=" & e.RowIndex & vbTab & e.ToString, 0, False, "", False)
    End Sub

    ''' <summary>
    ''' As the main window does for its setting grid: each request registered for this event runs
    ''' its handler, then its action here (calendar, or values written into the grid).
    ''' </summary>
    Private Sub CheckForRequestForGridEvent(ByVal GridEvent As DataGridViewEvents, ByVal e As DataGridViewCellEventArgs)
        If ListSetTablesGridEventRequest Is Nothing OrElse ListSetTablesGridEventRequest.Count = 0 Then Exit Sub
        Dim GridPropertiesWithData As New GridProperties
        GridPropertiesWithData.EditedCellColumn = e.ColumnIndex
        GridPropertiesWithData.EditedCellRow = e.RowIndex
        If datagrid2.Visible Then GridPropertiesWithData.Data = CType(datagrid2.DataSource, DataTable)
        For Each request As TableGridEventsHandlerDefinition In ListSetTablesGridEventRequest
            If request.GridEvent <> GridEvent Then Continue For
            If request.EventHandler IsNot Nothing Then request.EventHandler.Invoke(GridPropertiesWithData)
            If Not request.PerformActionInUpperLevel Then Continue For
            Select Case request.ActionToPerform
                Case ActionToPerformInUpperLevel.ShowCalender
                    If datagrid.CurrentCell IsNot Nothing AndAlso request.ActionColumns IsNot Nothing AndAlso datagrid.CurrentCell.ColumnIndex = request.ActionColumns(0) Then
                        Try
                            MonthCalendar1.SetDate(Convert.ToDateTime(datagrid.CurrentCell.Value))
                        Catch ex As Exception
                        End Try
                        MonthCalendar1.Visible = True
                        MonthCalendar1.BringToFront()
                    Else
                        MonthCalendar1.Visible = False
                    End If
                Case ActionToPerformInUpperLevel.UpdateGrid
                    If request.ActionRows Is Nothing Then Exit Sub
                    For row As Integer = 0 To request.ActionRows.Count - 1
                        Dim cell As DataGridViewCell = datagrid.Rows(request.ActionRows(row)).Cells(request.ActionColumns(row))
                        If TypeOf cell Is DataGridViewImageCell Then
                            datagrid.Rows(request.ActionRows(row)).Cells(request.ActionColumns(row)) = CType(request.ActionData(row), DataGridViewCell)
                        Else
                            cell.Value = request.ActionData(row)
                        End If
                    Next
            End Select
        Next
    End Sub

    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        MonthCalendar1.Visible = False
        If datagrid.CurrentCell IsNot Nothing Then
            datagrid.CurrentCell.Value = String.Format(SetTableObj.DateFormat, MonthCalendar1.SelectionEnd.Date)
        End If
    End Sub

End Class
