' Shows and edits the controller's clock. The time of day is held here as a Single, while the date
' and the day of the week live in a related WeekOfFlock object that InitializeTable finds by type
' name. The grid has a time row, a date row and, when WeekOfFlock's version is 1 or more, a
' day-of-week row. The date cell is read only and is changed through a MonthCalendar that the
' CellClick handler lays over it. UpdateStruct writes the edited date into WeekOfFlock and the
' time into _DeviceTime, and TransmitData sends the time, then WeekOfFlock unless UpdateTimeOnly
' was set.
Imports DalnoMex

Public Class Time

    Inherits SolnoLio.cTable
    'NOTE : THIS AND WEEKOFFOLTT TABLE ARE Working together.when this table is user, the former table is not (m_boolusetabe=false)
    Private _DeviceTime As Single

    Private _WeekOfFlock As WeekOfFlock
    ''' <summary>
    ''' Replaced by the display's grid in PrepareGridForDisplay; the calendar handler and
    ''' Remove_Handler work on this reference.
    ''' </summary>
    Private grid As DataGridView = New DataGridView
    ''' <summary>
    ''' Must be set before InitializeTable: when True, both the WeekOfFlock lookup and its
    ''' transmission are skipped.
    ''' </summary>
    Private m_boolUpdateTimeOnly As Boolean  ' When TRUE just update the time Value "DeviceTime" field 
    Public Sub New()

        m_intTableCommandID = 93
        _ShowColumnsHeader = False
        enable_send_to = True
        m_boolUpdateTimeOnly = False
    End Sub




    Public ReadOnly Property GetTime() As Single
        Get
            Return _DeviceTime
        End Get
    End Property

    Public WriteOnly Property SetTime() As String
        Set(value As String)
            ' The string is converted by Utilities.FromTimeToNum; GetTime returns the stored
            ' number without converting it back.
            _DeviceTime = Utilities.FromTimeToNum(value)

        End Set
    End Property

    Public WriteOnly Property UpdateTimeOnly() As Boolean
        Set(value As Boolean)
            m_boolUpdateTimeOnly = value
        End Set

    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        If m_boolUpdateTimeOnly = False Then  ' because just the time value has to be updated

            'get the related objects for internal use
            For i As Integer = 0 To _RelatedObjects.Count - 1
                ' Matching is by type name, so if several WeekOfFlock objects are passed the last
                ' one is kept.
                Select Case _RelatedObjects.Item(i).GetType.Name

                    Case "WeekOfFlock"
                        _WeekOfFlock = DirectCast(_RelatedObjects.Item(i), WeekOfFlock)

                End Select
            Next
        End If
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean

        TransmitData = False

        m_intControllerID = Primery

        ' The return value is the time's send result, and with UpdateTimeOnly False also
        ' WeekOfFlock's.
        TransmitData = MyBase.TransmitData(conv_buf, Primery, m_intTableCommandID, Table_Version, m_intTotalTableDataSize, offset, 2) ' data_type "2" means -- controller to PC
        'return the Time table
        If m_boolUpdateTimeOnly = False Then
            ' WeekOfFlock is called first, so it is sent even when the time send failed; the
            ' result is True only when both succeed.
            TransmitData = _WeekOfFlock.TransmitData(Primery, 0) AndAlso TransmitData
        End If
    End Function
    Public Overloads Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Try
            ' The time sits in the buffer from position 1, and data_direction decides which way it
            ' is copied.
            Utilities.ElementConverter(conv_buf, _DeviceTime, data_direction, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::CopyDataVer1")
        End Try
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True

            ' The time cell gets a numeric format of two two-digit groups joined by a colon.
            dg_display.CellFormat(0, 1) = "{0:00:00}"

            ' The date cell cannot be typed into; it changes only through the calendar opened by
            ' ShowCalendar2.
            dg_display.TheDataGrid.Rows(1).Cells(1).ReadOnly = True
            dg_display.CellPresentation(1, 1) = New DateTimePickerCell
            If dg_display.TheDataGrid.Rows.Count > 2 Then
                dg_display.TheDataGrid.Rows(2).Cells(1).ReadOnly = True
            End If

            grid = dg_display.TheDataGrid
            ' Tag 1 on the date cell lets ShowCalendar2 open the calendar; any other tag makes the
            ' handler hide the calendar and detach itself.
            grid.Rows(1).Cells(1).Tag = 1
            ' Removing before adding keeps a single subscription when the grid is prepared more
            ' than once.
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
            AddHandler grid.CellClick, AddressOf ShowCalendar2

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer1")
            Return False
        End Try
    End Function
    Public Overrides Sub Remove_Handler()
        Try
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        If _WeekOfFlock.Version >= 1 Then

            m_intTableTotalRows = 3 'TIME-DATE-DAY ' contain TIME DATE and day of the week
        Else
            m_intTableTotalRows = 2 'TIME-DATE 
        End If
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Try
            ' Default labels from PP_Time_Date1 onward are written first and are then overwritten
            ' for the rows set below.
            For i As Integer = 1 To m_intTableTotalRows
                dg_table.AddData(Language("PP_Time_Date" & Trim(Str(i))), i - 1, 0)
            Next


            dg_table.AddData(Language("CurrentTime"), 0, 0)
            dg_table.AddData(Language("PP_Date"), 1, 0)
            If _WeekOfFlock.Version >= 1 Then
                dg_table.AddData(Language("PP_DayOfWeek"), 2, 0)
            End If

            ' The stored year is an offset from 2000, for example yy 24 gives the year 2024.
            Dim myDate As Date = New DateTime(_WeekOfFlock.yy + 2000, _WeekOfFlock.MM, _WeekOfFlock.dd)

            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(CShort(_DeviceTime)), 0, 1)
            dg_table.AddData(String.Format(date_format, myDate), 1, 1)
            dg_table.AddData(Language("PP_Time_Date_Day" & CStr(_WeekOfFlock.Day_Of_Week)), 2, 1)

            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer1")
        End Try
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim myDate As Date = New Date
        Try
            myDate = dg_display(1, 1)  ' date is LAST EDITED AND SAVED IN THE DISPLAY
            _WeekOfFlock.dd = myDate.Day
            _WeekOfFlock.MM = myDate.Month
            ' This reverses the year offset: 15 March 2024 stores dd 15, MM 3, yy 24 and
            ' Day_Of_Week 5, because DayOfWeek counts Sunday as 0.
            _WeekOfFlock.yy = myDate.Year - 2000
            _WeekOfFlock.Day_Of_Week = myDate.DayOfWeek
            ' Direction 0 is passed to WeekOfFlock's CopyData right after its date fields change
            ' and before the time is converted.
            _WeekOfFlock.CopyData(0)

            _DeviceTime = Utilities.FromTimeToNum(dg_display(0, 1))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateStructVer1")
        End Try
    End Sub

    Private Function FromNumToDay(ByRef Day_Renamed As Byte) As String
        FromNumToDay = ""
        ' Builds a language key from "WeekDays_" plus the WeekDays enum member name for the given
        ' byte.
        FromNumToDay = Language("WeekDays_" & CType(Day_Renamed, WeekDays).ToString)
    End Function

    '--------------------------------------------------------------------------------------
    '---------------------------------- VB - Events ---------------------------------------
    '--------------------------------------------------------------------------------------
    Public Sub ShowCalendar2(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)

        Dim Mcalendar1 As New System.Windows.Forms.MonthCalendar
        Try
            ' The calendar shown is the control named MonthCalendar1 on the grid's parent, which
            ' replaces the new MonthCalendar created above.
            Mcalendar1 = DirectCast(grid.Parent.Controls("MonthCalendar1"), MonthCalendar)
            If (grid.SelectedCells.Count > 0) Then
                If grid.Rows(1).Cells(1).Tag = 1 Then


                    If grid.SelectedCells(0).RowIndex = 1 And grid.SelectedCells(0).ColumnIndex = 1 Then

                        ' Both ends of the selection are set to the cell's date, so a single day
                        ' is highlighted.
                        Mcalendar1.SelectionEnd = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        Mcalendar1.SelectionStart = Convert.ToDateTime(grid.SelectedCells(0).Value)

                        Mcalendar1.Height = grid.Rows(0).Height
                        Mcalendar1.Width = grid.Columns(1).Width - 2
                        ' The left edge is past the row headers and column 0, and the top is one
                        ' row below the top of the grid, which places the calendar over the date
                        ' cell.
                        Mcalendar1.Left = grid.Left + grid.Columns(0).Width + grid.RowHeadersWidth + 1
                        Mcalendar1.Top = grid.Top + grid.Rows(0).Height + 2

                        Mcalendar1.Visible = True
                        Mcalendar1.BringToFront()
                    Else
                        ' Clicking any other cell hides the calendar.
                        Mcalendar1.Visible = False
                    End If
                Else
                    Mcalendar1.Visible = False
                    RemoveHandler grid.CellClick, AddressOf ShowCalendar2
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

End Class
