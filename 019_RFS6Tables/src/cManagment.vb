' Defines five device tables for management settings: the controller date, the controller time, an
' alarm reset command, an alarm time window and a silo weight. The grid-backed tables share one
' cycle: SetRowsAndColsNum sizes a grid, ConvertDataFromStructureToDataTable fills it from private
' fields, UpdateStruct reads edits back, and CopyData moves fields to or from conv_buf, with most
' steps switched on Table_Version. ManagmentTime owns or receives a ManagmentDate and shows that
' date beside the time on one grid. It writes the edited date into that object's buffer and
' transmits both tables together. ManagmentAlarmReset sends only when a reset is chosen.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio
Imports SolnoLio.cTable

''' <summary>
''' Holds the controller date as four byte fields and converts them to and from conv_buf. It has no
''' grid code of its own; ManagmentTime edits and displays it.
''' </summary>
Public Class ManagmentDate
    Inherits cRFS6Table
    ''' <summary>
    ''' Single copy of the date. Item returns it, and the four properties read or write its fields
    ''' one at a time.
    ''' </summary>
    Private Date_Handler As Date_Struct
    Public Sub New()
        m_intTableCommandID = 14
    End Sub

    Public ReadOnly Property Version() As Byte
        Get
            Version = CType(Table_Version, Byte)
        End Get
    End Property

#Region "Copy data"

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Only version 2 is handled. For any other version, the buffer and the fields are left as
        ' they are.
        Select Case Table_Version
            Case 2
                CopyDataVer2(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        ' Fields go through the converter in the order dd, MM, yy, Day_Of_Week. A failure shows a
        ' message box and skips the remaining fields.
        Try
            ElementConverter(conv_buf, Date_Handler.dd, data_direction, 1, isBigEndian)
            ElementConverter(conv_buf, Date_Handler.MM, data_direction, 2, isBigEndian)
            ElementConverter(conv_buf, Date_Handler.yy, data_direction, 3, isBigEndian)
            ElementConverter(conv_buf, Date_Handler.Day_Of_Week, data_direction, 4, isBigEndian)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "time::CopyDataVer2")
        End Try
    End Sub
#End Region

#Region "Current Date"
    Public ReadOnly Property Item() As Date_Struct
        Get
            Return Date_Handler
        End Get
    End Property
    Public Property MM() As Byte
        Get
            Return Date_Handler.MM
        End Get
        Set(ByVal value As Byte)
            Date_Handler.MM = value
        End Set
    End Property
    Public Property dd() As Byte
        Get
            Return Date_Handler.dd
        End Get
        Set(ByVal value As Byte)
            Date_Handler.dd = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the year as years past 2000, as written by ManagmentTime.UpdateStructVer2 and read
    ''' back there with + 2000.
    ''' </summary>
    Public Property yy() As Byte
        Get
            Return Date_Handler.yy
        End Get
        Set(ByVal value As Byte)
            Date_Handler.yy = value
        End Set
    End Property
    Public Property Day_Of_Week() As Byte
        Get
            Return Date_Handler.Day_Of_Week
        End Get
        Set(ByVal value As Byte)
            Date_Handler.Day_Of_Week = value
        End Set
    End Property
#End Region
End Class

