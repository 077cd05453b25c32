' Runs the lower (down) grid shown under the main table grid, the editing and calendar behaviour
' of the main grid `dogGrid`, and the handlers of the menus, toolbar and tray icon. Cell events on
' `dogGrid` go to `CheckForRequestForGridEvent`. It runs the requests that the current table
' registered in `m_objListSettingTablesGridEventRequest`: callbacks, the calendar popup, or
' writing values into cells. Edits made after `m_boolFinishLoadTable` is set mark
' `m_boolValueHasChanged` and enable `cmdSend`, whose click transmits the changes of
' `mySite.m_objHouseInFocus`. `btnSetting` moves from the main screen to the table screen and
' `btnMainClick` moves back. Both stop the site's threads and timers before they change the system
' state. `m_frmForm` is the single slot shared by several child forms.
Imports System.IO
Imports System.Threading
Imports System.Data.OleDb
Imports System.ComponentModel
Imports System.Globalization
Imports DalnoMex

Partial Friend Class mfrmMain
    Inherits System.Windows.Forms.Form

#Region "Class Level Variables"

#End Region

    ''' <summary>
    ''' Gives the down grid the main grid's row height, width, font and header height, and colours
    ''' taken from the colour set of the current connection type. It then places the down grid
    ''' directly below the main grid. It reads the down grid's own row and column counts, so it must
    ''' run after the data is bound.
    ''' </summary>
    Private Sub ReConfigDownGrid(ByVal DownGridProperties As DalnoMex.GridProperties)

        Dim objGridDesiner As New clsGridDesiner
        objGridDesiner.ConfigureGrid(Me.doggrid2, dogGrid.Rows(0).Height, dogGrid.Width, Me.doggrid2.Rows.Count, Nothing, Me.doggrid2.Columns.Count, dogGrid.Font, "", Nothing, modGlobals.config_set.AppColorsSettings.ColCaptionBackColor(modGlobals.config_set.comm_set.conn_type), modGlobals.config_set.AppColorsSettings.ColCaptionForeColor(modGlobals.config_set.comm_set.conn_type), modGlobals.config_set.AppColorsSettings.ColCaptionBackColor(modGlobals.config_set.comm_set.conn_type), modGlobals.config_set.AppColorsSettings.OddRowsBackColor(modGlobals.config_set.comm_set.conn_type), modGlobals.config_set.AppColorsSettings.OddRowsForeColor(modGlobals.config_set.comm_set.conn_type), modGlobals.config_set.AppColorsSettings.EvenRowsBackColor(modGlobals.config_set.comm_set.conn_type), modGlobals.config_set.AppColorsSettings.EvenRowsForeColor(modGlobals.config_set.comm_set.conn_type), DownGridProperties.ShowColumnsHeaders, False, False, False, True, Me.dogGrid.ColumnHeadersHeight, -1)
        ' Cell-level settings from the request's GridProperties are applied after the whole-grid
        ' setup.
        objGridDesiner.ConfigureGridCell(Me.doggrid2, DownGridProperties)
        ' Same left edge as the main grid, and its top at the main grid's bottom, so the two grids
        ' stack with no gap.
        Me.doggrid2.Left = dogGrid.Left
        Me.doggrid2.Top = dogGrid.Bottom


    End Sub

    ''' <summary>
    ''' Safe to call from any thread. Off the UI thread it re-enters itself through Invoke, which
    ''' waits until the grid update has finished, so the open Set window (set_form) is shown only
    ''' afterwards, on the UI thread, and only when SetTableObj is set.
    ''' </summary>
    Public Sub UpdateDownGrid(ByVal DownGridProperties As DalnoMex.GridProperties)

        If Me.doggrid2.InvokeRequired = True Then
            Me.doggrid2.Invoke(New UpdateDownGridDelegate(AddressOf UpdateDownGrid), New Object() {DownGridProperties})

            If Not SetTableObj Is Nothing Then Me.Invoke(New MethodInvoker(AddressOf set_form.Show))

        Else
            Try
                Dim Visibility As Boolean
                Dim Height As Integer

                ' Visibility starts as "was hidden before this update" and Height as the old
                ' height. Together they decide at the end whether the send button must be moved.
                Visibility = Not Me.doggrid2.Visible
                Height = Me.doggrid2.Height
                ' No data hides the down grid and returns at once, without moving the send button.
                If DownGridProperties.Data Is Nothing Then
                    Me.doggrid2.Visible = False
                    Exit Sub
                End If

                ' The binding is dropped first, because a bound DataGridView refuses a direct
                ' Rows.Clear. Columns are cleared too, so the columns built for the previous table
                ' do not stay.
                Me.doggrid2.DataSource = Nothing
                Me.doggrid2.Columns.Clear()
                Me.doggrid2.Rows.Clear()
                ' The grid is bound to Data.Copy(), while dt2_table keeps Data itself.
                Me.doggrid2.DataSource = DownGridProperties.Data.Copy()

                Me.doggrid2.Show()
                Me.doggrid2.Hide()
                dt2_table = DownGridProperties.Data

                Me.doggrid2.Visible = True
                Me.doggrid2.Show()
                Me.doggrid2.BringToFront()

                ' Runs after binding because ReConfigDownGrid passes the grid's current row and
                ' column counts to the designer.
                ReConfigDownGrid(DownGridProperties)

                ' The send button moves if the grid was hidden before or its height changed. For
                ' example, a grid already visible at 100 pixels that comes back at 120 moves it;
                ' one still at 100 does not.
                Visibility = Visibility Or Not (Height = Me.doggrid2.Height)
                If Visibility Then
                    ReLocateTheSendBtn()
                End If
                ' Focus goes back to the main grid, so keyboard editing continues there rather
                ' than in the down grid.
                dogGrid.Focus()
            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Measures with the label's Graphics. CInt rounds half to even, so 42.5 gives 42 and 43.5
    ''' gives 44. Returns 0 if measuring fails. The Graphics is disposed here, on the UI thread: left
    ''' to the finalizer thread, Mono frees its X11 drawing there while this thread draws.
    ''' </summary>
    Public Function GetStringLengthInPixel(ByVal TheString As String, ByVal TheStringFont As Font) As Integer

        Using theGraphics As Graphics = lblSettingGridHeader.CreateGraphics()
            Try
                ' m_objSize is a form field, so after the call it still holds the last measured
                ' size.
                m_objSize = theGraphics.MeasureString(TheString, TheStringFont)
                GetStringLengthInPixel = CInt(m_objSize.Width)
            Catch ex As Exception
                GetStringLengthInPixel = 0
            End Try
        End Using

    End Function

    Private Sub dogGrid_CellClick(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dogGrid.CellClick

        ' A click is passed on as a CellClick request. Only entries registered for that event
        ' react to it.
        Call CheckForRequestForGridEvent(DataGridViewEvents.CellClick, e)

    End Sub

    Private Sub dogGrid_CellEndEdit(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dogGrid.CellEndEdit

        Dim objGridDesiner As datagridDisplay

        ' A new display helper is built for each finished edit, over the main grid, the header
        ' label and dogFormat1.
        objGridDesiner = New datagridDisplay(Me.dogGrid, Me.lblSettingGridHeader, dogFormat1)

        Try
            Dim strOldValue As String, strNewValue As String

            ' A cell whose Value is Nothing makes ToString throw. The Catch then ends the handler
            ' with no colour or format change.
            strOldValue = Me.dogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()
            ' CheckValAll may rewrite the cell, so the value is read again afterwards to see what
            ' the check did to it.
            mySite.m_objHouseInFocus.Value.CheckValAll(e.RowIndex, e.ColumnIndex)
            strNewValue = Me.dogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString()

            ' After Edit Time Cell, Show it as Time 
            If strNewValue.Contains(":") And Not strOldValue.Contains(":") Then
                ' A time the check reformatted with a colon is compared without it. For example,
                ' old "5" and new "00:05" become "0005", and the first 4-1=3 characters are cut,
                ' leaving "5". That equals the old value, so the colour is not touched. Old "1230"
                ' and new "12:30" also compare equal as "1230".
                If strOldValue.Length < 3 Then
                    strNewValue = strNewValue.Replace(":", "")
                    strNewValue = strNewValue.Remove(0, strNewValue.Length - strOldValue.Length)
                Else
                    strNewValue = strNewValue.Replace(":", "")
                End If
            End If

            ' Only when the check really changed the value does the cell's fore colour become
            ' black.
            If String.Compare(strOldValue, strNewValue) <> 0 Then
                Me.dogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.Black
            End If

            If Not Me.dogGrid.DataSource Is Nothing Then

                ' The helper takes the table caption font of the current connection type before
                ' the row is formatted.
                objGridDesiner.Initialize(config_set.font_set.TableCaption_FontName(config_set.comm_set.conn_type), config_set.font_set.TableCaption_FontSize(config_set.comm_set.conn_type), config_set.font_set.TableCaption_FontStyle(config_set.comm_set.conn_type))

                Dim CellColumns As Integer
                ' Each cell of the edited row gets its own current format written back through
                ' set_CellFormat.
                For CellColumns = 0 To objGridDesiner.TheDataGrid.Columns.Count - 1
                    objGridDesiner.set_CellFormat(e.RowIndex, CellColumns, objGridDesiner.get_CellFormat(e.RowIndex, CellColumns))
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub dogGrid_CellEnter(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dogGrid.CellEnter
        Try

            ' Every cell entry hides the calendar first. Only a ShowCalendar request matching the
            ' new cell's column shows it again.
            Me.MonthCalendar1.Visible = False

            ' 2 Checks
            ' 1.   Is this method (Cell Enter) Can Change the data that upper level send to show
            ' 2.   Is there Data to change or just ask for show format
            ' Only About Calendar !!!
            Call CheckForRequestForGridEvent(DataGridViewEvents.CellEnter, e)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub dogGrid_CellBeginEdit(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dogGrid.CellBeginEdit

        ' The grid raises begin-edit for real cells only after a table finished loading. Header
        ' cells (index -1) and edits while loading leave the send button as it is.
        If e.RowIndex > -1 And e.ColumnIndex > -1 And m_boolFinishLoadTable Then cmdSend.UseVisualStyleBackColor = True

    End Sub

    Private Sub dogGrid_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dogGrid.CellValueChanged

        ' Changes made while a table loads (m_boolFinishLoadTable still False) are not counted as
        ' user edits.
        If e.RowIndex > -1 And e.ColumnIndex > -1 And m_boolFinishLoadTable Then
            cmdSend.Enabled = True
            cmdSend.UseVisualStyleBackColor = True
            m_boolValueHasChanged = True

            ' A value that reads as a date in a cell other than a plain text cell, such as a combo
            ' cell, is validated at once, because such a cell gives no end-edit of its own to run
            ' CheckValAll.
            If IsDate(dogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value) = True And dogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).GetType.Name <> "DataGridViewTextBoxCell" Then

                mySite.m_objHouseInFocus.Value.CheckValAll(e.RowIndex, e.ColumnIndex)
            End If
            ' Changed cells are shown in red until a later end-edit or reload changes their
            ' colour.
            dogGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Style.ForeColor = System.Drawing.Color.Red

        End If

    End Sub

    Private Sub dogGrid_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dogGrid.MouseClick
        Try

            ' Mouse coordinates are relative to the grid, so the grid's Left and Top are added.
            ' When a request later shows the calendar, it opens at the clicked point.
            MonthCalendar1.Left = dogGrid.Left + e.X
            MonthCalendar1.Top = dogGrid.Top + e.Y

        Catch ex As Exception

        End Try
    End Sub

    Private Sub dogGrid_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles dogGrid.Scroll
        Try
            ' The calendar is hidden on scroll because it is placed by position and would no
            ' longer sit over its cell.
            MonthCalendar1.Visible = False
        Catch ex As Exception
            If e.NewValue > e.OldValue Then
                dogGrid.Rows(dogGrid.Rows.Count - 1).Cells(0).Selected = True
            Else
                dogGrid.Rows(0).Cells(0).Selected = True
            End If
        End Try

    End Sub

    Private Sub dogGrid_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dogGrid.SelectionChanged
        Try
            Dim TheGrid As DataGridView

            TheGrid = dogGrid

            Dim TheOption As ComboBox
            TheOption = ComboBox2

        Catch ex As Exception

        End Try
    End Sub


    Private Sub CheckForRequestForGridEvent(ByVal GridEvent As DataGridViewEvents, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim GridPropertiesWithData As GridProperties
        Dim GridProPer As GridProperties

        ' With no requests registered for the current table, no grid event does anything.
        If m_objListSettingTablesGridEventRequest.Count = 0 Then Exit Sub

        GridPropertiesWithData = New GridProperties
        GridProPer = New GridProperties
        GridPropertiesWithData.EditedCellColumn = e.ColumnIndex
        GridPropertiesWithData.EditedCellRow = e.RowIndex

        ' Requests are handled only while the main grid is shown. On the main screen, btnMainClick
        ' has hidden it.
        If Not dogGrid.Visible Then
            Exit Sub
        End If

        ' When the down grid is shown, its bound data goes with the request along with the edited
        ' cell's row and column.
        If doggrid2.Visible = True Then
            GridPropertiesWithData.Data = doggrid2.DataSource
        End If

        For intIndex As Integer = 0 To m_objListSettingTablesGridEventRequest.Count - 1
            ' Every entry registered for this event is processed, in list order, so one event can
            ' trigger several entries.
            If GridEvent = m_objListSettingTablesGridEventRequest(intIndex).GridEvent Then

                If Not m_objListSettingTablesGridEventRequest(intIndex).EventHandler Is Nothing Then

                    ' The registered callback runs before the upper-level action of the same
                    ' entry.
                    m_objListSettingTablesGridEventRequest(intIndex).EventHandler.Invoke(GridPropertiesWithData)
                End If


                If m_objListSettingTablesGridEventRequest(intIndex).PerformActionInUpperLevel Then
                    ' if too much items in list and too much if else so change to "select case"

                    Select Case m_objListSettingTablesGridEventRequest(intIndex).ActionToPerform
                        Case ActionToPerformInUpperLevel.ShowCalendar
                            Call ShowCalendar(e, m_objListSettingTablesGridEventRequest(intIndex))

                        ' An entry with no ActionRows ends the whole method, so entries after it
                        ' in the list are skipped for this event.
                        Case ActionToPerformInUpperLevel.UpdateGridWithData
                            ' do not update data if no actionRows defined
                            If m_objListSettingTablesGridEventRequest(intIndex).ActionRows Is Nothing Then Exit Sub
                            Dim ActionRowselement As Integer
                            Dim ActionColumnselement As Integer
                            If m_objListSettingTablesGridEventRequest(intIndex).ActionRows.Count > 0 Then


                                ' ActionRows, ActionColumns and ActionData are read by the same
                                ' index. For example, rows {2,3}, columns {1,1} and data {"a","b"}
                                ' set cell (2,1) to "a" and cell (3,1) to "b".
                                For row As Integer = 0 To m_objListSettingTablesGridEventRequest(intIndex).ActionRows.Count - 1
                                    ActionRowselement = m_objListSettingTablesGridEventRequest(intIndex).ActionRows(row)
                                    ActionColumnselement = m_objListSettingTablesGridEventRequest(intIndex).ActionColumns(row)


                                    ' Image cells take the image of the cell object from ActionData,
                                    ' which must be a DataGridViewCell. Other cells only get their
                                    ' Value set.
                                    If TypeOf (dogGrid.Rows(ActionRowselement).Cells(ActionColumnselement)) Is DataGridViewImageCell Then
                                        ' The new cell's image goes into the cell in place: Mono's cell collection inserts a
                                        ' cell set by its index, which moved the row's later cells one column on.
                                        dogGrid.Rows(ActionRowselement).Cells(ActionColumnselement).Value = CType(m_objListSettingTablesGridEventRequest(intIndex).ActionData(row), DataGridViewCell).Value
                                    Else
                                        ' Any cell other than an image cell takes the ActionData
                                        ' item itself as its value.
                                        dogGrid.Rows(ActionRowselement).Cells(ActionColumnselement).Value = m_objListSettingTablesGridEventRequest(intIndex).ActionData(row)

                                    End If

                                Next

                            End If
                    End Select


                End If

            End If
        Next

    End Sub


    Private Sub ShowCalendar(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs, ByVal GridEventRequestedActionDetails As TableGridEventsHandlerDefinition)
        ' Only the first selected cell is checked, against the first action column of the request.
        If dogGrid.SelectedCells.Count > 0 Then
            ' In the requested column the calendar is shown; in any other column it is hidden.
            ' With no selected cell, its visibility is left as it was.
            If dogGrid.SelectedCells(0).ColumnIndex = GridEventRequestedActionDetails.ActionColumns(0) Then

                MonthCalendar1.Visible = True
                MonthCalendar1.BringToFront()
                Try
                    ' Both ends get the cell's date, so one day is selected. A value that does not
                    ' convert leaves the previous selection.
                    MonthCalendar1.SelectionEnd = Convert.ToDateTime(dogGrid.SelectedCells(0).Value)
                    MonthCalendar1.SelectionStart = Convert.ToDateTime(dogGrid.SelectedCells(0).Value)
                Catch ex As Exception

                End Try
                MonthCalendar1.Refresh()
            Else
                MonthCalendar1.Visible = False
            End If
        End If

    End Sub

    Private Sub MonthCalendar1_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateChanged
        Try

            ' Writes only while the calendar is shown. The selection set by ShowCalendar after it
            ' made the calendar visible also passes here, which rewrites the cell's date in
            ' TableObj.DateFormat. TableObj.DateFormat is used as a composite format with the date
            ' as its only argument.
            If MonthCalendar1.Visible Then
                dogGrid.SelectedCells(0).Value = String.Format(TableObj.DateFormat, MonthCalendar1.SelectionEnd.Date)
                MonthCalendar1.Refresh()
                cmdSend.Enabled = True
            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub MonthCalendar1_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        Try
            ' Picking a date closes the calendar and writes that date to the selected cell. The
            ' cell change itself goes through CellValueChanged.
            MonthCalendar1.Visible = False
            dogGrid.SelectedCells(0).Value = String.Format(TableObj.DateFormat, MonthCalendar1.SelectionEnd.Date)
            MonthCalendar1.Refresh()
            cmdSend.Enabled = True

        Catch ex As Exception
        End Try

    End Sub

    Private Sub MonthCalendar1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MonthCalendar1.LostFocus
        Try
            ' Leaving the calendar also writes its current SelectionEnd into the selected cell,
            ' even when no new date was picked.
            MonthCalendar1.Visible = False
            dogGrid.SelectedCells(0).Value = String.Format(TableObj.DateFormat, MonthCalendar1.SelectionEnd.Date)
            MonthCalendar1.Refresh()
            cmdSend.Enabled = True

        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSend.Click
        ' Sends the pending changes of the house in focus, then clears the changed flag and
        ' returns focus to the grid for further edits.
        mySite.m_objHouseInFocus.Value.TransmitAll()
        m_boolValueHasChanged = False
        dogGrid.Select()

    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click, ExitToolStripMenuItem1.Click, btnExit.Click

        ' The exit is logged with "menu" as its source before the application closes. The same
        ' handler serves both exit menu items and the exit button.
        DalnoMex.Utilities.LogApplicationExit("menu")
        Application.Exit()

    End Sub

    Private Sub LanguageToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanguageToolStripMenuItem.Click
        ' The language form goes through OpenForm in the shared m_frmForm slot.
        OpenForm(Me.m_frmForm, New frmLanguage, False)

    End Sub

    Private Sub ColorToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorToolStripMenuItem.Click
        Dim frmFontForm As New frmFont
        frmFontForm.Show()

    End Sub

    Private Sub NetworkSetupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetworkSetupToolStripMenuItem.Click

        ' The network setup screen is reached like the internet and modem buttons: the user
        ' message is hidden, then the busy cursor is set before the communication form opens.
        Utilities.WriteLoggerFile("mfrmMain", "NetworkSetupToolStripMenuItem_Click", 0, 0, "NetWork Setup screen ware selected!!!")

        mySite.HideUserMessage()
        Me.Cursor = Utilities.SetBusyCursor
        OpenCommunicationForm(ConnectionFormsType.NetworkSetup)

    End Sub

    Private Sub CustomizeMainScreenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CustomizeMainScreenToolStripMenuItem.Click
        OpenForm(Me.m_frmForm, New frmScreenSetup, True)

    End Sub

    Private Sub SirenActivationToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SirenActivationToolStripMenuItem.Click
        ' A toggle: switching off also stops any sound now playing. The resulting state is stored
        ' in the global settings as ActiveSiren.
        If SirenActivationToolStripMenuItem.Checked Then
            SirenActivationToolStripMenuItem.Checked = False
            My.Computer.Audio.Stop()
        Else
            SirenActivationToolStripMenuItem.Checked = True
        End If
        config_set.global_set.ActiveSiren = SirenActivationToolStripMenuItem.Checked

    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim frmAbout As New frmAbout
        frmAbout.Show()

    End Sub
    Private Sub Manual_2_23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Manual_2_23.Click
        Try

            ' Each manual item first asks Utilities whether that controller's manual exists. When
            ' it does not, nothing opens. Process.Start on the file path opens the PDF with its
            ' associated program, and a failure is shown with the application title.
            If Utilities.check_if_controller_manual_file_exist(DalnoMex.ControllerType.c223) = False Then Exit Sub
            Process.Start(ManualsFolder & "2.23 Manual.pdf")


        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, My.Application.Info.Title)

        End Try

    End Sub

    Private Sub Manual_2_83_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Manual_2_83.Click
        Try
            If Utilities.check_if_controller_manual_file_exist(DalnoMex.ControllerType.c283) = False Then Exit Sub
            Process.Start(ManualsFolder & "2.83 Manual.pdf")
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, My.Application.Info.Title)
        End Try


    End Sub
    Private Sub Manual_AC_Broiler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Manual_AC_Broiler.Click
        Try
            If Utilities.check_if_controller_manual_file_exist(DalnoMex.ControllerType.ac2000_broiler) = False Then Exit Sub
            Process.Start(ManualsFolder & "AC 2000 PLUS SE Broiler .pdf")
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, My.Application.Info.Title)
        End Try

    End Sub


    Private Sub RotemNet_New_Features_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VelvonoNet_New_Features.Click
        Try
            If IO.File.Exists(DalnoMex.ManualsFolder & My.Application.Info.ProductName & " new features.pdf") = False Then Exit Sub
            Process.Start(DalnoMex.ManualsFolder & My.Application.Info.ProductName & " new features.pdf")
        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, My.Application.Info.Title)
        End Try
    End Sub

    Private Sub CommunicationManualToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommunicationManualToolStripMenuItem.Click
        Try
            ' The manual is looked up in a subfolder named by the language index. For example,
            ' index 2 gives ManualsFolder & "2\" & product name & " Manual.pdf". A missing file
            ' does nothing.
            Dim file As String = DalnoMex.ManualsFolder & config_set.global_set.languageIndex.ToString & "\" & My.Application.Info.ProductName & " Manual.pdf"
            If IO.File.Exists(file) = False Then
                Exit Sub
            End If
            Process.Start(file)

        Catch ex As Exception
            MessageBox.Show(ex.Message.ToString, My.Application.Info.Title)

        End Try

    End Sub

    Private Sub FarmNameToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FarmNameToolStripMenuItem.Click
        Dim frmFarmName As New frmFarmName
        frmFarmName.Show()

    End Sub

    Private Sub AutoCollectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoCollectToolStripMenuItem.Click
        ' open Auto Collect

        If m_frmForm Is Nothing OrElse m_frmForm.IsDisposed Then

            ' m_frmForm holds at most one child form. A missing or disposed form is simply
            ' replaced.
            m_frmForm = New frmAutoCollect

        Else
            ' The open form is recognised by its type name. A form of another type is closed and
            ' replaced by the auto-collect form.
            If m_frmForm.GetType.Name <> "frmAutoCollect" Then
                m_frmForm.Close()
                m_frmForm = Nothing

                m_frmForm = New frmAutoCollect
            Else
                ' An auto-collect form already open is restored and kept on top rather than
                ' created again.
                m_frmForm.WindowState = FormWindowState.Normal
                m_frmForm.TopMost = True
            End If

        End If

        m_frmForm.Show()

    End Sub

    Private Sub CollectMainScreenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CollectMainScreenToolStripMenuItem.Click, CollectSiloEventsDataToolStripMenuItem.Click
        Dim frmCollectMain As New frmCollectMainScreen
        ' Both menu items share this form. The clicked item's text, matched case-sensitively on
        ' "Silo", decides whether silo events are collected.
        If CType(sender, ToolStripMenuItem).Text.Contains("Silo") Then
            frmCollectMain.CollectSiloEvents = True
        End If
        frmCollectMain.Show()

    End Sub

    Private Sub VisionSetupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisionSetupToolStripMenuItem.Click

        ' Vision setup is refused for the AC2000 controller family. For others, a new cVision is
        ' created each time, and the flow stops if Vision is not installed.
        If AC2000FamilyController() Then
            MessageBox.Show("In the current " & My.Application.Info.ProductName & " version, the ""Vision"" utility not supported!!", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            g_objVision = New cVision
            If g_objVision.CheckIfVisionInstalled() = False Then Exit Sub

            ' A farm name is needed for the current connection type. When it is empty, the user is
            ' told and the farm name dialog is shown modally.
            If StrComp(config_set.global_set(config_set.comm_set.conn_type), "", CompareMethod.Text) = 0 Then
                MessageBox.Show(Language("COMMON_Vision_Msg0"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                Dim frmFarmName As New frmFarmName
                frmFarmName.ShowDialog()

            End If
            ' Checked again after the dialog: still no farm name stops the setup, so VisionSetup
            ' is set only with a name saved.
            If StrComp(config_set.global_set(config_set.comm_set.conn_type), "", CompareMethod.Text) = 0 Then Exit Sub
            config_set.global_set.VisionSetup = True
            btnVision.Enabled = True
            g_objVision.SaveFarmNameAndControllers(config_set.global_set(config_set.comm_set.conn_type))

            g_objVision.CurrentControllNum = mySite.m_objHouseInFocus.Value.ControlNumber
            g_objVision.CurrentFarmName = config_set.global_set(config_set.comm_set.conn_type)
            g_objVision.OpenVisionSetup()
        End If

    End Sub

    Private Sub PreferencesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ShowPreferences()

    End Sub

    Private Sub FTPToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FTPToolStripMenuItem.Click, EMailToolStripMenuItem.Click
        Dim frmUploadSetup As New frmCollectTargetUploadSetup
        ' Tag is read late bound from sender. The FTP and e-mail items carry their upload method
        ' there.
        frmUploadSetup.UploaMethod = sender.tag
        frmUploadSetup.ShowDialog()

    End Sub

    Private Sub RegisterForWEBServicesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RegisterForWEBServicesToolStripMenuItem.Click
        Try
            ' Any failure while showing the registration form is reported with the web service
            ' availability message.
            ShowWEBServicesRegistrationForm()
        Catch ex As Exception
            MessageBox.Show(Language("COMMON_WEBServiceAvailableMsg"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub OpenConfigFileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenConfigFileToolStripMenuItem.Click
        ' The technician password guards this and the next two items. The config file opens in the
        ' program associated with XML.
        If GetTechnicianPwd() = True Then
            Process.Start(SettingFolder & "Config.xml")
        End If
    End Sub
    Private Sub OpenRotemNetFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenVelvonoNetFolderToolStripMenuItem.Click
        Dim si As New ProcessStartInfo
        If GetTechnicianPwd() = True Then
            ' With shell execute off, Explorer.EXE itself is started with the data folder as its
            ' argument.
            si.UseShellExecute = False
            si.FileName = "Explorer.EXE"
            si.Arguments = ApplicationDataFolder
            Process.Start(si)
        End If
    End Sub
    Private Sub SetBlockSizeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetBlockSizeToolStripMenuItem.Click
        If GetTechnicianPwd() = True Then
            OpenForm(Me.m_frmForm, New frmBlockSize, False)

        End If

    End Sub

    Private Sub ViewRotemNetLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewVelvonoNetLogToolStripMenuItem.Click
        ViewLog(My.Application.Info.ProductName)
    End Sub

    Private Sub ResetRotemNetLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetVelvonoNetLogToolStripMenuItem.Click
        RestartLog("RotenNet")
    End Sub
    Private Sub ViewTransporterLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewTransporterLogToolStripMenuItem.Click
        ViewLog("Transporter")
    End Sub
    Private Sub ResetTransporterLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetTransporterLogToolStripMenuItem.Click
        RestartLog("Transporter")
    End Sub
    Private Sub ViewRNPLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewRNPLogToolStripMenuItem.Click
        ViewLog("RNP_Logger")
    End Sub
    Private Sub ResetRNPLogToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetRNPLogToolStripMenuItem.Click
        RestartLog("RNP_Logger")
    End Sub
    Private Sub SendLogToVelvonoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendLogToVelvonoToolStripMenuItem.Click
        Dim frmLogMail As New frmVelvonoLogMail
        frmLogMail.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frmLogMail.Dispose()
    End Sub

    Private Sub btnMainScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMainScreen.Click
        ' The status bar shows the connected message in green before the screen switches back.
        mySite.UpdateStatusBar(Language("COMMON_SystemConnect"), Drawing.Color.Green, 1)
        btnMainClick()

    End Sub
    Private Sub btnMainClick()

        Utilities.WriteLoggerFile("mfrmMain", "btnMainScreen_Click", 0, 0, "Hide Panels")

        ' The setting tables tab page is cleared only when the table screen was shown.
        If m_boolOnMainScreen = False Then

            ClearSettingTablesTabPage()

        End If

        ' The current table is released: its handlers are removed, a real-time chart is closed,
        ' and the reference is dropped, so nothing from it reacts after the switch.
        If Not TableObj Is Nothing Then
            TableObj.Remove_Handler()

            If Not TableObj.ChartObj Is Nothing Then
                If TableObj.ChartObj.RealTimeData Then
                    TableObj.ChartObj.CloseChart()
                End If

            End If
            TableObj = Nothing
        End If

        m_boolOnMainScreen = True


        ShowSiloEventsLogToolStripMenuItem.Enabled = False
        Me.Cursor = Cursors.Default
        ' With this flag False, CellBeginEdit and CellValueChanged stop treating grid changes as
        ' user edits.
        m_boolFinishLoadTable = False

        ' Terminate Thread
        mySite.ThreadsStop()
        mySite.StopAllTimers(False) ' condition new
        ' The state change to MAIN_SCREEN comes after the threads and timers of table mode have
        ' stopped.
        mySite.ChangeFromMainScreenToTableMode(clsSite.SystemGeneralState.MAIN_SCREEN)

        main_screen_status = MainScreenStatus.One_House
        ' Helper windows of table mode, the relay test and communication info, are closed before
        ' the panels swap.
        mySite.m_objHouseInFocus.Value.CloseRelayTestForm()

        CloseCommunicationInfoForm()
        Me.Panel4.Visible = False
        SettingTablesScreenPanel.Visible = False
        MainScreenPanel.Visible = True

        btnSet.Enabled = False
        NetworkSetupToolStripMenuItem.Enabled = True

        ' Hiding the main grid also makes CheckForRequestForGridEvent ignore any late grid event.
        dogGrid.Visible = False
        doggrid2.Visible = False

        lblUpperInfo.Visible = False
        Panel3.Visible = False


        pnlVentsInfo.Visible = False
        btnPrint.Enabled = False
        btnSendTo.Enabled = False
        EnableDisableMainScreenTools(True)

        m_boolValueHasChanged = False
        StatusBarPanel1.Text = ""

        _FontBrush.Color = Color.Black


        ' The hot key captions are rebuilt for the house in focus, and its column is selected in
        ' the main screen grid.
        mySite.m_objHouseInFocus.Value.SetHotKeysCaption()


        grdMainShow.Columns(mySite.m_objHouseInFocus.Value.ColumnIndexInMainScreenGrid).Selected = True

    End Sub

    Private Sub btnHistoryBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHistoryBrowse.Click  ' Modify at 5/12/2007 from mfrmMain.Designer to mfrmMain
        Dim newHistory As New frmNewHistoryBrowser
        newHistory.Show()

    End Sub

    Private Sub btnCollectErrors_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCollectErrors.Click
        mySite.ShowCollectErrorScreen()

    End Sub

#Region "Tool bar and tray handlers"

    ''' <summary>
    ''' Each hot key item carries in its Tag the number the house in focus knows the hot key by
    ''' (cController.SetHotKeysCaption); its name ends with its position in the menu.
    ''' </summary>
    Private Sub HotKey_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HotKey0.Click, HotKey1.Click, HotKey2.Click, HotKey3.Click, HotKey4.Click, HotKey5.Click, HotKey6.Click, HotKey7.Click, HotKey8.Click, HotKey9.Click, HotKey10.Click, HotKey11.Click, HotKey12.Click, HotKey13.Click, HotKey14.Click, HotKey15.Click
        Dim objItem As ToolStripItem = CType(sender, ToolStripItem)
        If objItem.Tag Is Nothing Then Exit Sub
        ' The number after "HotKey" in the item's name gives its position. For example, "HotKey12"
        ' gives 12, sent with the item's Tag value. An item without a Tag does nothing.
        mySite.CreateHotKey(CInt(objItem.Tag), CInt(objItem.Name.Substring("HotKey".Length)))
    End Sub

    Private Sub btnAlarm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAlarm.Click
        mySite.ShowAlarms()
    End Sub

    Private Sub btnCollect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCollect.Click
        mySite.LoadCollectSettingForm()
    End Sub

    ''' <summary>
    ''' Download saves the houses' settings to a file on the PC; upload loads a file's settings
    ''' into the houses.
    ''' </summary>
    Private Sub btnSaveAndLoadSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDownloadSettings.Click, btnUploadSettings.Click
        ' The save and load helper is created on first use and reused afterwards. It gets the
        ' database and logs folders.
        If m_objSaveAndLoad Is Nothing Then m_objSaveAndLoad = New clsSaveAndLoad(DBFolder, LogsFolder)
        ' Both buttons share this handler. The sender decides the direction, and both use the last
        ' download folder, the farm name of the current connection type and the site's controller
        ' list.
        If sender Is btnDownloadSettings Then
            m_objSaveAndLoad.ShowDownloadDataFromControllerToPCForm(config_set.global_set.LastSiteDownloadFolder, CStr(config_set.global_set(config_set.comm_set.conn_type)), mySite.controllers_list)
        Else
            m_objSaveAndLoad.ShowUploadDataFromPCToControllerForm(config_set.global_set.LastSiteDownloadFolder, CStr(config_set.global_set(config_set.comm_set.conn_type)), mySite.controllers_list)
        End If
    End Sub

    Private Sub btnGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGraph.Click
        mySite.m_objHouseInFocus.Value.LoadChart()
    End Sub

    Private Sub btnInternet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInternet.Click
        mySite.HideUserMessage()
        Me.Cursor = Utilities.SetBusyCursor
        OpenCommunicationForm(ConnectionFormsType.InternetFarmList)
    End Sub

    Private Sub btnModem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModem.Click
        mySite.HideUserMessage()
        Me.Cursor = Utilities.SetBusyCursor
        OpenCommunicationForm(ConnectionFormsType.ModemFarmList)
    End Sub

    Private Sub btnRelay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRelay.Click
        mySite.m_objHouseInFocus.Value.LoadRelayTest(False, False)
    End Sub

    Private Sub btnRelayExtension_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRelayExtension.Click
        mySite.m_objHouseInFocus.Value.LoadRelayTest(False, True)
    End Sub

    Private Sub btnSendTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendTo.Click
        mySite.ShowSendTo()
    End Sub

    ''' <summary>
    ''' Opens the set point table of the table on screen.
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSet.Click
        mySite.m_objHouseInFocus.Value.Set_Refernce(m_strSelectedTableName)
    End Sub

    ''' <summary>
    ''' Leaves the main screen for the table screen of the house selected on it.
    ''' </summary>
    Private Sub btnSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetting.Click
        ' With no house in focus, the user gets a message and the screen stays as it is.
        If mySite.m_objHouseInFocus Is Nothing Then
            mySite.UpdateUserMessage(Language("COMMON_NoHouseSelectedForSettingTable"), 10, True, True)
            Exit Sub
        End If
        ' Same order as btnMainClick: threads and timers stop before the state becomes
        ' TABLE_READING.
        mySite.ThreadsStop()
        mySite.StopAllTimers(False)
        mySite.ChangeFromMainScreenToTableMode(clsSite.SystemGeneralState.TABLE_READING)
        m_boolOnMainScreen = False
        ' The house's tab, chosen while the main screen still shows (its Selected handler then does nothing).
        HousesSettingTablesTabs.SelectedTab = HousesSettingTablesTabs.TabPages(CStr(mySite.m_objHouseInFocus.Value.ControlNumber))
        MainScreenPanel.Visible = False
        SettingTablesScreenPanel.Visible = True
        EnableDisableMainScreenTools(False)
        ShowSiloEventsLogToolStripMenuItem.Enabled = True
        BuildMenuForSelectedController()
    End Sub

    ''' <summary>
    ''' Prints the table on screen (cPrinter, page by page through PrintDocument1_PrintPage),
    ''' shown first in the print preview.
    ''' </summary>
    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' The print document is built from the grid as it is now, so the preview shows the current
        ' values.
        PrintDoc.BuildDataGrid(dogGrid)
        PrintPreviewDialog1.ShowDialog()
    End Sub

    Private Sub btnVision_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnVision.Click
        ' Unlike the menu item, this button reuses an existing cVision and does not ask for a
        ' missing farm name.
        If g_objVision Is Nothing Then g_objVision = New cVision
        If g_objVision.CheckIfVisionInstalled() = False Then Exit Sub
        g_objVision.CurrentFarmName = CStr(config_set.global_set(config_set.comm_set.conn_type))
        ' The controller number is set only when a house is in focus; otherwise the previous
        ' number stays.
        If mySite.m_objHouseInFocus IsNot Nothing Then g_objVision.CurrentControllNum = mySite.m_objHouseInFocus.Value.ControlNumber
        g_objVision.SaveFarmNameAndControllers(g_objVision.CurrentFarmName)
        g_objVision.OpenVisionSetup()
    End Sub

    ''' <summary>
    ''' The tray icon's Open shows the window again.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Me.Show()
        ' A minimized window is restored, then activated so it comes to the front.
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
        Me.Activate()
    End Sub

    Private Sub RelaysTestScreenLayoutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RelaysTestScreenLayoutToolStripMenuItem.Click
        OpenForm(Me.m_frmForm, New frmRelayTestLayoutConfig, True)
    End Sub

    ''' <summary>
    ''' Shows the silo events history table of the house in focus; only cControl_406 and the
    ''' classes built on it (4.08, Pigs) have one, for the others it does nothing.
    ''' </summary>
    Private Sub DisplaySiloEventsTableToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplaySiloEventsTableToolStripMenuItem.Click
        ' With no house in focus, the null-conditional gives Nothing, which is not a cControl_406,
        ' so nothing happens.
        If Not TypeOf mySite.m_objHouseInFocus?.Value Is cControl_406 Then Exit Sub
        mySite.m_objHouseInFocus.Value.DisplaySiloEvent = True
        ' The list is cleared first, so CheckForRequestForGridEvent acts on none of the previous
        ' table's requests, only on what the list holds after SettingModeRequest.
        m_objListSettingTablesGridEventRequest.Clear()
        mySite.SettingModeRequest("HISTORY", "Silo Events", "Silo Events", m_objListSettingTablesGridEventRequest)
    End Sub

    Private Sub dogGrid_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dogGrid.DataError
        ' The column, row and event text are logged. Handling DataError also keeps the
        ' DataGridView from showing its default error dialog.
        Utilities.WriteErrorToFile("mfrmMain", "dogGrid_DataError", 0, 0, "e.ColumnIndex=" & e.ColumnIndex & vbTab & "e.RowIndex=" & e.RowIndex & vbTab & e.ToString, 0, False, "", False)
    End Sub

    ''' <summary>
    ''' Each tick switches the blink state and gives the message its visibility and colour for it.
    ''' </summary>
    Private Sub MessageBlinkerTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageBlinkerTimer.Tick
        ' m_strBlinkVisible and m_strBlinkMessageColor are indexed by the blink state, so each
        ' needs an entry for both BlinkOn and BlinkOff.
        m_enumBlinkState = If(m_enumBlinkState = BlinkMsgState.BlinkOn, BlinkMsgState.BlinkOff, BlinkMsgState.BlinkOn)
        ToolStripMsg.Visible = m_strBlinkVisible(m_enumBlinkState)
        ToolStripMsg.ForeColor = m_strBlinkMessageColor(m_enumBlinkState)
    End Sub

#End Region

End Class
