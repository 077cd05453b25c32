' Keeps the main houses grid (grdMainShow) and the settings grids (dogGrid above doggrid2) laid
' out and painted. On the main grid, cell colours come from per-connection-type settings by row
' band. A right-click on a column header builds a menu to rename or hide that house, and hidden
' columns are kept as a bit mask in config_set. A left click moves the focus to another house. In
' the settings area, helpers size and centre dogGrid inside the first tab page, place the send
' button under whichever of dogGrid, the vent legend or the lower grid applies, and lay out the
' vent legend left to right. ConfigureDownGrid shrinks dogGrid until both grids fit above the
' status bar, then pins doggrid2 directly below it.
Imports System.Data.SqlClient
Imports Velvono.Common
Imports Velvono
Imports DalnoMex
Imports DalnoMex.Utilities
Imports System.Windows.Forms.DataGridView

Partial Class mfrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The header menu built on the last right-click. The next right-click unhooks and disposes it
    ''' before a new one is made, so at most one menu is held here at a time.
    ''' </summary>
    Private m_ctxColumnHeaderMenu As ContextMenuStrip

#Region "VelvonoGrid"

    ' The designer fixes the cells' font (DefaultCellStyle) and Mono grows no row for a larger one:
    ' the cells take the grid's font, the rows a height that shows it. Mono draws a cell's text only
    ' when the row holds its measured line (which can be a pixel over Font.Height) and 4 pixels more.
    Private Sub grdMainShow_FontChanged(sender As Object, e As EventArgs) Handles grdMainShow.FontChanged
        grdMainShow.DefaultCellStyle.Font = grdMainShow.Font
        grdMainShow.RowTemplate.Height = TextRenderer.MeasureText("0", grdMainShow.Font).Height + 4
        For Each row As DataGridViewRow In grdMainShow.Rows
            ' Rows only grow: switching to a smaller font leaves taller rows as they are. With a
            ' template of 19, a row at 22 stays 22 and a row at 15 becomes 19.
            row.Height = Math.Max(row.Height, grdMainShow.RowTemplate.Height)
        Next
    End Sub

    ' Mono repaints no column header whose text or style changes. Connect, reconnect and the blink
    ' change a house's header style with its text, so the header is repainted on that; a rename
    ' (ContextMenuItemClick) changes no style and repaints its header itself.
    Private Sub grdMainShow_CellStyleChanged(sender As Object, e As DataGridViewCellEventArgs) Handles grdMainShow.CellStyleChanged
        ' Row index -1 marks a column header cell; style changes on body cells are not invalidated
        ' here.
        If e.RowIndex = -1 Then grdMainShow.InvalidateCell(e.ColumnIndex, e.RowIndex)
    End Sub

    Private Sub grdMainShow_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs) Handles grdMainShow.CellPainting
        ' The header row and the row-header column arrive with index -1 and are left to default
        ' painting.
        If (e.RowIndex < 0) OrElse (e.ColumnIndex < 0) Then Exit Sub
        ' This handler sets cell styles rather than drawing. An unoperational house gets the same
        ' back and fore colour, so its text disappears. An empty house goes through
        ' PaintColumnToRed. In both cases the row-band colouring below is skipped.
        If mySite.NodeByMainGridIndex(e.ColumnIndex) IsNot Nothing Then
            If (mySite.NodeByMainGridIndex(e.ColumnIndex).Value.StatusItem = ConnectionStatus.UnOperational) Then
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = Color.WhiteSmoke
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = Color.WhiteSmoke
                Exit Sub
            ElseIf (mySite.NodeByMainGridIndex(e.ColumnIndex).Value.EmptyHouse = YES_NO.YES) Then
                PaintColumnToRed(e.ColumnIndex)
                Exit Sub
            End If
        End If
        ' Bands: row 0 takes the alarm colours; rows 1 to FirstColor-1 take the first colours; the
        ' next SecondColor rows take the second; the rest take the third. With FirstColor 5 and
        ' SecondColor 3, rows 1-4 are first, 5-7 second and 8 on third. With FirstColor 1, the
        ' range 1 To 0 matches nothing, so row 1 starts the second band.
        Select Case e.RowIndex
            Case 0
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.AlarmBackColor(config_set.comm_set.conn_type))
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.AlarmForeColor(config_set.comm_set.conn_type))
                ' Row 0 is frozen each time it paints, which keeps the alarm row in view while the
                ' grid scrolls.
                grdMainShow.Rows(e.RowIndex).Frozen = True

            Case 1 To config_set.main_screen_set.FirstColor(config_set.comm_set.conn_type) - 1
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.MainFirstBackColor(config_set.comm_set.conn_type))
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.MainFirstForeColor(config_set.comm_set.conn_type))
            Case config_set.main_screen_set.FirstColor(config_set.comm_set.conn_type) To config_set.main_screen_set.FirstColor(config_set.comm_set.conn_type) + config_set.main_screen_set.SecondColor(config_set.comm_set.conn_type) - 1
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.MainSecondBackColor(config_set.comm_set.conn_type))
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.MainSecondForeColor(config_set.comm_set.conn_type))
            Case Else
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.BackColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.MainThirdBackColor(config_set.comm_set.conn_type))
                grdMainShow.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.FromArgb(config_set.AppColorsSettings.MainThirdForeColor(config_set.comm_set.conn_type))
        End Select
    End Sub
    Private Sub grdMainShow_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles grdMainShow.ColumnHeaderMouseClick
        If Not (e.Button = MouseButtons.Right) Then Exit Sub
        ' Column 0 never gets a header menu; ContextMenuItemClick also refuses to hide it.
        If e.ColumnIndex = 0 Then Exit Sub
        If m_ctxColumnHeaderMenu IsNot Nothing Then
            RemoveHandler m_ctxColumnHeaderMenu.ItemClicked, AddressOf ContextMenuItemClick
            m_ctxColumnHeaderMenu.Dispose()
        End If
        Dim ContextMenu As New ContextMenuStrip
        m_ctxColumnHeaderMenu = ContextMenu
        ContextMenu.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

        ' Stored on the form because ContextMenuItemClick runs later and has no column in its
        ' arguments.
        m_intColClicked = e.ColumnIndex
        ' Only a column that maps to a controller ID above 0 gets Rename. The item Names "Rename"
        ' and "Hide" are what ContextMenuItemClick matches, so translated captions do not affect
        ' the dispatch.
        If mySite.ControllerIDByMainScreenGridColumnIndex(m_intColClicked) > 0 Then
            ContextMenu.Items.Add(Language("COMMON_Rename"))
            ContextMenu.Items.Item(0).Name = "Rename"
            ContextMenu.Items.Add(Language("COMMON_Hide_Col"))
            ContextMenu.Items.Item(1).Name = "Hide"

        Else
            ContextMenu.Items.Add(Language("COMMON_Hide_Col"))
            ContextMenu.Items.Item(0).Name = "Hide"
        End If
        ' e.X is relative to the clicked header cell, while Show takes grid coordinates, so the
        ' widths of the visible columns to its left are added. With visible columns of 80 and 60
        ' and a click at X=10 in column 2, the menu opens at X=150.
        Dim intTempRemoveScroll As Integer = 0
        For i = 0 To e.ColumnIndex - 1
            If grdMainShow.Columns(i).Visible Then
                intTempRemoveScroll += grdMainShow.Columns(i).Width
            End If
        Next
        AddHandler ContextMenu.ItemClicked, AddressOf ContextMenuItemClick
        ContextMenu.Show(grdMainShow, e.X + intTempRemoveScroll, e.Y)
    End Sub
    Private Sub ContextMenuItemClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If e.ClickedItem.Name = "Hide" Then
            If m_intColClicked = 0 Then Exit Sub
            grdMainShow.Columns(m_intColClicked).Visible = False
            mySite.HideController(m_intColClicked)
            ' Grid column n maps to bit n-1 of the hidden mask kept per connection type. Column 3
            ' gives 1 shifted left by 2, which is 4, ORed into the stored mask; bits are only
            ' added here.
            Dim Val As Long = 1
            Val <<= m_intColClicked - 1
            config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) = Val Or config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type)
            Dim totalHidden As Integer = 0
            ' Counts the set bits from bit 0 up to the last controller's column. A mask of binary
            ' 101 with the last controller in column 4 shows 2 hidden columns.
            For i As Integer = 1 To mySite.controllers_list.Last.Value.ColumnIndexInMainScreenGrid
                If ((config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) >> i - 1) And 1) = 1 Then
                    totalHidden += 1
                End If
            Next
            StatusBarHiddenCols.Text = totalHidden & " " & Language("COMMON_Hidden_Cols")

        ElseIf e.ClickedItem.Name = "Rename" Then
            Dim current_DG_name As String
            Dim new_DG_name As String

            Dim myFrmRenameController As New frmRenameController
            ' Mono closes the menu after this handler only while the pointer is still on its item.
            CType(sender, ToolStripDropDown).Close()
            ' The node is found from the column stored when the menu opened.
            Dim Node As LinkedListNode(Of cController) = mySite.NodeByMainGridIndex(m_intColClicked)

            current_DG_name = Node.Value.NameItem
            myFrmRenameController.current_name = current_DG_name
            myFrmRenameController.ShowDialog()
            ' Only a Save result applies the name, to the controller node, the header and the
            ' tooltip; the tooltip adds ControlNumber in parentheses.
            If myFrmRenameController.dialog_selection = DalnoMex.eFormDialogResult.Save Then
                new_DG_name = myFrmRenameController.new_name
                Node.Value.NameItem = new_DG_name
                grdMainShow.Columns(m_intColClicked).HeaderText = new_DG_name
                grdMainShow.Columns(m_intColClicked).ToolTipText = new_DG_name & " (" & Node.Value.ControlNumber.ToString & ")"
                ' Mono repaints no header whose text changes.
                grdMainShow.InvalidateCell(m_intColClicked, -1)
            End If

        Else
            ' Any other item name makes every column visible again. The hidden mask and mySite are
            ' not changed by this branch.
            For i As Integer = 0 To grdMainShow.Columns.Count - 1
                grdMainShow.Columns(i).Visible = True
            Next

        End If
    End Sub
    Private Sub grdMainShow_ColumnWidthChanged(sender As Object, e As DataGridViewColumnEventArgs) Handles grdMainShow.ColumnWidthChanged
        ' Widths set while the grid is first built are ignored, so only later resizes reach the
        ' saved settings.
        If m_boolGridFirstBuild Then Exit Sub
        ' Columns whose header contains "reconnect", in any letter case, never have their width
        ' stored.
        If (grdMainShow.Columns(e.Column.Index).HeaderText.ToLower.Contains("reconnect")) Then Exit Sub
        ' Width is stored per connection type by column index, and SaveWidthSetting marks the set
        ' to be written.
        config_set.cols_width(config_set.comm_set.conn_type).col_width(e.Column.Index) = e.Column.Width
        config_set.cols_width(config_set.comm_set.conn_type).SaveWidthSetting = True

    End Sub
    Private Sub grdMainShow_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles grdMainShow.DataError
        ' House number 0 is logged when no house has the focus.
        Dim intHouseNum As Integer = 0
        If mySite.m_objHouseInFocus IsNot Nothing Then intHouseNum = mySite.m_objHouseInFocus.Value.ControlNumber
        ' Context is a flags value compared with =, so a combination of contexts matches none of
        ' these four checks.
        If e.Context = DataGridViewDataErrorContexts.Commit Then
            WriteErrorToFile("mFrmMain", "grdMainShow_DataError", intHouseNum, 0, "Commit error", 0, True, "MainScreenGridError", False)
        End If
        If e.Context = DataGridViewDataErrorContexts.CurrentCellChange Then
            WriteErrorToFile("mFrmMain", "grdMainShow_DataError", intHouseNum, 0, "Cell change", 0, True, "MainScreenGridError", False)
        End If
        If e.Context = DataGridViewDataErrorContexts.Parsing Then
            WriteErrorToFile("mFrmMain", "grdMainShow_DataError", intHouseNum, 0, "parsing error", 0, True, "MainScreenGridError", False)
        End If
        If e.Context = DataGridViewDataErrorContexts.LeaveControl Then
            WriteErrorToFile("mFrmMain", "grdMainShow_DataError", intHouseNum, 0, "leave control error", 0, True, "MainScreenGridError", False)
        End If
        Dim view As DataGridView = CType(sender, DataGridView)
        ' A constraint failure puts error text on both the row and the cell.
        If TypeOf e.Exception Is ConstraintException Then
            view.Rows(e.RowIndex).ErrorText = "an error"
            view.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "an error"
            WriteErrorToFile("mFrmMain", "grdMainShow_DataError", intHouseNum, 0, "TypeOf (e.Exception) Is ConstraintException {A}", 0, True, "MainScreenGridError", False)
            e.ThrowException = False
        End If
        Dim strRowIndex As String
        If CObj(e.RowIndex) IsNot Nothing Then
            strRowIndex = e.RowIndex.ToString
        End If
        Dim strColumnIndex As String
        If CObj(e.ColumnIndex) IsNot Nothing Then
            strColumnIndex = e.ColumnIndex.ToString
        End If
        ' The full exception with row and column is logged only when a house has the focus.
        If (mySite.m_objHouseInFocus IsNot Nothing) Then
            WriteErrorToFile("mFrmMain", "grdMainShow_DataError", mySite.m_objHouseInFocus.Value.ControlNumber, 0, "Data Grid Error{Row: " & strRowIndex & ", Cell:" & strColumnIndex & "}:" & Chr(13) & Chr(10) & e.Exception.ToString, 0, True, "MainScreenGridError", False)
        End If
        ' Every path ends here: the grid does not raise the exception, and the edit that caused it
        ' is cancelled.
        e.ThrowException = False
        e.Cancel = True
    End Sub
    Private Sub grdMainShow_MouseClick(sender As Object, e As MouseEventArgs) Handles grdMainShow.MouseClick
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                ' The target is the first selected column's DisplayIndex. With no column selected
                ' the index throws, and the Catch logs it, so the click is ignored.
                Dim intColIndex As Integer = grdMainShow.SelectedColumns(0).DisplayIndex
                Dim btNewID As Byte = mySite.ControllerIDByMainScreenGridColumnIndex(intColIndex)
                If btNewID > 0 Then
                    ' Switching is allowed when no house has the focus, or when the target
                    ' controller does not need validation. Otherwise the selection moves back to
                    ' the focused house's column, addressed by its ControlNumber.
                    If (mySite.m_objHouseInFocus Is Nothing) Or (mySite.m_objHouseInFocus IsNot Nothing) AndAlso (mySite.Node(btNewID).Value.ControllerNeedToValidate = False) Then
                        grdMainShow.Columns(intColIndex).Selected = True
                        ' The set window belongs to the house being left: it closes, as on a tab switch.
                        If mySite.Node(btNewID) IsNot mySite.m_objHouseInFocus Then If Not set_form Is Nothing Then If Not set_form.IsDisposed Then set_form.Close()
                        mySite.SetCurrentControllerInSettingMode(btNewID)

                        ' The tab title is read from the house in focus after
                        ' SetCurrentControllerInSettingMode.
                        TabMainScreen.TabPages(0).Text = GetNameOfControllerTypeForDisplayInTheTabMain(mySite.m_objHouseInFocus.Value)
                    Else
                        grdMainShow.Columns(intColIndex).Selected = False
                        grdMainShow.Columns(mySite.m_objHouseInFocus.Value.ControlNumber).Selected = True
                    End If
                    ' Menu buttons and hot-key captions are refreshed whether the switch happened
                    ' or was refused.
                    EnableDisableMainScreenMenuButton()
                    mySite.m_objHouseInFocus.Value.SetHotKeysCaption()
                Else
                    ' ID 0 means the column has no controller, so the selection returns to the
                    ' focused house.
                    grdMainShow.Columns(intColIndex).Selected = False
                    grdMainShow.Columns(mySite.m_objHouseInFocus.Value.ControlNumber).Selected = True
                End If
            End If
        Catch ex As Exception
            WriteErrorToFile("mfrmMain", "grdMainShow_MouseClick", 0, 0, ex.ToString, 0, False, "", False)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Starts from the tab page height and subtracts the send button plus a 10-pixel margin above
    ''' and below when the grid is editable, then the info label and vent panel when shown. A 500
    ''' page with a 30 button and a 20 label, editable with the label shown, gives 500-50-20 = 430.
    ''' </summary>
    Public Function CalculateMaxAvailableHeightForTheGrid(IsGridReadOnly As Boolean, ShowUpperInfoLabel As Boolean, ShowVentPanel As Boolean) As Integer
        Dim intHeightLimit As Integer = HousesSettingTablesTabs.TabPages(0).Height
        'calculate heigth for grid
        If Not IsGridReadOnly Then
            intHeightLimit -= (cmdSend.Height + 10 + 10)
        End If
        If ShowUpperInfoLabel Then
            intHeightLimit -= lblUpperInfo.Height
        End If
        If ShowVentPanel Then
            intHeightLimit -= pnlVentsInfo.Height
        End If
        Return intHeightLimit
    End Function
    ''' <summary>
    ''' Uses the tab control's own width, not the tab page's.
    ''' </summary>
    Public Function CalculateMaxAvailableWidthForTheGrid() As Integer
        ' 95% of the tab width. Returning the result as an Integer rounds it, so 801 gives 760.95,
        ' returned as 761.
        Return HousesSettingTablesTabs.Width * 95 / 100
    End Function