Partial Public Class ManagmentTime
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' Raw time number as produced by FromTimeToNum; CopyData exchanges this value with the buffer.
    ''' </summary>
    Private _DeviceTime As UShort
    ''' <summary>
    ''' Replaced by the display's grid in DisplayDataGridVer2. The calendar handler and
    ''' Remove_Handler work on whichever grid was stored last.
    ''' </summary>
    Private grid As DataGridView = New DataGridView
    ''' <summary>
    ''' Default instance so the class works on its own. InitializeTable swaps in a ManagmentDate
    ''' passed among the related objects.
    ''' </summary>
    Private m_MangmentDate As ManagmentDate = New ManagmentDate
    Sub New()
        m_intTableCommandID = 29
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

#Region " Public Properties "

    Public ReadOnly Property GetTime() As Single
        Get
            Return _DeviceTime
        End Get
    End Property

    Public WriteOnly Property SetTime() As String
        Set(ByVal value As String)
            ' Stores the parsed number, not the string. GetTime returns that number widened to
            ' Single.
            _DeviceTime = FromTimeToNum(value)
        End Set
    End Property
#End Region

#Region "Table_Methods"

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Matches by runtime type name, so only an object whose class is named exactly
        ' ManagmentDate is taken. With several matches the last one wins; with none, the default
        ' instance stays.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "ManagmentDate"
                    m_MangmentDate = CType(_RelatedObjects(i), ManagmentDate)
                Case Else
            End Select
        Next
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        m_intControllerID = Primery
        ' The time table is sent first and its result is discarded. The method's result comes only
        ' from sending the date table at offset 0, so a failed time send still returns True if the
        ' date send succeeds.
        MyBase.TransmitData(conv_buf, Primery, m_intTableCommandID, Table_Version, m_intTotalTableDataSize, offset, 2)
        Return m_MangmentDate.TransmitData(Primery, 0)
    End Function

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 2
                CopyDataVer2(data_direction)
            Case Else

        End Select
    End Sub

    Private Sub CopyDataVer2(ByVal data_direction As DalnoMex.DataDirection)
        Try
            ElementConverter(conv_buf, _DeviceTime, data_direction, 1, isBigEndian)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::CopyDataVer2")
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Starts as False, so unhandled versions report failure, unlike the other tables here,
        ' which return True.
        PrepareGridForDisplay = False
        Select Case Table_Version
            Case 2
                Return DisplayDataGridVer2(dg_display)
            Case Else

        End Select

    End Function

    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        Try
            dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
            dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnWidth(0) = 150
            dg_display.ColumnWidth(1) = 100
            ' Column 0 holds labels. Cell (1,1) cannot be typed in either; ShowCalendar2 places a
            ' calendar over it instead.
            dg_display.TheDataGrid.Columns(0).ReadOnly = True
            dg_display.CellFormat(0, 1) = "{0:00:00}"
            dg_display.TheDataGrid.Rows(1).Cells(1).ReadOnly = True
            dg_display.CellPresentation(1, 1) = New DateTimePickerCell
            grid = dg_display.TheDataGrid
            ' Tag 1 is the marker ShowCalendar2 checks before showing the calendar. It is set only
            ' here, so a grid later prepared by another table lacks it.
            grid.Rows(1).Cells(1).Tag = 1
            ' Removing before adding keeps exactly one subscription even when the grid is prepared
            ' repeatedly. Removing a handler that is not attached does nothing.
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
            AddHandler grid.CellClick, AddressOf ShowCalendar2
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer2")
            Return False
        End Try
    End Function

    Public Overrides Sub Remove_Handler()
        Try
            ' Any error here is swallowed so teardown carries on.
            RemoveHandler grid.CellClick, AddressOf ShowCalendar2
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        ' Row 0 is the time and row 1 the date; column 0 holds labels and column 1 holds values.
        m_intTableTotalRows = 2
        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 2
                UpdateDataGridVer2(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)
        Try
            dg_table.AddData(Language("RFS6_Manage_TimeDate0"), 0, 0)
            dg_table.AddData(Language("RFS6_Manage_TimeDate1"), 1, 0)
            ' The stored year counts from 2000. If MM or dd is outside the calendar range, for
            ' instance 0, the Date constructor throws. The catch then shows a message box after
            ' the labels were added but before either value cell is filled.
            Dim d As Date = New Date(m_MangmentDate.yy + 2000, m_MangmentDate.MM, m_MangmentDate.dd)
            dg_table.AddData(FromNumToTime(_DeviceTime), 0, 1)
            dg_table.AddData(String.Format(date_format, d), 1, 1)
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateDataGridVer2")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 2
                UpdateStructVer2(dg_table, dg_display)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim dt As New Date
        Try
            ' Reads from the display grid, not from dg_table: cell (1,1) holds the calendar date
            ' and cell (0,1) the time text.
            dt = dg_display.Item(1, 1)
            m_MangmentDate.dd = dt.Day
            m_MangmentDate.MM = dt.Month
            ' Only years 2000 to 2255 fit in the Byte field.
            m_MangmentDate.yy = dt.Year - 2000
            ' Copies the new date into the date table's buffer right away; TransmitData later
            ' sends that table.
            m_MangmentDate.CopyData(DataDirection.StructToBuffer)
            ' The time is converted last, so a failed date conversion leaves _DeviceTime
            ' unchanged.
            _DeviceTime = FromTimeToNum(dg_display.Item(0, 1))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateStructVer1")
        End Try
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 2
                ValueValidationVer2(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub

#End Region

#Region " Private Methods "

    Private Function FromNumToDay(ByRef Day_Renamed As Byte) As String
        FromNumToDay = ""
        ' Casts the byte to WeekDays and looks up the localized text under WeekDays_ followed by
        ' the member's name.
        FromNumToDay = Language("WeekDays_" & CType(Day_Renamed, WeekDays).ToString)
    End Function

    Public Sub ShowCalendar2(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim mc As New MonthCalendar
        Try
            ' The calendar is a control named MonthCalendar1 on the grid's parent. If none exists,
            ' mc is Nothing and its first use below throws into the catch.
            mc = grid.Parent.Controls("MonthCalendar1")
            If grid.SelectedCells.Count > 0 Then
                ' When the tag is missing, the grid is showing another table, so the handler hides
                ' the calendar and unsubscribes itself.
                If grid.Rows(1).Cells(1).Tag = 1 Then
                    If grid.SelectedCells(0).RowIndex = 1 And grid.SelectedCells(0).ColumnIndex = 1 Then
                        ' Both ends of the selection are set to the cell's date, so exactly one
                        ' day is selected.
                        mc.SelectionEnd = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        mc.SelectionStart = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        mc.Height = grid.Rows(0).Height
                        mc.Width = grid.Columns(1).Width - 2
                        ' Places the calendar over the value cell of row 1. With the 150-pixel
                        ' column 0 and, say, a 40-pixel row header, Left is grid.Left + 191; Top
                        ' skips row 0 plus 2 pixels.
                        mc.Left = grid.Left + grid.Columns(0).Width + grid.RowHeadersWidth + 1
                        mc.Top = grid.Top + grid.Rows(0).Height + 2
                        mc.Visible = True
                        mc.BringToFront()
                    Else
                        ' Clicking any other cell hides the calendar.
                        mc.Visible = False
                    End If
                Else
                    mc.Visible = False
                    RemoveHandler grid.CellClick, AddressOf ShowCalendar2
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region

End Class


''' <summary>
''' Sends a one-byte alarm reset command. Nothing is read from the device, and the grid always
''' starts at the first combo choice.
''' </summary>
Public Class ManagmentAlarmReset
    Inherits cRFS6Table

#Region " Strucutre "
    Private Alarm_Reset As Byte
    Private m_dgt As datagridTable
    Public Sub New()
        m_intTableCommandID = 3
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

#End Region

#Region " Read Data methods "

    Public Overrides Function ReadData(ByVal Primary As Byte, ByVal offset As UShort) As Boolean
        ' Reports success without reading, so the grid shows only what UpdateDataGridVer0 sets.
        Return True
    End Function
#End Region

#Region " Preparing Functions "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 0
                Return DisplayDataGridVer0(dg_display)
            Case Else

                Return True
        End Select
    End Function
#End Region

#Region " Table Version 0"

    Private Function DisplayDataGridVer0(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 130
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell
        ' The row 0 label is written straight to the display, not to dg_table.
        dg_display.Item(0, 0) = Language("RFS_ResetAlarm")
        dg_display.ComboCellList(0, 1) = Language("RFS6_NO_YES0")
        dg_display.ComboCellList(0, 1) = Language("RFS6_NO_YES1")

        Return True

    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 0
                UpdateDataGridVer0(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateDataGridVer0(ByRef dg_table As datagridTable)
        ' Resets the choice to the key ending in 0 each time the grid is filled; the previous
        ' Alarm_Reset value is not shown.
        dg_table(0, 1) = Language("RFS6_NO_YES0")
        UpdateHelpArray(dg_table)
    End Sub


    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 0
                UpdateStructVer0(dg_table, dg_display)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer0(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Takes the display cell's value as the byte that TransmitData compares with 1.
        Alarm_Reset = dg_display.Item(0, 1)
    End Sub

    ''' <summary>
    ''' The choice is the table's one byte, at index 1 of conv_buf. ReadData reads nothing, so the
    ''' buffer is made here.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Unlike the other tables here, this ignores Table_Version and fixes the size at one byte.
        m_intTotalTableDataSize = 1
        ReDim conv_buf(m_intTotalTableDataSize)
        ElementConverter(conv_buf, Alarm_Reset, data_direction, 1, isBigEndian)
    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean
        TransmitData = True
        ' Only a value of 1 sends. Any other value returns True without transmitting, so saving
        ' with no reset chosen sends nothing.
        If Alarm_Reset = 1 Then
            Return MyBase.TransmitData(Primery, offset)
        End If
    End Function
