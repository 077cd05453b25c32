' Keeps a controller's time of day, together with its date and day of week, so they can be edited
' in a two-column grid and sent to the controller. The time is held here as a number, while the
' date and day belong to a related WeekOfFlock table that InitializeTable picks up. TransmitData
' sends this table's buffer and then the week table's. The grid side fills rows for time, date and
' day, and shows a month calendar over the date cell when it is clicked. UpdateStruct reads the
' edited cells back into both tables.
Imports DalnoMex
Imports SolnoLio

Partial Public Class Time
    Inherits cTable
    ''' <summary>
    ''' Numeric form of the time produced by Utilities.FromTimeToNum. CopyDataVer1 moves it to and
    ''' from conv_buf, and FromNumToTime turns it back into text for the grid.
    ''' </summary>
    Private _DeviceTime As Single
    ''' <summary>
    ''' Source of the year, month, day and day-of-week values. It stays Nothing when UpdateTimeOnly
    ''' is set before InitializeTable or when no related object has that type name.
    ''' </summary>
    Private _WeekOfFlock As WeekOfFlock
    ''' <summary>
    ''' Kept after PrepareGridForDisplay so that ShowCalendar2 and Remove_Handler work on the same
    ''' grid the click handler was attached to.
    ''' </summary>
    Private grid As New DataGridView
    ''' <summary>
    ''' Read both in InitializeTable and in TransmitData. It must therefore be set before
    ''' InitializeTable runs and keep the same value until transmission.
    ''' </summary>
    Private m_boolUpdateTimeOnly As Boolean

    Sub New()
        MyBase.new()
        m_intTableCommandID = 93
        m_strTableName = "Time"
        '
        _ShowColumnsHeader = False
        enable_send_to = True
        '
        m_boolUpdateTimeOnly = False
    End Sub

    Public ReadOnly Property GetTime() As Single
        Get
            Return _DeviceTime
        End Get
    End Property

    ''' <summary>
    ''' Takes time text and stores only its numeric conversion. GetTime returns that number, not the
    ''' text.
    ''' </summary>
    Public WriteOnly Property SetTime() As String
        Set(ByVal Value As String)
            _DeviceTime = Utilities.FromTimeToNum(Value)
        End Set
    End Property

    Public WriteOnly Property UpdateTimeOnly() As Boolean
        Set(ByVal value As Boolean)
            m_boolUpdateTimeOnly = value
        End Set
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        ' The base call fills _RelatedObjects, which the loop below then searches.
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        'associate related objects (assume there are no mandatory objects as then they should have been
        'supplied to this function
        If Not m_boolUpdateTimeOnly Then
            For i As Integer = 0 To DirectCast(_RelatedObjects, List(Of Object)).Count - 1
                ' The match is on the runtime type name exactly, so a derived type with another
                ' name is not picked up. If several objects match, the last one wins.
                Dim obj_name As String = DirectCast(_RelatedObjects, List(Of Object))(i).GetType.Name

                Select Case obj_name
                    Case "WeekOfFlock"
                        _WeekOfFlock = DirectCast(_RelatedObjects, List(Of Object))(i)
                End Select
            Next
        End If
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UInt16) As Boolean
        Dim success As Boolean = False

        m_intControllerID = Primery
        'Since this is a primary table it is always transmitted by itself and the offset should be zero
        success = MyBase.TransmitData(conv_buf, Primery, m_intTableCommandID, Table_Version, m_intTotalTableDataSize, offset, 2)
        ' In time-only mode InitializeTable never resolves the week table, so it may be
        ' Nothing here. In that mode the week table is not sent and the result is the time's.
        If Not m_boolUpdateTimeOnly Then
            ' The week table is sent before its result is combined with AndAlso. It is therefore
            ' transmitted even when sending the time failed, and either failure makes the whole
            ' result False.
            success = _WeekOfFlock.TransmitData(Primery, 0) AndAlso success
        End If
        Return success
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        Else

        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try

            ' One call serves both directions. data_direction decides whether _DeviceTime is
            ' written into conv_buf or read out of it.
            Utilities.ElementConverter(conv_buf, _DeviceTime, data_direction, 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            ' Formats the time cell as two two-digit groups separated by a colon.
            dg_display.CellFormat(0, 1) = "{0:00:00}"
            ' The date cell is read-only, so it changes only through the calendar that
            ' ShowCalendar2 places over it.
            dg_display.TheDataGrid.Rows(1).Cells(1).ReadOnly = True
            dg_display.CellPresentation(1, 1) = New DateTimePickerCell
            If _WeekOfFlock.Version = 1 Then
                ' With version 1 the day is chosen from a combo. The seven labels
                ' PP_Time_Date_Day0 to PP_Time_Date_Day6 follow the 0-based position that
                ' UpdateStructVer1 adds one to.
                dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
                For j As Integer = 0 To 6
                    dg_display.ComboCellList(2, 1) = Language("PP_Time_Date_Day" & CStr(j))
                Next
            ElseIf _WeekOfFlock.Version = 2 Then
                ' With version 2 the day cannot be edited. UpdateStructVer1 derives it from the
                ' chosen date.
                dg_display.TheDataGrid.Rows(2).Cells(1).ReadOnly = True
            End If
            grid = dg_display.TheDataGrid
            ' This tag marks the date cell as calendar-enabled. ShowCalendar2 checks it on every
            ' click and detaches itself when the tag is not 1.
            grid.Rows(1).Cells(1).Tag = 1
            ' Removing before adding keeps a single subscription when the grid is prepared more
            ' than once. Otherwise each click would run ShowCalendar2 once for every preparation.
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
            AddHandler grid.CellClick, AddressOf ShowCalendar2

            Return True
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Time::UpdateDataGridVer1")
            Return False
        End Try
        'end setting data for display
    End Function

    Public Overrides Sub Remove_Handler()
        Try
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            'for improved performance and maintenance each table should contain
            'a procedure which handles each version in a separate routine
            Try
                ' Any week table of version 1 or higher adds a third row for the day of week.
                If _WeekOfFlock.Version >= 1 Then
                    m_intTableTotalRows = 3
                Else
                    m_intTableTotalRows = 2
                End If
                m_intTableTotalColumns = 2
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Time::SetRowsAndColsNum")
            End Try
        Else

        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then

            UpdateDataGridVer1(dg_table)
        Else

        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try
            Dim i As Integer
            For i = 1 To m_intTableTotalRows
                ' These generic labels are then replaced in column 0 by the specific time, date
                ' and day labels below.
                dg_table.AddData(Language("PP_Time_Date" & Trim(Str(i))), i - 1, 0)
            Next i
            dg_table.AddData(Language("CurrentTime"), 0, 0)
            dg_table.AddData(Language("PP_Date"), 1, 0)
            If _WeekOfFlock.Version >= 1 Then
                dg_table.AddData(Language("PP_DayOfWeek"), 2, 0)
            End If
            Dim DTime As DateTime
            ' The week table keeps a two-digit year, so 2000 is added here and subtracted again in
            ' UpdateStructVer1. An impossible month or day makes the DateTime constructor throw,
            ' and the catch below reports it.
            DTime = New DateTime(_WeekOfFlock.Item.yy + 2000, _WeekOfFlock.Item.MM, _WeekOfFlock.Item.dd)
            dg_table.AddData(Utilities.FromNumToTime(_DeviceTime), 0, 1)
            dg_table.AddData(String.Format(date_format, DTime), 1, 1)
            If _WeekOfFlock.Version = 1 Then
                ' Version 1 stores the day as 1 to 7, while the labels are numbered from 0. A
                ' stored 3 therefore shows PP_Time_Date_Day2.
                dg_table.AddData(Language("PP_Time_Date_Day" & _WeekOfFlock.Item.Day_Of_Week - 1), 2, 1)
            ElseIf _WeekOfFlock.Version = 2 Then
                ' Version 2 stores the day in the same 0-based form as DateTime.DayOfWeek, so it
                ' is used as the label number unchanged.
                dg_table.AddData(Language("PP_Time_Date_Day" & _WeekOfFlock.Item.Day_Of_Week), 2, 1)

            End If
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer1")
        End Try

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        Else

        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim Time_str As String
        Dim DTime As New DateTime
        Try
            DTime = dg_display.Item(1, 1)
            _WeekOfFlock.dd = DTime.Day
            _WeekOfFlock.MM = DTime.Month
            _WeekOfFlock.yy = DTime.Year - 2000
            If _WeekOfFlock.Version = 1 Then
                ' When the combo has no selection its value is DBNull, and the stored day is left
                ' as it was.
                If dg_display.Item(2, 1) IsNot DBNull.Value Then
                    ' Turns the combo's 0-based value back into the 1-to-7 form that
                    ' UpdateDataGridVer1 subtracts one from.
                    _WeekOfFlock.Day_Of_Week = dg_display.Item(2, 1) + 1
                End If
            Else
                _WeekOfFlock.Day_Of_Week = DTime.DayOfWeek
            End If
            ' Refreshes the week table's own buffer so that its TransmitData sends the edited
            ' date.
            _WeekOfFlock.CopyData(DataDirection.FromStructureToBuffer)
            Time_str = dg_display.Item(0, 1)
            _DeviceTime = Utilities.FromTimeToNum(Time_str)
        Catch exc As Exception
            MessageBox.Show(exc.Message, "Time::UpdateStructVer1")
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else

        End If
    End Sub
    '
    Private Function FromNumToDay(ByRef Day_Renamed As Byte) As String
        ' Casts the byte to the WeekDays enum and uses the member's name to build the language
        ' key.
        Return Language("WeekDays_" & CType(Day_Renamed, WeekDays).ToString)
    End Function

    Public Sub ShowCalendar2(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim mcal As New MonthCalendar
        Try
            ' Relies on a control named MonthCalendar1 on the grid's parent. When it is missing,
            ' the property accesses below throw and the error is shown.
            mcal = grid.Parent.Controls("MonthCalendar1")
            If grid.SelectedCells.Count > 0 Then
                If grid.Rows(1).Cells(1).Tag = 1 Then
                    If grid.SelectedCells(0).RowIndex = 1 And grid.SelectedCells(0).ColumnIndex = 1 Then
                        'check that indeed the cell at position 1,1 is selected
                        mcal.SelectionEnd = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        mcal.SelectionStart = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        mcal.Height = grid.Rows(0).Height
                        mcal.Width = grid.Columns(1).Width - 2
                        ' Lines the calendar up with the left edge of column 1. For example, a
                        ' grid at Left 10 with a 100-wide first column and 40-wide row headers
                        ' puts it at 151.
                        mcal.Left = grid.Left + grid.Columns(0).Width + grid.RowHeadersWidth + 1
                        ' Skipping row 0's height places the calendar on the date row.
                        mcal.Top = grid.Top + grid.Rows(0).Height + 2
                        mcal.Visible = True
                        mcal.BringToFront()
                    Else
                        mcal.Visible = False
                    End If
                Else
                    mcal.Visible = False
                    ' Once the tag no longer marks the cell, later clicks stop reaching this
                    ' handler.
                    RemoveHandler grid.CellClick, AddressOf ShowCalendar2
                End If
            Else
                mcal.Visible = False
            End If
        Catch exc As Exception
            MessageBox.Show(exc.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Only the time row is typed in: the date comes from the calendar and the day from its combo.
    ''' A time that is not HH:MM (00:00 to 23:59) gives back the last accepted one.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Only the time cell is checked here. Clicks and edits on any other cell pass through
        ' untouched.
        If row_num <> 0 Or col_num <> 1 Then Exit Sub
        Dim value As Object = dg_table(row_num, col_num)
        If value.ToString = "" Or Not IsTimeOfDay(value) Then
            ' Reverting relies on help_array holding the cell's previous value.
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Storing the accepted value makes it the one a later invalid entry falls back to.
            help_array(row_num, col_num) = value
        End If
    End Sub

End Class