#Region "Position grid"
    Public Sub LocateTheGrid(ShowUpperInfoLabel As Boolean)
        LocateGridTopPoint(ShowUpperInfoLabel)
        LocateGridLeftPoint()
    End Sub
    ''' <summary>
    ''' First centres dogGrid vertically in the tab page and lifts it by the button space when
    ''' editable. If its bottom then reaches past the limit, it is moved up and shrunk one
    ''' ColumnHeadersHeight at a time until it clears. Last, it is pushed down so the header label
    ''' fits above it.
    ''' </summary>
    Private Sub LocateGridTopPoint(ShowUpperInfoLabel As Boolean)
        Dim sendButtonSpace As Integer = cmdSend.Height + 10 + 10
        Dim intAvailableHeight As Integer = StatusBar1.Top
        'Center the grid on the screen
        dogGrid.Top = (HousesSettingTablesTabs.TabPages(0).Top) + (HousesSettingTablesTabs.TabPages(0).Height / 2 - dogGrid.Height / 2)
        If Not dogGrid.ReadOnly Then
            dogGrid.Top -= sendButtonSpace
        End If

        If dogGrid.Bottom >= intAvailableHeight - sendButtonSpace Then
            dogGrid.Top = intAvailableHeight - sendButtonSpace - dogGrid.Height + HousesSettingTablesTabs.TabPages(0).Top
            While dogGrid.Top + dogGrid.Height >= intAvailableHeight - sendButtonSpace
                dogGrid.Height -= dogGrid.ColumnHeadersHeight
            End While
        ElseIf dogGrid.Bottom >= intAvailableHeight Then
            dogGrid.Top = intAvailableHeight + HousesSettingTablesTabs.TabPages(0).Top
            While dogGrid.Top + dogGrid.Height >= intAvailableHeight
                dogGrid.Height -= dogGrid.ColumnHeadersHeight
            End While
        End If
        ' This minimum top keeps the header label and a 2-pixel gap inside the tab page. It runs
        ' after the fit loop, so it can move the bottom down again.
        If dogGrid.Top - lblSettingGridHeader.Height < HousesSettingTablesTabs.TabPages(0).Top Then
            dogGrid.Top = HousesSettingTablesTabs.TabPages(0).Top + lblSettingGridHeader.Height + 2
        End If

        ' The upper info label's height is added after the clamps, so the label sits between the
        ' header label area and the grid.
        If ShowUpperInfoLabel Then
            dogGrid.Top += lblUpperInfo.Height
        End If
    End Sub
    Private Sub LocateGridLeftPoint()
        ' The / division yields a Double that Left rounds to even. With the tab at 0, 801 wide,
        ' and a grid 600 wide, 400.5-300 = 100.5 gives 100.
        dogGrid.Left = HousesSettingTablesTabs.Left + (HousesSettingTablesTabs.Width / 2 - dogGrid.Width / 2)
    End Sub
