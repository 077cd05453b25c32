' Defines three tables built on cTable: a clock-and-date table, a flock number and a new-flock
' byte. The clock table shows time, date and weekday in a three-row grid. It takes its date from a
' related WeekOfFlock object found in InitializeTable, and UpdateStruct writes grid edits back to
' it. When it fills the grid it snapshots the shown values, and TransmitData compares against that
' snapshot, so only the time, the date, or both are sent. The other two tables carry a single
' value through CopyData and leave their grid hooks empty.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Partial Public Class Time
    Inherits cTable
    ''' <summary>
    ''' Clock value in the numeric form made by FromTimeToNum; it is shown through FromNumToTime and
    ''' serialized by CopyDataVer1.
    ''' </summary>
    Private time As Single
    ''' <summary>
    ''' Date source, replaced in InitializeTable by the related WeekOfFlock if one is passed; the
    ''' grid, UpdateStruct and TransmitData all read or write it.
    ''' </summary>
    Private m_objWeekOfFlock As New WeekOfFlock
    ''' <summary>
    ''' Grid last prepared by DisplayDataGridVer1; ShowCalendar2 and Remove_Handler act on this
    ''' reference.
    ''' </summary>
    Private grid As New DataGridView
    ''' <summary>
    ''' Snapshots of the time and date as last put into the grid by UpdateDataGridVer1; TransmitData
    ''' compares against them to decide what changed.
    ''' </summary>
    Private read_time As Single
    Private read_date As WeekOfFlock_Struct
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 94
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub
    Public ReadOnly Property GetTime() As Single
        Get
            Return time
        End Get
    End Property
    ''' <summary>
    ''' Parses text with FromTimeToNum, the same conversion UpdateStructVer1 applies to the edited
    ''' time cell.
    ''' </summary>
    Public WriteOnly Property SetTime() As String
        Set(value As String)
            time = FromTimeToNum(value)
        End Set
    End Property
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Matches on the runtime type name, so other related objects are ignored. If several
        ' match, the last wins; if none match, the instance created with the field stays.
        For index = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(index).GetType.Name
                Case "WeekOfFlock"
                    m_objWeekOfFlock = _RelatedObjects(index)
                Case Else

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Starts as True so an unchanged time skips the base send and still lets the date check run. A
    ''' failed time send stops the date send. Example: time edited, date untouched gives one base
    ''' send and returns its result. The WeekOfFlock is always sent at offset 0, whatever offset is
    ''' passed.
    ''' </summary>
    Public Overrides Function TransmitData(Primery As Byte, offset As UInt16) As Boolean
        TransmitData = True
        m_intControllerID = Primery
        If time <> read_time Then
            TransmitData = MyBase.TransmitData(Primery, offset)
        End If
        If TransmitData Then
            If m_objWeekOfFlock.DayOfWeek <> read_date.Day_Of_Week _
            Or m_objWeekOfFlock.Day <> read_date.dd _
            Or m_objWeekOfFlock.Month <> read_date.MM _
            Or m_objWeekOfFlock.Year <> read_date.yy Then
                TransmitData = m_objWeekOfFlock.TransmitData(Primery, 0)
            End If
        End If
    End Function
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 1 has a layout; other versions leave time unchanged.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            Dim elem_index As Integer

            elem_index = 1
            ' The field goes through a local that is copied back after the converter runs, so the
            ' value for the given direction ends up in time; elem_index 1 is passed as its
            ' position in conv_buf.
            Dim buf = time
            ElementConverter(conv_buf, buf, data_direction, elem_index, IsBigEndian)
            time = buf

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' For any other version the function ends without Return and yields False, the Boolean
        ' default.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        Try
            ' Rows are time (0), date (1) and weekday (2); column 0 holds read-only labels and
            ' column 1 the values.
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellFormat(0, 1) = "{0:00:00}"
            ' The date cell is read-only; ShowCalendar2 places a MonthCalendar over it for picking
            ' instead.
            dg_display.TheDataGrid.Rows(1).Cells(1).ReadOnly = True
            dg_display.CellPresentation(1, 1) = New DateTimePickerCell
            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell
            ' Weekday names come from the keys PPE_Week_Day0 to PPE_Week_Day6; UpdateStructVer1
            ' maps combo index i to DayOfWeek i+1.
            For i = 0 To 6
                dg_display.ComboCellList(2, 1) = Language.Item("PPE_Week_Day" & i)
            Next

            grid = dg_display.TheDataGrid
            ' Tag 1 on the date cell enables the calendar in ShowCalendar2; any other value makes
            ' that handler hide the calendar and detach itself.
            grid.Rows(1).Cells(1).Tag = 1
            ' Removing before adding keeps one subscription when this runs again on the same grid;
            ' RemoveHandler on a handler that is not attached does nothing.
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
            ' Exceptions are swallowed so teardown continues even if grid has no such
            ' subscription.
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
        Catch ex As Exception

        End Try

    End Sub
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then

            Try
                ' Three rows (time, date, weekday) by two columns (label, value).
                m_intTableTotalRows = 3
                m_intTableTotalColumns = 2
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Time::SetRowsAndColsNum")
            End Try
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try
            For line = 0 To m_intTableTotalRows - 1
                'First Let's Write The Table Body -
                dg_table(line, 0) = Language.Item("PPE_Time_Date" & line)
            Next
            Dim date_buffer As Date
            ' Year is stored as an offset from 2000: Year 24, Month 3, Day 5 gives 5 March 2024.
            ' An impossible date such as month 0 throws, so the catch shows a message and the rows
            ' and snapshots after this point are not set.
            date_buffer = New Date(m_objWeekOfFlock.Year + 2000, m_objWeekOfFlock.Month, m_objWeekOfFlock.Day)
            dg_table.AddData(FromNumToTime(time), 0, 1)
            ' The snapshot goes through the same format-then-parse round trip as the edited cell
            ' in UpdateStructVer1, so an unedited time compares equal in TransmitData.
            read_time = FromTimeToNum(FromNumToTime(time))
            dg_table.AddData(String.Format(date_format, date_buffer), 1, 1)
            read_date.dd = m_objWeekOfFlock.Day
            read_date.MM = m_objWeekOfFlock.Month
            read_date.yy = m_objWeekOfFlock.Year
            ' DayOfWeek is one-based while the keys are zero-based, so DayOfWeek 1 shows
            ' PPE_Week_Day0; the subtraction binds before the concatenation.
            dg_table.AddData(Language.Item("PPE_Week_Day" & m_objWeekOfFlock.DayOfWeek - 1), 2, 1)
            read_date.Day_Of_Week = m_objWeekOfFlock.DayOfWeek
            MyBase.UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer1")
        End Try
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim date_buffer As Date = New Date
        Try
            ' Inverse of UpdateDataGridVer1: picking 5 March 2024 gives Day 5, Month 3, Year 24,
            ' and combo index 0 gives DayOfWeek 1.
            date_buffer = dg_display(1, 1)
            m_objWeekOfFlock.Day = date_buffer.Day
            m_objWeekOfFlock.Month = date_buffer.Month
            m_objWeekOfFlock.Year = date_buffer.Year - 2000
            m_objWeekOfFlock.DayOfWeek = dg_display(2, 1) + 1
            ' Re-serializes WeekOfFlock so its byte form matches the edited date fields.
            m_objWeekOfFlock.CopyData(DataDirection.StructToByteAry)
            ' Time is written last, so a failure while reading the date leaves the old time in
            ' place.
            time = FromTimeToNum(dg_display(0, 1))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateStructVer1")
        End Try
    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        ' Only version 1 validates; other versions accept any value.
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Public Sub ShowCalendar2(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim theCalendar As New MonthCalendar
        Try
            ' The calendar is looked up by name among the grid parent's controls; the instance
            ' created above is discarded.
            theCalendar = grid.Parent.Controls("MonthCalendar1")
            If grid.SelectedCells.Count > 0 Then
                If grid.Rows(1).Cells(1).Tag = 1 Then

                    If grid.SelectedCells(0).RowIndex = 1 And
                    grid.SelectedCells(0).ColumnIndex = 1 Then
                        theCalendar.SelectionEnd = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        theCalendar.SelectionStart = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        ' Sized to one row by the value column and placed over the date cell. Left
                        ' adds the row header and label column widths to the grid's left. Top is
                        ' one row below the grid top, because no column header is shown.
                        theCalendar.Height = grid.Rows(0).Height
                        theCalendar.Width = grid.Columns(1).Width - 2
                        theCalendar.Left = grid.Left + grid.Columns(0).Width + grid.RowHeadersWidth + 1
                        theCalendar.Top = grid.Top + grid.Rows(0).Height + 2
                        theCalendar.Visible = True
                        theCalendar.BringToFront()
                    Else
                        theCalendar.Visible = False

                    End If
                Else
                    theCalendar.Visible = False
                    ' With the tag not 1 the handler detaches itself, so later clicks skip it
                    ' until DisplayDataGridVer1 attaches it again.
                    RemoveHandler grid.CellClick, AddressOf ShowCalendar2
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class

Public Class FlockNum
    Inherits cTable
    Private flock_num As Integer
    Public Sub New()
        ' Command ID 15; only flock_num is serialized, in version 1, and the grid hooks below do
        ' nothing.
        m_intTableCommandID = 15
        _ShowColumnsHeader = True
    End Sub
    Public Property FlockNumber() As Integer

        Get
            Return flock_num
        End Get
        Set(ByVal value As Integer)
            flock_num = value
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            Dim elem_index As Integer

            elem_index = 1
            ' Same local copy-back pattern as Time.CopyDataVer1, with the integer at elem_index 1.
            Dim buf = flock_num
            ElementConverter(conv_buf, buf, data_direction, elem_index, IsBigEndian)
            flock_num = buf

        Catch ex As Exception
            MessageBox.Show(ex.Message, "FlockNum::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Reports success without preparing anything.
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
Public Class NewFlock
    Inherits cTable
    Private new_flock As Byte
    Public Sub New()
        ' Command ID 95; the single byte is exposed through property w.
        m_intTableCommandID = 95
        _ShowColumnsHeader = True
    End Sub
    Public Property w() As Byte

        Get
            Return new_flock
        End Get
        Set(ByVal value As Byte)
            new_flock = value
        End Set
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 5 has a layout; other versions leave new_flock unchanged.
        If Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        Try
            Dim elem_index As Integer

            ' Sets conv_buf to upper bound 1, two elements, keeping existing contents, before the
            ' converter works at elem_index 1.
            ReDim Preserve conv_buf(1)
            elem_index = 1
            Dim buf = new_flock
            ElementConverter(conv_buf, buf, data_direction, elem_index, IsBigEndian)
            new_flock = buf

        Catch ex As Exception
            MessageBox.Show(ex.Message, "NewFlock::CopyDataVer1")
        End Try
    End Sub

    ''' <summary>
    ''' With no body this returns False, the Boolean default.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub SetRowsAndColsNum()

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
End Class