#End Region

End Class


Partial Public Class ManagmentAlarmTime
    Inherits cRFS6Table
#Region " Strucutre "
    ''' <summary>
    ''' One alarm window: a start and an end time, each a short converted with FromTimeToNum and
    ''' shown with FromNumToTime.
    ''' </summary>
    Private m_structAlarmTime As AlarmTime_Struct
    Private m_dgt As datagridTable

    Public Structure AlarmTime_Struct
        Public FromTime As Short
        Public ToTime As Short
    End Structure

#End Region

    Public Sub New()
        m_intTableCommandID = 12
        enable_send_to = True
    End Sub

#Region " Copy Data "

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else

        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim element_len As Integer

        ' From is converted before To, which fixes their order in the buffer.
        element_len = 1
        ElementConverter(conv_buf, m_structAlarmTime.FromTime, data_direction, element_len, isBigEndian)
        ElementConverter(conv_buf, m_structAlarmTime.ToTime, data_direction, element_len, isBigEndian)
    End Sub

#End Region

#Region " Preparing Functions "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

                Return True
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        ' Both columns get width 100 and headers RFS_AlarmTime_Col0 and RFS_AlarmTime_Col1.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnWidth(i) = 100
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("RFS_AlarmTime_Col" & i).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True

    End Function

#End Region

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        dg_table.AddData(FromNumToTime(m_structAlarmTime.FromTime), 0, 0)
        dg_table.AddData(FromNumToTime(m_structAlarmTime.ToTime), 0, 1)
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' With one row the loop runs once; cells are always read from row 0 whatever i is.
            m_structAlarmTime.FromTime = FromTimeToNum(dg_table(0, 0))
            m_structAlarmTime.ToTime = FromTimeToNum(dg_table(0, 1))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub

