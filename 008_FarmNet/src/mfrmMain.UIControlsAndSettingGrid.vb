' Runs the main form's screen-level UI: the main grid of controller columns and parameter rows,
' the house tabs that pick which controller is in setting mode, the setting-table grid, the status
' bar and printing. SetGrid rebuilds the bound m_dtMainScreen table and rebinds grdMainShow, then
' buildDataGrid sizes and styles its columns; UpdateMainScreenData later copies changed values
' from the dt_main_screen snapshot into the bound table. A house-tab switch with unsaved changes
' may transmit them first, and the switch is then left to ChangeTabAfterTransmit through
' m_intChangedTab. A setting table loads in two steps: PrepareForShowControllerTableData binds it
' hidden and ShowControllerTableInGrid shows it, with m_boolFinishLoadTable telling loaded values
' apart from user edits.
Imports DalnoMex
Imports Microsoft.Win32.Registry
Imports System.Drawing.Printing

Partial Friend Class mfrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the request in three shared fields instead of touching the control, then starts a
    ''' countdown of 1 under the MainUIFieldControls ID; UpdateMainScreenUIControls reads those
    ''' fields. There is only one set of fields, so a second call made before they are read replaces
    ''' the first request.
    ''' </summary>
    Public Sub SetUIControlsFields(ControlName As String, ControlField As String, value As Object)
        m_strControName = ControlName : m_strControlField = ControlField : m_objValue = value
        ApplicationTimersClassObj.StartCoundown("Main", CountdownEventsID.MainUIFieldControls, 1, Nothing)
    End Sub

    ''' <summary>
    ''' Maps the stored name to a control and sets Enabled or Visible from the stored value through
    ''' late binding on Object. Only "btnSetting" is mapped, and any field name other than Enabled
    ''' or Visible changes nothing.
    ''' </summary>
    Private Sub UpdateMainScreenUIControls()
        Dim ctl As Object
        Select Case m_strControName

            Case "btnSetting" : ctl = Me.btnSetting

        End Select

        Select Case m_strControlField
            Case "Enabled" : ctl.Enabled = m_objValue
            Case "Visible" : ctl.Visible = m_objValue
        End Select

    End Sub

    ''' <summary>
    ''' Called with False while a table loads, to lock the main screen button, the submenu tree and
    ''' the house tabs; the default True unlocks them again.
    ''' </summary>
    Public Sub EnablDisableControlsDurringTableLoad(Optional EnableControls As Boolean = True)
        btnMainScreen.Enabled = EnableControls
        m_treeViewCtrlSubMenuItems.Enabled = EnableControls
        HousesSettingTablesTabs.Enabled = EnableControls
    End Sub

    ''' <summary>
    ''' Opens HKLM\SOFTWARE\&lt;product name&gt; for writing and returns True only when it has a
    ''' subkey, not a value, named NewFoldersStructureCreateDate. blnInstallNeeded holds that
    ''' result.
    ''' </summary>
    Private Function AppNewFolderStructureExist() As Boolean
        Dim blnInstallNeeded As Boolean = True
        Dim key As Microsoft.Win32.RegistryKey = LocalMachine.OpenSubKey("SOFTWARE\" & My.Application.Info.ProductName, True)
        Dim ValueNames() As String = key.GetSubKeyNames
        Dim subKeyIndex As Integer = Array.IndexOf(ValueNames, "NewFoldersStructureCreateDate")
        If subKeyIndex < 0 Then blnInstallNeeded = False
        key.Close()
        Return blnInstallNeeded
    End Function

    ''' <summary>
    ''' Same check as AppNewFolderStructureExist, here for a subkey named UpdateInstalled.
    ''' </summary>
    Private Function ApplicationUpdateInstalled() As Boolean
        Dim blnInstallNeeded As Boolean = True
        Dim ValueNames() As String
        Dim key As Microsoft.Win32.RegistryKey = LocalMachine.OpenSubKey("SOFTWARE\" & My.Application.Info.ProductName, True)
        ValueNames = key.GetSubKeyNames()
        Dim subKeyIndex As Integer = Array.IndexOf(ValueNames, "UpdateInstalled")
        If subKeyIndex < 0 Then blnInstallNeeded = False
        key.Close()
        Return blnInstallNeeded
    End Function


    Public Sub SetGrid(Optional AfterCostumize As Boolean = False)
        Dim i As Integer
        Dim dtTable As New datagridTable
        Dim RowIndex As Integer
        Dim colsHeaders As New List(Of String)({""})
        Try

            ' If reading the row count throws, the error is logged and RowIndex stays 0, so the
            ' resize step below trims the table to no rows.
            RowIndex = mySite.NumberOfMainScreenRows
        Catch ex As Exception
            Utilities.WriteErrorToFile("mfrmMain", "SetGrid", 0, 0, "NumberOfMainScreenRows" & vbNewLine & ex.ToString, 0, False, "", False)
        End Try

        Try
            dt_main_screen.Reset()
            m_dtMainScreen.Clear()
            m_dtMainScreen.Columns.Clear()

            dtTable.Initialize(m_dtMainScreen)

            ' Layout is a "0" column for parameter names, then one column per controller in list
            ' order. colsHeaders starts with an empty entry so that entry i is the tooltip of grid
            ' column i. For example, controllers A number 3 and B number 5 give the tooltips "",
            ' "A (3)", "B (5)".
            If dtTable.GetDataTable.Columns.Count = 0 Then
                dtTable.AddColumn("0")
                For Each controllerTemp As cController In mySite.controllers_list
                    dtTable.AddColumn(controllerTemp.NameItem)
                    colsHeaders.Add(controllerTemp.NameItem & " (" & controllerTemp.ControlNumber.ToString & ")")
                Next

            End If

            ' Brings the table to exactly RowIndex rows. With 5 rows and RowIndex 8, rows 5 to 7
            ' are added. With 8 rows and RowIndex 5, indices 7, 6 and 5 are removed, counting down
            ' so no removal shifts a row still to be visited.
            If RowIndex > dtTable.GetDataTable.Rows.Count Then
                For i = dtTable.GetDataTable.Rows.Count To RowIndex - 1
                    dtTable.AddRow()
                Next
            Else
                For i = dtTable.GetDataTable.Rows.Count - 1 To RowIndex Step -1
                    dtTable.GetDataTable.Rows.RemoveAt(i)
                Next

            End If

            mySite.LoadMainScreenParameters(m_dtMainScreen)
            ' On a first bind the snapshot is taken here, after the parameters load; on a rebind
            ' it is taken after rebinding, further down.
            If grdMainShow.DataSource Is Nothing Then dt_main_screen = m_dtMainScreen.Copy

            ' Mono binds the grid again when its window is made (then in FullColumnSelect, which its new
            ' columns refuse), so the window is made before the grid is bound.
            Dim hGridWindow As IntPtr = grdMainShow.Handle
            If grdMainShow.DataSource Is Nothing Then
                grdMainShow.DataSource = m_dtMainScreen
            Else
                grdMainShow.DataSource = Nothing
                grdMainShow.SelectionMode = DataGridViewSelectionMode.CellSelect
                grdMainShow.DataSource = m_dtMainScreen
                dt_main_screen = m_dtMainScreen.Copy

            End If
            ' Column 0 holds the parameter names, so its header stays blank.
            grdMainShow.Columns(0).HeaderText = ""
            For i = 0 To grdMainShow.Columns.Count - 1

                grdMainShow.Columns(i).ToolTipText = colsHeaders(i)
            Next
            buildDataGrid()

        Catch ex As Exception

            ' The log gets the full exception, while the user sees only the method name.
            Utilities.WriteErrorToFile("mfrmMain", "SetGrid", 0, 0, ex.ToString, 0, False, "", False)

            MessageBox.Show("SetGrid", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try


    End Sub


    ''' <summary>
    ''' Copies dt_main_screen into the bound m_dtMainScreen cell by cell. A cell is written only
    ''' when the source is not DBNull and the target is DBNull or differs, so unchanged cells are
    ''' left alone. Column 0 (parameter names) is skipped unless UpdateParameterName is True. Both
    ''' tables must share row and column positions.
    ''' </summary>
    Public Sub UpdateMainScreenData(Optional UpdateParameterName As Boolean = False)
        Dim dtCopy As DataTable = dt_main_screen.Copy
        Dim startcol As Byte = 1
        If UpdateParameterName Then startcol = 0
        For c As Integer = startcol To dtCopy.Columns.Count - 1
            For r As Integer = 0 To dtCopy.Rows.Count - 1
                If Not dtCopy.Rows(r)(c) Is DBNull.Value Then
                    If m_dtMainScreen.Rows(r)(c) Is DBNull.Value Then
                        m_dtMainScreen.Rows(r)(c) = dtCopy.Rows(r)(c)
                    Else
                        ' Late-bound comparison of the two boxed values.
                        If m_dtMainScreen.Rows(r)(c) <> dtCopy.Rows(r)(c) Then
                            m_dtMainScreen.Rows(r)(c) = dtCopy.Rows(r)(c)

                        End If

                    End If
                End If

            Next
        Next
        Utilities.DisposeObject(dtCopy)
        ' Redraws the cell being edited so it shows the new bound values.
        grdMainShow.RefreshEdit()
    End Sub
    ' The main grid's 16 pt column header fonts, one a family and style, shared by every column
    ' and every rebuild: a Font left to the finalizer is freed by libgdiplus on that thread while
    ' the UI thread draws.
    Private ReadOnly m_objHeaderFonts As New Dictionary(Of String, Font)
    ''' <summary>
    ''' The cache key is the grid's current font family plus the style, e.g. "Arial|Bold". Each font
    ''' is made once at 16 pt and reused. After grdMainShow.Font changes family, new entries are
    ''' added and the old ones stay in the dictionary.
    ''' </summary>
    Friend Function HeaderFont(ByVal style As FontStyle) As Font
        Dim key As String = grdMainShow.Font.FontFamily.Name & "|" & style.ToString()
        If Not m_objHeaderFonts.ContainsKey(key) Then m_objHeaderFonts(key) = New Font(grdMainShow.Font.FontFamily, 16, style)
        Return m_objHeaderFonts(key)
    End Function

    ''' <summary>
    ''' Sizes and styles the columns SetGrid has just bound. Widths come from config_set.cols_width
    ''' for the current connection type, and each width actually applied is written back there.
    ''' </summary>
    Public Sub buildDataGrid()

        Dim i As Integer
        Dim j As Integer
        Dim newColWidth As Integer = 82


        m_boolGridFirstBuild = True

        grdMainShow.Columns(0).Width = config_set.cols_width(config_set.comm_set.conn_type).col_width(0)


        ' When widths are not saved, j is the number of 82-px columns that fit beside column 0. If
        ' more fit than there are controllers, the free width is shared out. For example, a 1920
        ' px area, column 0 at 200 px and 4 controllers give j = 21 and (1920-200-30)/4 = 422.5,
        ' rounded to 422. That is over 350, so columns become 350 px and column 0 becomes 400 px,
        ' and the 400 is saved.
        If config_set.cols_width(config_set.comm_set.conn_type).SaveWidthSetting = False Then
            j = (My.Computer.Screen.WorkingArea.Width - grdMainShow.Columns(0).Width) / 82
            If j > mySite.SiteControllersIDs.Count AndAlso mySite.SiteControllersIDs.Count > 0 Then
                newColWidth = (My.Computer.Screen.WorkingArea.Width - grdMainShow.Columns(0).Width - 30) / mySite.SiteControllersIDs.Count
                If newColWidth > 350 Then
                    newColWidth = 350
                    grdMainShow.Columns(0).Width = 400
                    config_set.cols_width(config_set.comm_set.conn_type).col_width(0) = 400
                End If
            End If
        End If

        ' Set before AutoSizeRowsMode becomes AllCells further down, which can resize rows to
        ' their content.
        grdMainShow.Rows(0).Height = 30
        Try

            For i = 1 To grdMainShow.Columns.Count() - 1

                grdMainShow.Columns(i).MinimumWidth = 82

                ' A newColWidth still at 82 means the configured widths apply; any other value
                ' overrides every column. A computed width of exactly 82 also falls back to the
                ' configured widths.
                If newColWidth = 82 Then

                    grdMainShow.Columns(i).Width = config_set.cols_width(config_set.comm_set.conn_type).col_width(i)
                Else
                    grdMainShow.Columns(i).Width = newColWidth
                End If
                ' Writes back the applied width, so the config array needs one entry for every
                ' grid column.
                config_set.cols_width(config_set.comm_set.conn_type).col_width(i) = grdMainShow.Columns(i).Width
                ' Every column shares one cached font object instead of each making its own.
                grdMainShow.Columns(i).HeaderCell.Style.Font = HeaderFont(FontStyle.Regular)
                grdMainShow.Columns(i).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                grdMainShow.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable
                grdMainShow.Columns(i).HeaderCell.Style.ForeColor = Color.LightSteelBlue
            Next
            grdMainShow.Columns(0).HeaderCell.Style.Font = HeaderFont(FontStyle.Bold)
            ' Mono grows no header row for the 16 pt header font (AutoSize leaves it at 23 px) and draws a
            ' header's text only when the row holds its measured line and 2 pixels more.
            grdMainShow.ColumnHeadersHeight = TextRenderer.MeasureText("0", HeaderFont(FontStyle.Bold)).Height + 2
            grdMainShow.Columns(0).HeaderCell.Style.ForeColor = Color.Green
            grdMainShow.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            grdMainShow.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            grdMainShow.Columns(0).DividerWidth = 1
            grdMainShow.AllowUserToAddRows = False
            grdMainShow.AllowUserToResizeRows = False
            grdMainShow.AllowUserToResizeColumns = True
            grdMainShow.RowHeadersVisible = False
            grdMainShow.Columns(0).Frozen = True


            grdMainShow.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            ' Must follow the loop above that made every column NotSortable, or FullColumnSelect
            ' is refused.
            grdMainShow.SelectionMode = DataGridViewSelectionMode.FullColumnSelect
            grdMainShow.MultiSelect = False
            grdMainShow.ReadOnly = True
            ' The header fonts above were keyed on the grid font in use before this line, so a new
            ' family shows in the headers only on the next build.
            grdMainShow.Font = New Font(config_set.font_set.Main_Screen_FontName(config_set.comm_set.conn_type), config_set.font_set.Main_Screen_FontSize(config_set.comm_set.conn_type), config_set.font_set.Main_Screen_FontStyle(config_set.comm_set.conn_type))
            grdMainShow.ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.Black
            grdMainShow.ColumnHeadersDefaultCellStyle.SelectionForeColor = Color.Orange
        Catch ex As Exception
            ' Failures here are only shown to the user, not logged.
            MessageBox.Show("buildDataGrid", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a per-cell style to every row of the column, so it overrides the grid's default cell
    ''' colors for that column only.
    ''' </summary>
    Private Sub PaintColumnToRed(col_num As Integer)
        Dim i As Integer

        For i = 0 To grdMainShow.Rows.Count - 1
            grdMainShow.Rows(i).Cells(col_num).Style.BackColor = Color.Red
            grdMainShow.Rows(i).Cells(col_num).Style.ForeColor = Color.White
        Next

    End Sub

    ''' <summary>
    ''' Hover shows image 1. buttonMouseLeave restores image 0 unless the button is the selected
    ''' main menu item, which keeps its highlight.
    ''' </summary>
    Public Sub buttonMouseEnter(sender As Object, e As EventArgs)

        Dim ControlBtn As New Button

        ControlBtn = CType(sender, Button)

        ControlBtn.BackgroundImage = ImgListButtons.Images(1)

    End Sub

    Public Sub buttonMouseLeave(sender As Object, e As EventArgs)

        Dim ControlBtn As New Button
        ControlBtn = CType(sender, Button)

        If m_strLastMainMenuSelectedKey <> ControlBtn.Name Then ControlBtn.BackgroundImage = ImgListButtons.Images(0)

    End Sub

    ''' <summary>
    ''' The page header is the controller type, the farm name from global_set, the selected tab's
    ''' text and today's date. PrintDataGrid returns True while rows remain, which asks for another
    ''' page. On the last page PageNumber is reset to 0 so the next print job starts at page one.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        PrintDoc.PageHeader = GetNameOfControllerTypeForDisplayInTheTabMain(mySite.m_objHouseInFocus.Value)
        PrintDoc.PageHeader += ", Farm - " & config_set.global_set(config_set.comm_set.conn_type)
        PrintDoc.PageHeader += ", " & Me.HousesSettingTablesTabs.SelectedTab.Text
        PrintDoc.PageHeader += " " & Format(Now, "dddd, d MMM yyyy")

        PrintDoc.PrintPageHeader(e.Graphics)
        PrintDoc.PrintGridHeader(e.Graphics)
        PrintDoc.PrintColsHeaders(e.Graphics)

        If PrintDoc.PrintDataGrid(e.Graphics) Then
            PrintDoc.PrintFooter(e)
            e.HasMorePages = True
        Else
            PrintDoc.PrintFooter(e)
            e.HasMorePages = False
            PrintDoc.PageNumber = 0
        End If

    End Sub

    ''' <summary>
    ''' dogGrid rows come in groups of 7, one group per combo entry. Moving up selects the group's
    ''' first row and moving down its last: from entry 1 to 2 selects row 20, and from 3 to 2
    ''' selects row 14. Choosing the same entry again does nothing.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged

        If ComboBox2.SelectedIndex < m_intLastComboIndex Then
            dogGrid.Rows(ComboBox2.SelectedIndex * 7).Cells(0).Selected = True
            m_intLastComboIndex = ComboBox2.SelectedIndex
        ElseIf ComboBox2.SelectedIndex > m_intLastComboIndex Then
            dogGrid.Rows(ComboBox2.SelectedIndex * 7 + 6).Cells(0).Selected = True
            m_intLastComboIndex = ComboBox2.SelectedIndex

        End If


    End Sub
    ''' <summary>
    ''' Switches setting mode to the controller of the chosen house tab. Nothing happens unless
    ''' _TableReadInProcessMutex exists and is acquired within 5 s. With unsaved changes the user is
    ''' asked; Yes transmits everything and records the target in m_intChangedTab for
    ''' ChangeTabAfterTransmit, while No drops the changes and switches now.
    ''' </summary>
    Private Sub HousesSettingTablesTabs_Selected(sender As Object, e As TabControlEventArgs) Handles HousesSettingTablesTabs.Selected
        User_Saved_Change_Force_Exit = False
        Dim HouseDialogResult As DialogResult = DialogResult.No
        ' The controller index is the tab index plus one unless the tab's Tag holds a number: tab
        ' 2 gives 3, and a Tag of "5" gives 5.
        Dim indexOfControllerInSiteList As Integer = e.TabPageIndex + 1

        If IsNothing(e.TabPage) Then Exit Sub
        If Not IsNothing(e.TabPage.Tag) Then indexOfControllerInSiteList = Val(e.TabPage.Tag)

        m_intChangedTab = -1
        If _TableReadInProcessMutex IsNot Nothing Then
            If _TableReadInProcessMutex.WaitOne(5000, False) Then

                If mySite.m_objHouseInFocus Is Nothing Then Exit Sub

                If MainScreenPanel.Visible Then Exit Sub

                ' The old controller's info is kept so that after the switch the same table can be
                ' requested again if the new controller has the same node layout.
                m_objDataOfAbandonedContoller = mySite.m_objHouseInFocus.Value.ControllerInfo

                m_intLastComboIndex = 0

                m_boolFinishLoadTable = False
                If e.TabPageIndex < 0 Then Exit Sub
                If mySite.Node(indexOfControllerInSiteList) Is Nothing Then Exit Sub

                ' Closes the open setting form and any real-time chart before the house changes.
                If Not set_form Is Nothing Then If Not set_form.IsDisposed Then set_form.Close()
                If Not TableObj Is Nothing Then If Not TableObj.ChartObj Is Nothing Then If TableObj.ChartObj.RealTimeData Then TableObj.ChartObj.CloseChart()

                If m_boolValueHasChanged Then
                    m_boolValueHasChanged = False
                    HouseDialogResult = MessageBox.Show(Language("COMMON_Question8"), My.Application.Info.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If HouseDialogResult = Windows.Forms.DialogResult.Yes Then
                        If Not mySite.m_objHouseInFocus Is Nothing Then
                            mySite.m_objHouseInFocus.Value.TransmitAll()
                            m_intPreviousTab = mySite.m_objHouseInFocus.Value.ControlNumber
                            m_intChangedTab = e.TabPageIndex
                            Exit Sub
                        End If

                    End If
                End If

                Try
                    ' Clears the old house's column selection; any error, such as a column index
                    ' out of range, is ignored.
                    grdMainShow.Columns(mySite.m_objHouseInFocus.Value.ColumnIndexInMainScreenGrid).Selected = False
                Catch ex As Exception
                End Try


                ' From here the switch is done: new focus, menu buttons, tab title, table tree and
                ' menu are rebuilt, and the change flag is cleared.
                mySite.SetCurrentControllerInSettingMode(indexOfControllerInSiteList)
                EnableDisableMainScreenMenuButton()

                Me.TabMainScreen.TabPages(0).Text = GetNameOfControllerTypeForDisplayInTheTabMain(mySite.m_objHouseInFocus.Value)
                Setting_Controller_Tab_Level = Nothing
                m_strSelectedTableKey = ""
                TreeViewClass.TablesState.Reset()
                TreeViewClass.TablesState.Populate(mySite, , ,)
                BuildMenuForSelectedController()
                m_boolValueHasChanged = False
                Utilities.WriteLoggerFile("mfrmMain", "HousesSettingTablesTabs.Selected", 0, 0, "Hide Panels", 0, True, False, "", False, False)
                ClearSettingTablesTabPage()
                ' The new house shows no table, so no Set, until one is read (StartReadTableProcess).
                btnSet.Enabled = False

                m_objDataOfSelectedContoller = mySite.m_objHouseInFocus.Value.ControllerInfo
                ' When the new controller's nodes match the abandoned one's and the same menu and
                ' table key exist on it, the same table is requested again with a fresh
                ' event-request list.
                If Not mySite.m_objHouseInFocus Is Nothing And Not TableObj Is Nothing And m_objDataOfSelectedContoller.IsEqual(m_objDataOfAbandonedContoller, ControllerInfoCheckLevel.Nodes) Then

                    If mySite.m_objHouseInFocus.Value.MenuItemKeyExist(m_strLastMainMenuSelectedKey, m_strSelectedTableKey) Then
                        m_objListSettingTablesGridEventRequest.Clear()
                        mySite.SettingModeRequest(m_strLastMainMenuSelectedKey, m_strSelectedTableKey, m_strSelectedTableName, m_objListSettingTablesGridEventRequest)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only after the deferred path in HousesSettingTablesTabs_Selected set m_intChangedTab.
    ''' It repeats that switch, using the same Tag rule for the controller index, then resets the
    ''' field to -1 so a second call does nothing.
    ''' </summary>
    Public Sub ChangeTabAfterTransmit()
        If m_intChangedTab >= 0 Then


            grdMainShow.Columns(mySite.m_objHouseInFocus.Value.ColumnIndexInMainScreenGrid).Selected = False
            Dim tabTag As Object = HousesSettingTablesTabs.TabPages(m_intChangedTab).Tag
            mySite.SetCurrentControllerInSettingMode(If(IsNothing(tabTag), m_intChangedTab + 1, CInt(Val(tabTag))))

            m_objDataOfSelectedContoller = mySite.m_objHouseInFocus.Value.ControllerInfo
            BuildMenuForSelectedController()
            m_boolValueHasChanged = False
            Utilities.WriteLoggerFile("mfrmMain", "HousesSettingTablesTabs.Selected", 0, 0, "Hide Panels", 0, True, False, "", False, False)
            ClearSettingTablesTabPage()
            btnSet.Enabled = False
            m_intChangedTab = -1

            If Not mySite.m_objHouseInFocus Is Nothing AndAlso Not TableObj Is Nothing AndAlso m_objDataOfSelectedContoller.IsEqual(m_objDataOfAbandonedContoller, ControllerInfoCheckLevel.Nodes) Then

                m_objListSettingTablesGridEventRequest.Clear()
                mySite.SettingModeRequest(m_strLastMainMenuSelectedKey, m_strSelectedTableKey, m_strSelectedTableName, m_objListSettingTablesGridEventRequest)

            End If
            ' Raises the relay test form of the controller that is now in focus.
            mySite.m_objHouseInFocus.Value.BringRelayTestFormToFront()

        End If
    End Sub

    ''' <summary>
    ''' A red brush marks an alert: the panel is filled orange-red and the text is drawn in white.
    ''' Because the brush is turned white here, the next draw shows the plain white-bordered look
    ''' unless the brush is set red again.
    ''' </summary>
    Private Sub StatusBar1_DrawItem(sender As Object, sbdevent As System.Windows.Forms.StatusBarDrawItemEventArgs) Handles StatusBar1.DrawItem
        Dim sb As StatusBar
        sb = CType(sender, StatusBar)

        Dim r As New RectangleF(sbdevent.Bounds.X, sbdevent.Bounds.Y, sbdevent.Bounds.Width, sbdevent.Bounds.Height)
        Dim g As Graphics = sbdevent.Graphics
        Dim P As Pen
        If _FontBrush.Color = Color.Red Then


            P = New Pen(Color.OrangeRed)


            _FontBrush.Color = Color.White
            g.DrawRectangle(P, sbdevent.Bounds)
            g.FillRectangle(Brushes.OrangeRed, r)
        Else
            P = New Pen(Color.White)
            g.DrawRectangle(P, sbdevent.Bounds)

        End If
        g.DrawString(StatusBarPanel1.Text, sb.Font, _FontBrush, r)
        P.Dispose()

    End Sub

    ''' <summary>
    ''' The menu from the previous click is detached, unhooked and disposed each time, so menus
    ''' don't pile up. A restore menu is built only for a right-click on the hidden-columns panel
    ''' while the hidden count is above zero; any other click leaves no menu.
    ''' </summary>
    Private Sub StatusBar1_PanelClick(sender As Object, e As StatusBarPanelClickEventArgs) Handles StatusBar1.PanelClick
        Dim oldMenu As ContextMenuStrip = StatusBar1.ContextMenuStrip
        If oldMenu IsNot Nothing Then
            StatusBar1.ContextMenuStrip = Nothing
            RemoveHandler oldMenu.ItemClicked, AddressOf ContextMenuStatusBar
            oldMenu.Dispose()
        End If
        If e.StatusBarPanel.Name = "StatusBarHiddenCols" And e.Button = MouseButtons.Right Then
            If config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) = 0 Then
                StatusBar1.ContextMenuStrip = Nothing
                Exit Sub
            End If

            Dim statusBarContextMenu As New ContextMenuStrip
            statusBarContextMenu.Font = New System.Drawing.Font("Arial Unicode MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            statusBarContextMenu.Items.Add(Language("COMMON_Restore_Cols"))
            statusBarContextMenu.Items.Item(0).Name = "Restore"
            statusBarContextMenu.Items.Add(Language("COMMON_Restore_All_Cols"))
            statusBarContextMenu.Items.Item(1).Name = "RestoreAll"
            StatusBar1.ContextMenuStrip = statusBarContextMenu
            AddHandler statusBarContextMenu.ItemClicked, AddressOf ContextMenuStatusBar
        Else
            StatusBar1.ContextMenuStrip = Nothing
        End If
    End Sub


    ''' <summary>
    ''' RestoreAll shows grid columns 1 through the last controller's column, tells mySite about
    ''' each one, and resets the hidden count and panel text. Restore opens frmHiddenCols without
    ''' waiting for it.
    ''' </summary>
    Private Sub ContextMenuStatusBar(sender As Object, e As ToolStripItemClickedEventArgs)
        Dim frmMain As frmHiddenCols
        If e.ClickedItem.Name = "RestoreAll" Then


            For i = 1 To mySite.controllers_list.Last.Value.ColumnIndexInMainScreenGrid

                grdMainShow.Columns(i).Visible = True
                mySite.ShowController(i)

            Next
            config_set.main_screen_set.hidden_columns(config_set.comm_set.conn_type) = 0
            StatusBarHiddenCols.Text = ""

        ElseIf e.ClickedItem.Name = "Restore" Then
            frmMain = New frmHiddenCols
            frmMain.Show()

        End If

    End Sub
    ''' <summary>
    ''' Moves the grid onto the newly selected page, stops timers and threads, and clears the focus
    ''' house before rebuilding the grid. It then resets header colors, texts and the font, and sets
    ''' CustomizeMainScreen on every controller.
    ''' </summary>
    Private Sub TabMainScreen_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabMainScreen.SelectedIndexChanged

        If TabMainScreen.SelectedIndex < 0 Then Exit Sub

        grdMainShow.Parent = TabMainScreen.TabPages(TabMainScreen.SelectedIndex)
        mySite.StopAllTimers(False)
        mySite.ThreadsStop()

        mySite.ClearMainScreen()

        mySite.m_objHouseInFocus = Nothing


        EnableDisableTools(True)
        SetGrid()

        Try
            For i = 1 To grdMainShow.Columns.Count - 1
                grdMainShow.Columns(i).HeaderCell.Style.ForeColor = Color.LightSteelBlue
            Next

            mySite.SetMainScreenColsHeadersTextAndVisible()
            grdMainShow.Font = New Font(config_set.font_set.Main_Screen_FontName(config_set.comm_set.conn_type), config_set.font_set.Main_Screen_FontSize(config_set.comm_set.conn_type), config_set.font_set.Main_Screen_FontStyle(config_set.comm_set.conn_type))
            Dim Node As LinkedListNode(Of cController) = mySite.controllers_list.First
            While Not Node Is Nothing
                Node.Value.CustomizeMainScreen = True
                Node = Node.Next
            End While

        Catch ex As Exception
            Utilities.WriteErrorToFile("frmMainScreen", "TabMainScreen_SelectedIndexChanged", 0, 0, ex.ToString, 0, False, "", False)
        End Try

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the search message and pumps the message loop 20 times so it can paint before it is
    ''' hidden again.
    ''' </summary>
    Private Sub btnCommunicator_Click(sender As Object, e As EventArgs) Handles btnCommunicator.Click
        Dim WantedLanguage As String = "COMMON_Communicator_Exist_Msg"
        Dim Company As String = ""
        If My.Application.Info.ProductName = "FarmNet" Then Company = "Jalbera"
        mySite.UpdateUserMessage(Language("COMMON_MSG_SearchCommunicator"), 0, True, True, True)

        For i As Byte = 1 To 20
            My.Application.DoEvents()
        Next
        mySite.HideUserMessage()

    End Sub

    ''' <summary>
    ''' Opens frmPassword through OpenForm with True and reads back what was typed. It returns True
    ''' on a match and False on empty input or Nothing; any other input shows "Incorrect Password!"
    ''' and returns False.
    ''' </summary>
    Private Function GetTechnicianPwd() As Boolean

        Dim strPwd As String


        OpenForm(m_frmForm, New frmPassword(), True)

        strPwd = DirectCast(m_frmForm, frmPassword).strPassword

        If strPwd = My.Application.Info.ProductName.ToLower() & "1969" Then
            Return True

        ElseIf strPwd = "" Or IsNothing(strPwd) Then
            Return False
        Else
            MsgBox("Incorrect Password!")
            Return False
        End If

    End Function

    ''' <summary>
    ''' Opens the preferences form centered and without waiting for it; a new form is made on each
    ''' call.
    ''' </summary>
    Private Sub ShowPreferences()
        Dim Settings_Form As New frmNewPreferences
        Settings_Form.MaximizeBox = False
        Settings_Form.StartPosition = FormStartPosition.CenterScreen
        Settings_Form.Show()
    End Sub

    ''' <summary>
    ''' Both grid events go through CheckForRequestForGridEvent, tagged with their event kind.
    ''' </summary>
    Private Sub doggrid2_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles doggrid2.CellEndEdit
        CheckForRequestForGridEvent(DataGridViewEvents.CELL_END_EDIT, e)
    End Sub

    ''' <summary>
    ''' Handling this event stops the grid's default error dialog; the cell position is logged
    ''' instead.
    ''' </summary>
    Private Sub doggrid2_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles doggrid2.DataError
        Utilities.WriteErrorToFile("mfrmMain", "doggrid2_DataError", 0, 0, "e.ColumnIndex=" & e.ColumnIndex & vbTab & "e.RowIndex=" & e.RowIndex & vbTab & e.ToString, 0, False, "", False)
    End Sub

    Private Sub doggrid2_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles doggrid2.CellClick
        CheckForRequestForGridEvent(DataGridViewEvents.CELL_PRESSED, e)
    End Sub

    ''' <summary>
    ''' When True, ClearSettingTablesTabPage returns at once and leaves the setting screen as it is.
    ''' </summary>
    Public Property IgnoreClearingSetting As Boolean

    ''' <summary>
    ''' Hides the setting panels and empties dogGrid of columns and child controls. It replaces
    ''' dt_tables and dt2_table with new empty tables and removes the PanelLevels panel if present.
    ''' </summary>
    Public Sub ClearSettingTablesTabPage()
        If IgnoreClearingSetting Then Exit Sub
        MainScreenPanel.Visible = False
        Panel4.Visible = False
        doggrid2.Visible = False
        lblUpperInfo.Visible = False
        Panel3.Visible = False
        pnlVentsInfo.Visible = False
        cmdSend.Visible = False
        dogGrid.Hide()
        lblSettingGridHeader.Hide()
        dogGrid.ResumeLayout()
        dogGrid.Columns.Clear()
        dogGrid.Controls.Clear()
        dt_tables = Nothing
        dt_tables = New DataTable
        dt2_table = Nothing
        dt2_table = New DataTable
        dogGrid.ReadOnly = False
        Dim PanelLevels As Panel = CType(SettingTablesScreenPanel.Controls("PanelLevels"), Panel)
        If PanelLevels IsNot Nothing Then SettingTablesScreenPanel.Controls.Remove(PanelLevels)
    End Sub

    ''' <summary>
    ''' dogFormat1 is initialized on the same table that is bound to dogGrid. The grid ends hidden
    ''' until ShowControllerTableInGrid.
    ''' </summary>
    Public Sub PrepareForShowControllerTableData(ControllerTableData As DataTable)
        dogGrid.AllowUserToAddRows = False
        dogGrid.Refresh()
        dogFormat1.Reset()
        dt_tables = ControllerTableData
        dogFormat1.Initialize(dt_tables)
        ' A table loads from here: the values its layout writes into the grid are no edits.
        m_boolFinishLoadTable = False
        dogGrid.Show()
        dogGrid.DataSource = dt_tables
        dogGrid.Visible = False
        dogGrid.MultiSelect = False
    End Sub

    ''' <summary>
    ''' Needs TableObj set, since it reads EnableSendTo from it.
    ''' </summary>
    Public Sub ShowControllerTableInGrid()
        btnSendTo.Enabled = TableObj.EnableSendTo
        ' Set False when a table starts loading (PrepareForShowControllerTableData) and True here once it is shown.
        m_boolFinishLoadTable = True
        btnPrint.Enabled = True
        dogGrid.Visible = True
        dogGrid.BringToFront()
        cmdSend.BringToFront()
    End Sub
End Class