#End Region
#Region "Position SendButton"
    ''' <summary>
    ''' The button goes 10 below dogGrid by default. When Panel4 is visible, it is centred in the
    ''' space under Panel4 raised by 5, and the grids' ReadOnly is left unchanged. Otherwise the
    ''' vent panel or the lower grid moves it down, and the lower grid wins when both are shown.
    ''' </summary>
    Public Sub LocateTheSendButton(IsGridReadOnly As Boolean, ShowUpperInfoLabel As Boolean, ShowVentPanel As Boolean, ShowDownGrid As Boolean)
        cmdSend.Top = dogGrid.Bottom + 10
        If Panel4.Visible Then
            cmdSend.Top = Panel4.Bottom + (HousesSettingTablesTabs.Height - Panel4.Bottom) / 2 - cmdSend.Height / 2 - 5
            cmdSend.Visible = True
        Else
            If ShowVentPanel Then
                cmdSend.Top = dogGrid.Bottom + pnlVentsInfo.Height + 10
            End If
            If ShowDownGrid Then
                cmdSend.Top = doggrid2.Bottom + 10
            End If
            cmdSend.Left = dogGrid.Left + (dogGrid.Width / 2 - cmdSend.Width / 2)

            If Not IsGridReadOnly Then
                cmdSend.Visible = True
                cmdSend.Show()
                ' The graph button is enabled only on the editable path, from
                ' TableObj.EnableDisableGraph.
                btnGraph.Enabled = TableObj.EnableDisableGraph
            Else
                cmdSend.Visible = False
            End If
            dogGrid.ReadOnly = IsGridReadOnly
            doggrid2.ReadOnly = IsGridReadOnly
        End If
    End Sub
    Private Sub ReLocateTheSendBtn()
        cmdSend.Top = doggrid2.Bottom + 10
    End Sub
#End Region
    ''' <summary>
    ''' Resets every legend control first, then shows only the requested ones. Width is laid out
    ''' before height because SetVentPanelHeight may widen the panel for the info text and must
    ''' compare with the final width.
    ''' </summary>
    Public Sub DesignVentPanel(PanelProperties As VentPanelProperties)
        HideVentPanelControls()
        pnlVentsInfo.Visible = True
        ' Cycle controls are found by "lbl" or "pic" plus each name in
        ' m_listStrVentPanelCycleControlsNames. ShowCycleHelpers and CycleHelperStrings are read
        ' at the same index, so when non-empty they need at least as many entries as that list.
        If PanelProperties.ShowCycleHelpers.Count > 0 Then
            For index = 0 To m_listStrVentPanelCycleControlsNames.Count - 1
                pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Visible = PanelProperties.ShowCycleHelpers(index)
                pnlVentsInfo.Controls("pic" & m_listStrVentPanelCycleControlsNames(index)).Visible = PanelProperties.ShowCycleHelpers(index)
                pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Text = PanelProperties.CycleHelperStrings(index)
            Next
        End If
        If PanelProperties.ShowCapacityHelper Then
            lblCapacityUnit.Visible = True
            lblCapacityUnit.Text = PanelProperties.CapacityHelperString
        End If
        If PanelProperties.ShowTunnelHelper Then
            lblTunnel.Visible = True
            lblTunnel.Text = PanelProperties.TunnelHelperString
            picTunnel.Visible = True
        End If
        If PanelProperties.ShowNaturalHelper Then
            lblNatural.Visible = True
            lblNatural.Text = PanelProperties.NaturalHelperString
            picNatural.Visible = True
        End If
        SetVentPanelWidth(PanelProperties)
        SetVentPanelHeight(PanelProperties)
    End Sub
    ''' <summary>
    ''' A running x position starts at 10. Each shown helper places its picture, advances by the
    ''' picture width plus 2, places its label sized to its measured text plus 2 (plus 6 for
    ''' tunnel), then advances by 5. One cycle helper with a 16-pixel picture and 40-pixel text
    ''' gives picture at 10, label at 28 and 42 wide, then 75, plus 5 gives 80.
    ''' </summary>
    Private Sub SetVentPanelWidth(PanelProperties As VentPanelProperties)
        Dim PicWidth As Integer = 10
        Dim LblWidth As Integer = 0
        If PanelProperties.ShowCycleHelpers.Count > 0 Then
            For index = 0 To m_listStrVentPanelCycleControlsNames.Count - 1
                If PanelProperties.ShowCycleHelpers(index) Then
                    pnlVentsInfo.Controls("pic" & m_listStrVentPanelCycleControlsNames(index)).Left = PicWidth
                    PicWidth += (pnlVentsInfo.Controls("pic" & m_listStrVentPanelCycleControlsNames(index)).Width + 2)
                    pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Left = PicWidth
                    LblWidth = GetStringLengthInPixel(pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Text, pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Font) + 2
                    pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Width = LblWidth
                    PicWidth += (LblWidth + 5)
                End If
            Next
        End If
        ' Extra gap between the cycle group and the tunnel, capacity and natural helpers, laid out
        ' in that order.
        PicWidth += 5
        If PanelProperties.ShowTunnelHelper Then
            picTunnel.Left = PicWidth
            PicWidth += (picTunnel.Width + 2)
            lblTunnel.Left = PicWidth
            LblWidth = GetStringLengthInPixel(lblTunnel.Text, lblTunnel.Font) + 6
            lblTunnel.Width = LblWidth
            PicWidth += (LblWidth + 5)
        End If
        If PanelProperties.ShowCapacityHelper Then
            lblCapacityUnit.Left = PicWidth
            LblWidth = GetStringLengthInPixel(lblCapacityUnit.Text, lblCapacityUnit.Font) + 2
            lblCapacityUnit.Width = LblWidth
            PicWidth += (LblWidth + 5)
        End If
        If PanelProperties.ShowNaturalHelper Then
            picNatural.Left = PicWidth
            PicWidth += (picNatural.Width + 2)
            lblNatural.Left = PicWidth
            LblWidth = GetStringLengthInPixel(lblNatural.Text, lblNatural.Font) + 2
            lblNatural.Width = LblWidth
            PicWidth += (LblWidth + 5)
        End If
        pnlVentsInfo.Width = PicWidth
    End Sub
    ''' <summary>
    ''' One label height per carriage-return line plus 2, with the width of the widest line plus 2.
    ''' Three lines at 13 give a height of 41. Without the info helper, the panel keeps the 35 set
    ''' by HideVentPanelControls.
    ''' </summary>
    Private Sub SetVentPanelHeight(PanelProperties As VentPanelProperties)
        If PanelProperties.ShowInfoHelper Then
            lblInfo.Visible = True
            Dim InfoHeight As Integer = 0
            Dim InfoWidth As Integer = 0
            Dim tempWidth As Integer = 0
            lblInfo.Height = lblNatural.Height
            Dim InfoTempArr() As String = PanelProperties.InfoHelperString.Split(vbCr)
            For index = 0 To InfoTempArr.Length - 1
                InfoHeight += (lblInfo.Height)
                tempWidth = GetStringLengthInPixel(InfoTempArr(index), lblNatural.Font) + 2
                If tempWidth > InfoWidth Then
                    InfoWidth = tempWidth
                End If
            Next
            lblInfo.Height = InfoHeight + 2
            lblInfo.Text = PanelProperties.InfoHelperString
            ' The panel height is replaced by the info label height rather than added to it; the
            ' label is placed at lblCycleNone's position.
            pnlVentsInfo.Height = lblInfo.Height
            lblInfo.Left = lblCycleNone.Left
            lblInfo.Top = lblCycleNone.Top
            lblInfo.Width = InfoWidth
            If pnlVentsInfo.Width < InfoWidth Then
                pnlVentsInfo.Width = InfoWidth + 5
            End If
        End If
    End Sub
    Private Sub HideVentPanelControls()
        pnlVentsInfo.Visible = False
        ' Restores the panel's base height before each redesign.
        pnlVentsInfo.Height = 35
        For index = 0 To m_listStrVentPanelCycleControlsNames.Count - 1
            pnlVentsInfo.Controls("lbl" & m_listStrVentPanelCycleControlsNames(index)).Visible = False
            pnlVentsInfo.Controls("pic" & m_listStrVentPanelCycleControlsNames(index)).Visible = False
        Next
        picNatural.Visible = False
        picTunnel.Visible = False
        lblNatural.Visible = False
        lblTunnel.Visible = False
        lblCapacityUnit.Visible = False
        lblInfo.Visible = False
    End Sub

    Public Sub LocateVentPanel()
        pnlVentsInfo.Visible = True
        ' Positioned from the tab control's parent top plus dogGrid's bottom, left-aligned with
        ' the header label. The panel is widened to at least dogGrid's width but never narrowed
        ' here.
        pnlVentsInfo.Top = HousesSettingTablesTabs.Parent.Top + dogGrid.Top + dogGrid.Height
        pnlVentsInfo.Left = lblSettingGridHeader.Left
        pnlVentsInfo.BringToFront()
        If pnlVentsInfo.Width < dogGrid.Width Then
            pnlVentsInfo.Width = dogGrid.Width
        End If
    End Sub
    Public Sub LocateUpperInfoLabel(UpperInfoText As String)
        lblUpperInfo.Visible = True
        lblUpperInfo.Text = UpperInfoText
        ' The label sits directly above the header label with the same left and width.
        lblUpperInfo.Top = lblSettingGridHeader.Top - lblUpperInfo.Height
        lblUpperInfo.Left = lblSettingGridHeader.Left
        lblUpperInfo.Width = lblSettingGridHeader.Width
    End Sub

    ''' <summary>
    ''' The grid is unbound and emptied before rebinding. When Data is Nothing, the previous
    ''' dt2_table is bound again. Its height is TotalRows header heights and its width is dogGrid's,
    ''' with colours for the current connection type.
    ''' </summary>
    Public Sub ConfigureDownGrid(DownGridProperties As GridProperties)
        Dim my_grid_designer As New clsGridDesiner

        doggrid2.DataSource = Nothing
        doggrid2.Columns.Clear()
        doggrid2.Rows.Clear()
        If DownGridProperties.Data IsNot Nothing Then
            ' Copy binds a new table, so edits in the grid do not reach the caller's DataTable.
            dt2_table = DownGridProperties.Data.Copy
        End If
        doggrid2.DataSource = dt2_table
        my_grid_designer.ConfigureGrid(doggrid2, DownGridProperties.TotalRows * dogGrid.ColumnHeadersHeight, dogGrid.Width, DownGridProperties.TotalRows, Nothing, DownGridProperties.TotalColumns, dogGrid.Font, "", Nothing, config_set.AppColorsSettings.ColCaptionBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.ColCaptionForeColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.ColCaptionBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.OddRowsBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.OddRowsForeColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.EvenRowsBackColor(config_set.comm_set.conn_type), config_set.AppColorsSettings.EvenRowsForeColor(config_set.comm_set.conn_type), DownGridProperties.ShowColumnsHeaders, False, False, False, True, dogGrid.ColumnHeadersHeight, -1)
        Dim NeedToReLocateTheSendBtn As Boolean = False
        'Move the details grid up
        Dim sendButtonSpace As Integer = 0
        If Not dogGrid.ReadOnly Then
            sendButtonSpace = cmdSend.Height + 10 + 10

        End If
        ' When both grids would run past the status bar less the button space, dogGrid moves up
        ' and then loses one header height at a time until both fit. The shrink is remembered for
        ' the scroll bar step.
        If dogGrid.Bottom + doggrid2.Height + HousesSettingTablesTabs.Parent.Top >= StatusBar1.Top - sendButtonSpace Then
            dogGrid.Top = StatusBar1.Top - sendButtonSpace - dogGrid.Height - doggrid2.Height - HousesSettingTablesTabs.Parent.Top
            While (dogGrid.Top) + dogGrid.Height + doggrid2.Height + HousesSettingTablesTabs.Parent.Top >= StatusBar1.Top - sendButtonSpace
                dogGrid.Height -= dogGrid.ColumnHeadersHeight
                NeedToReLocateTheSendBtn = True
            End While
        ElseIf dogGrid.Bottom + doggrid2.Height >= StatusBar1.Top Then
            dogGrid.Top = StatusBar1.Top + HousesSettingTablesTabs.TabPages(0).Top
            While dogGrid.Top + dogGrid.Height >= StatusBar1.Top
                dogGrid.Height -= dogGrid.ColumnHeadersHeight
                NeedToReLocateTheSendBtn = True
            End While
        End If

        ' Example: lower grid 600 wide, upper 590 and 4 columns give widthDifference 10 and
        ' differenceTimesColumns 40, so column 0 grows by 50.
        Dim widthDifference = doggrid2.Width - dogGrid.Width
        Dim differenceTimesColumns As Integer = Fix(widthDifference * DownGridProperties.TotalColumns)

        ' Column 0 takes up any width difference between the grids. Columns 1 onward copy
        ' dogGrid's widths, so dogGrid needs at least TotalColumns columns.
        doggrid2.Columns(0).Width = dogGrid.Columns(0).Width + widthDifference + differenceTimesColumns
        ' A Byte counter limits the loop to column 255.
        For inti As Byte = 1 To DownGridProperties.TotalColumns - 1
            doggrid2.Columns(inti).Width = dogGrid.Columns(inti).Width
        Next

        ' The same minimum top as LocateGridTopPoint, keeping the header label visible above
        ' dogGrid.
        If dogGrid.Top - lblSettingGridHeader.Height < HousesSettingTablesTabs.TabPages(0).Top Then
            dogGrid.Top = HousesSettingTablesTabs.TabPages(0).Top + lblSettingGridHeader.Height + 2
        End If
        ' A shrunk dogGrid no longer shows all its rows, so it gains a vertical scroll bar. With
        ' no bars before, both grids and the header label widen by 17, and the lower grid's first
        ' column grows to match.
        If NeedToReLocateTheSendBtn Then
            If dogGrid.ScrollBars = ScrollBars.Horizontal Then
                dogGrid.ScrollBars = ScrollBars.Both
            ElseIf dogGrid.ScrollBars = ScrollBars.None Then
                dogGrid.ScrollBars = ScrollBars.Vertical
                dogGrid.Width += 17
                doggrid2.Width += 17
                doggrid2.Columns(0).Width += 13
                lblSettingGridHeader.Width += 17
            ElseIf dogGrid.ScrollBars = ScrollBars.Vertical Then
                doggrid2.Columns(0).Width += 6
            End If
        End If

        doggrid2.Enabled = Not DownGridProperties.IsReadOnly
        doggrid2.Visible = True
        doggrid2.Show()
        doggrid2.BringToFront()
        my_grid_designer.ConfigureGridCell(doggrid2, DownGridProperties)

        ' Placed last, so doggrid2 follows dogGrid's final top and height after shrinking and
        ' clamping, and sits flush under it.
        doggrid2.Left = dogGrid.Left
        doggrid2.Top = dogGrid.Bottom
        doggrid2.ReadOnly = True
    End Sub

End Class