End Class

''' <summary>
''' One silo weight value, shown rounded. Column 0 takes an amount that validation adds to the
''' read-only weight in column 1.
''' </summary>
Public Class ManagmentSiloWeight
    Inherits cRFS6Table
    Private Silo_Weight As Single
    Private m_dgt As datagridTable
    Public Sub New()
        m_intTableCommandID = 15
        enable_send_to = True
    End Sub

#Region " Copy Data "

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
            Case Else

        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim element_len As Integer

        element_len = 1
        ElementConverter(conv_buf, Silo_Weight, data_direction, element_len, isBigEndian)

    End Sub

#End Region

#Region " Preparing Functions "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

                Return True
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnWidth(i) = 100
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("RFS_SiloWeight_Col" & i).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Column 1 cannot be typed in; it changes only through the addition in
        ' ValueValidationVer1.
        dg_display.TheDataGrid.Columns(1).ReadOnly = True
        Return True

    End Function

#End Region

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        ' Column 0 is reset to 0 each time the grid is filled, so an amount added earlier is not
        ' shown again.
        dg_table.AddData(0, 0, 0)
        ' Format with "0" rounds to a whole number: a weight of 12.6 shows as 13, and
        ' UpdateStructVer1 reads back 13.
        dg_table.AddData(Format(Silo_Weight, "0"), 0, 1)
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' The stored weight is the displayed total in column 1, so any fraction lost to rounding
        ' in the display stays lost.
        Silo_Weight = dg_table(0, 1)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim temp_val As Object
        temp_val = dg_table(row_num, col_num)
        ' Input that fails CheckMinus or is not numeric is replaced by the last accepted value
        ' from help_array.
        If CheckMinus(temp_val) = False Or IsNumeric(temp_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Only column 0 gets a range, 0 to 99999. For any other column, min and max stay 0, so
            ' only 0 passes.
            Select Case col_num
                Case 0
                    min = 0
                    max = 99999
                Case Else

            End Select

            If CheckMinMaxValue(temp_val, min, max) = False Then
                ShowMinMaxMsg(Language("RFS_Msg0"), min, max)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                ' An accepted value becomes the new fallback, then the entered amount is added to
                ' the weight in column 1. For example, entering 250 while 1000 is shown makes
                ' column 1 show 1250.
                help_array(row_num, col_num) = temp_val
                dg_table(row_num, 1) = Val(dg_table(row_num, 1)) + Val(dg_table(row_num, col_num))
            End If
        End If
    End Sub

End Class
