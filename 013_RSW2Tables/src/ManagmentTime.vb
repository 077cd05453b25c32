' Edits the controller's time and date as one two-row grid. Row 0 holds the time, kept as a UInt16
' in _DeviceTime, and row 1 holds the date, which lives in a linked ManagmentDate table.
' InitializeTable picks up that date table from the related objects, UpdateStruct writes both
' values from the grid, and TransmitData sends the time table and then the date table. For
' display, the date cell is tied to a MonthCalendar on the grid's parent through the ShowCalendar2
' click handler, which Remove_Handler detaches. Data and grid steps run only when Table_Version is
' 1.
Imports SolnoLio
Imports DalnoMex

Partial Public Class ManagmentTime
    Inherits cRSW2Table
    Private _DeviceTime As UInt16

    ''' <summary>
    ''' Returns the raw stored number as a Single; GetFormatedTime gives the FromNumToTime text.
    ''' </summary>
    Public ReadOnly Property GetTime() As Single
        Get
            Return (_DeviceTime)
        End Get
    End Property
    Public ReadOnly Property GetFormatedTime() As String
        Get
            Return FromNumToTime(_DeviceTime)
        End Get
    End Property
    Public WriteOnly Property SetTime() As String
        Set(ByVal value As String)
            _DeviceTime = FromTimeToNum(value)
        End Set
    End Property

    ''' <summary>
    ''' Holds the grid passed to DisplayDataGridVer1, so the click handler and Remove_Handler act on
    ''' the same control.
    ''' </summary>
    Private grid As New DataGridView
    ''' <summary>
    ''' Starts as a standalone instance and is replaced in InitializeTable when a related
    ''' ManagmentDate is supplied.
    ''' </summary>
    Private m_MangmentDate As New ManagmentDate

    Public Sub New()
        m_intTableCommandID = 43
        m_strTableName = "Menu_Item_10"
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overloads Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ''Initialize ManagmentDate for date.
        For Index As Integer = 0 To _RelatedObjects.Count - 1
            ' Matching is by type name; if several ManagmentDate objects are given, the last one
            ' wins.
            Select Case _RelatedObjects(Index).GetType.Name
                Case "ManagmentDate"
                    m_MangmentDate = _RelatedObjects(Index)
            End Select
        Next
    End Sub

    Public Overrides Function TransmitData(ByVal [Primery] As Byte, ByVal offset As UInt16) As Boolean

        m_intControllerID = Primery
        MyBase.TransmitData(conv_buf, Primery, m_intTableCommandID, Table_Version, m_intTotalTableDataSize, offset, 2)

        ' The result reflects only the date table's transmit, which is sent with offset 0 after
        ' the time table.
        Return m_MangmentDate.TransmitData(Primery, 0)
    End Function

#Region " Copy Lab class to streem data for transmition. "
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub


    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Try
            ElementConverter(conv_buf, _DeviceTime, data_direction, 1, IsBigEndian)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::CopyDataVer1")
        End Try

    End Sub

#End Region


#Region " Preparing grid for Display "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Try

            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.TheDataGrid.Columns(0).ReadOnly = True


            ''Time.
            dg_display.CellFormat(0, 1) = "{0:00:00}"
            ''Date.
            dg_display.TheDataGrid.Rows(1).Cells(1).ReadOnly = True
            ' Row 1 is read-only with a date-picker presentation; Tag 1 on the cell marks it for
            ' ShowCalendar2.
            dg_display.CellPresentation(1, 1) = New DateTimePickerCell
            grid = dg_display.TheDataGrid
            grid.Rows(1).Cells(1).Tag = 1

            ' Removing before adding keeps a single handler attached when the grid is prepared
            ' more than once.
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
            ' Errors while detaching are ignored, so cleanup raises nothing.
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 2  'The size include header rows.
        m_intTableTotalColumns = 2 'The size include headers columns.
    End Sub

#End Region

#Region " Updating data again after commit or a command. "
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try
            dg_table.AddData(Language.Item("RSW2_Manage_TimeDate0"), 0, 0)
            dg_table.AddData(Language.Item("RSW2_Manage_TimeDate1"), 1, 0)

            ' The stored two-digit year is offset by 2000, so yy 24, MM 3, dd 7 becomes 7 March
            ' 2024. An invalid combination such as MM 0 throws and is reported, which skips the
            ' value cells and UpdateHelpArray.
            Dim _date As New Date(m_MangmentDate.yy + 2000, m_MangmentDate.MM, m_MangmentDate.dd)

            dg_table.AddData(FromNumToTime(_DeviceTime), 0, 1)
            dg_table.AddData(String.Format(date_format, _date), 1, 1)

            UpdateHelpArray(dg_table)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer1")
        End Try
    End Sub

#End Region


#Region " Updating new data from user. "
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub


    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim _date As New DateTime
        Try
            ' The date is written into the linked table before the time is parsed, so a bad date
            ' leaves _DeviceTime unchanged.
            _date = CDate(dg_display(1, 1))
            m_MangmentDate.dd = _date.Day
            m_MangmentDate.MM = _date.Month
            ' A year such as 2031 is stored as 31; years outside 2000 to 2255 do not fit the Byte
            ' and raise an overflow that is caught below.
            m_MangmentDate.yy = _date.Year - 2000
            ' The date table's CopyData runs in the ts direction right after its fields change.
            m_MangmentDate.CopyData(DataDirection.ts)

            _DeviceTime = FromTimeToNum(dg_display(0, 1))

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateStructVer1")
        End Try

    End Sub


#End Region

#Region " Validation after updating new data from user. "
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' Only version 1 edits are validated; other versions are not checked.
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

#End Region

    Private Function FromNumToDay(ByRef Day_ As Byte) As String
        ' The byte is cast to WeekDays and its name forms the language key. A value with no
        ' matching member becomes its digits, as in WeekDays_9.
        Return Language.Item("WeekDays_" & CType(Day_, WeekDays).ToString)
    End Function

    Public Sub ShowCalendar2(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim cal As New MonthCalendar

        Try

            ' The calendar is looked up by name on the grid's parent; if it is missing, the later
            ' accesses throw and the message box reports it.
            cal = grid.Parent.Controls("MonthCalendar1")
            If grid.SelectedCells.Count > 0 Then
                ' Tag 1 on the date cell, set in DisplayDataGridVer1, keeps the calendar active.
                ' Otherwise the calendar is hidden and the handler removes itself.
                If grid.Rows(1).Cells(1).Tag = 1 Then
                    If grid.SelectedCells(0).RowIndex = 1 And grid.SelectedCells(0).ColumnIndex = 1 Then

                        cal.SelectionEnd = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        cal.SelectionStart = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        ' The calendar is sized to one row and to column 1, then placed over the
                        ' date cell, offset past column 0 and the row headers.
                        cal.Height = grid.Rows(0).Height
                        cal.Width = grid.Columns(1).Width - 2
                        cal.Left = grid.Left + grid.Columns(0).Width + grid.RowHeadersWidth + 1
                        cal.Top = grid.Top + grid.Rows(0).Height + 2

                        cal.Visible = True
                        cal.BringToFront()
                    Else
                        cal.Visible = False
                    End If
                Else
                    cal.Visible = False
                    RemoveHandler grid.CellClick, AddressOf ShowCalendar2
                    Exit Sub
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
