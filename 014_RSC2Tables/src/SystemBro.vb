' Keeps a small record of time, day, month, a year counted from 2000, day of week and a unit
' choice, and moves it to and from conv_buf in CopyData. A two-column grid edits three of these
' values: the unit in row 0, the date in row 1 and the time in row 2. UpdateDataGridVer1 fills the
' grid from the record and UpdateStruct reads the edited cells back. PrepareGridForDisplay
' installs a combo cell, a date cell and the CellClick handler ShowCalendar2, which lays the
' parent form's MonthCalendar1 over the date cell. Remove_Handler detaches that handler from the
' grid stored in the grid field.
Imports DalnoMex
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System

Partial Public Class SystemBro
    Inherits SolnoLio.cRSC2Table

    ''' <summary>
    ''' Starts as an unattached DataGridView and is replaced by the displayed grid in
    ''' PrepareGridForDisplay. ShowCalendar2 and Remove_Handler always act on whichever grid was
    ''' stored last.
    ''' </summary>
    Dim grid As New DataGridView

    ''' <summary>
    ''' The field order here matches the order in which CopyData passes the fields to
    ''' ElementConverter.
    ''' </summary>
    Public Structure SysVar_Struct
        Dim Ttime As Short
        Dim dd As Byte
        Dim MM As Byte
        Dim yy As Byte
        ''' <summary>
        ''' Day_Of_Week is transferred by CopyData and exposed by its property, but no grid method
        ''' reads or writes it, and UpdateStruct does not recompute it from a new date.
        ''' </summary>
        Dim Day_Of_Week As Byte
        ''' <summary>
        ''' The value of kg_lb is appended to RSC2_KG_LB to form the label key. Only the values 0
        ''' and 1 have combo entries set up in PrepareGridForDisplay.
        ''' </summary>
        Dim kg_lb As Short
    End Structure

    Dim m_objSysVar As SysVar_Struct


    ''' <summary>
    ''' These properties read and write the record directly, with no range checks. Values that do
    ''' not form a valid date make UpdateDataGridVer1 stop in its catch.
    ''' </summary>
    Public Property MM() As Byte
        Get
            Return m_objSysVar.MM
        End Get
        Set(ByVal aValue As Byte)
            m_objSysVar.MM = aValue
        End Set
    End Property

    Public Property dd() As Byte
        Get
            Return m_objSysVar.dd
        End Get
        Set(ByVal aValue As Byte)
            m_objSysVar.dd = aValue
        End Set
    End Property

    Public Property yy() As Byte
        Get
            Return m_objSysVar.yy
        End Get
        Set(ByVal aValue As Byte)
            m_objSysVar.yy = aValue
        End Set
    End Property

    Public Property Day_Of_Week() As Byte
        Get
            Return m_objSysVar.Day_Of_Week
        End Get
        Set(ByVal aValue As Byte)
            m_objSysVar.Day_Of_Week = aValue
        End Set
    End Property

    Sub New()
        MyBase.New()
        m_intTableCommandID = 14
        _ShowColumnsHeader = False

    End Sub

    Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
    End Sub

    Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Six calls share one cursor starting at 1 and run in structure order. A new field needs
        ' its call in the matching position so both directions agree.
        Dim index As Int32 = 1
        Utilities.ElementConverter(conv_buf, m_objSysVar.Ttime, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysVar.dd, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysVar.MM, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysVar.yy, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysVar.Day_Of_Week, data_direction, index, IsBigEndian)
        Utilities.ElementConverter(conv_buf, m_objSysVar.kg_lb, data_direction, index, IsBigEndian)
    End Sub

    Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 250
        ' Row 0, column 1 becomes a combo box. The two labels are assigned in the order of kg_lb
        ' values 0 and 1, and UpdateStruct relies on that order when it reads the cell back with
        ' CByte.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell()
        dg_display.ComboCellList(0, 1) = Language.Item("RSC2_KG_LB0")
        dg_display.ComboCellList(0, 1) = Language.Item("RSC2_KG_LB1")
        ' The time format goes on row 2 and the date picker on row 1, matching the rows
        ' UpdateDataGridVer1 fills.
        dg_display.CellFormat(2, 1) = "{0:00:00}"
        dg_display.CellPresentation(1, 1) = New DateTimePickerCell()

        grid = dg_display.TheDataGrid

        ' A Tag of 1 on the date cell is the switch that ShowCalendar2 checks. Without it, the
        ' first click hides the calendar and detaches the handler.
        grid.Rows(1).Cells(1).Tag = 1


        ' RemoveHandler on a handler that is not attached does nothing. Removing first therefore
        ' keeps repeated calls from attaching ShowCalendar2 more than once.
        RemoveHandler grid.CellClick, AddressOf ShowCalendar2

        AddHandler grid.CellClick, AddressOf ShowCalendar2

        Return True
    End Function

    Overrides Sub Remove_Handler()
        ' Any exception while detaching is swallowed, so teardown carries on.
        Try

            RemoveHandler grid.CellClick, AddressOf ShowCalendar2

        Catch ex As Exception

        End Try
    End Sub
    Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 3
    End Sub

    Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Try

            ' The label column is filled before the date is built. If the date is invalid, the
            ' labels still show while the value column stays empty.
            dg_table.AddData(Language.Item("RSC2_TimeDate0"), 0, 0)
            dg_table.AddData(Language.Item("RSC2_TimeDate2"), 1, 0)
            dg_table.AddData(Language.Item("RSC2_TimeDate1"), 2, 0)

            Dim thedate As Date
            ' yy is a Byte offset from 2000, so only years 2000 to 2255 can be held. A zero month
            ' or day, or a day past the month's end, makes this constructor throw and sends
            ' control to the catch.
            thedate = New Date(m_objSysVar.yy + 2000, m_objSysVar.MM, m_objSysVar.dd)

            dg_table.AddData(Language.Item("RSC2_KG_LB" & m_objSysVar.kg_lb), 0, 1)
            dg_table.AddData(String.Format(date_format, thedate), 1, 1)
            dg_table.AddData(Utilities.FromNumToTime(m_objSysVar.Ttime), 2, 1)
            UpdateHelpArray(dg_table)


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Systen::UpdateDataGridVer2")
        End Try
    End Sub

    Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim thedate As New Date
        Try
            ' Fields are updated in the order unit, time, date. If a later step throws, the
            ' earlier fields keep their new values while dd, MM and yy stay unchanged.
            m_objSysVar.kg_lb = CByte(dg_display.Item(0, 1))
            m_objSysVar.Ttime = Utilities.FromTimeToNum(dg_display.Item(2, 1))
            thedate = dg_display.Item(1, 1)
            m_objSysVar.dd = CByte(thedate.Day)
            m_objSysVar.MM = CByte(thedate.Month)
            ' CByte throws for a year before 2000 or after 2255, so such dates end in the catch
            ' with dd and MM already overwritten.
            m_objSysVar.yy = CByte(thedate.Year - 2000)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Time::UpdateStructVer1")
        End Try

    End Sub

    Overrides Sub ValueValidation(ByVal row_num As Int32, ByVal col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)

        ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Public Sub ShowCalendar2(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        Dim calendar As New MonthCalendar()
        Try

            ' The calendar is looked up by name among the controls of the grid's parent. If no
            ' control of that name exists, the property accesses below throw and only the message
            ' is shown.
            calendar = grid.Parent.Controls("MonthCalendar1")
            If grid.SelectedCells.Count > 0 Then

                ' Only the first selected cell is considered. With the switch on, a click anywhere
                ' other than row 1, column 1 hides the calendar.
                If grid.Rows(1).Cells(1).Tag = 1 Then
                    If grid.SelectedCells(0).RowIndex = 1 And grid.SelectedCells(0).ColumnIndex = 1 Then

                        calendar.SelectionEnd = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        calendar.SelectionStart = Convert.ToDateTime(grid.SelectedCells(0).Value)
                        calendar.Height = grid.Rows(0).Height
                        calendar.Width = grid.Columns(1).Width - 2
                        ' The calendar is laid over column 1, one row height below the grid top,
                        ' and made one row high and one column wide less 2. Example: grid.Left 10,
                        ' column 0 width 150 and row headers 40 give Left 201.
                        calendar.Left = grid.Left + grid.Columns(0).Width + grid.RowHeadersWidth + 1
                        calendar.Top = grid.Top + grid.Rows(0).Height + 2
                        calendar.Visible = True
                        calendar.BringToFront()
                    Else
                        calendar.Visible = False
                    End If
                Else
                    calendar.Visible = False
                    ' With the Tag switch off, the handler detaches itself, so later clicks do not
                    ' reach this method until PrepareGridForDisplay attaches it again.
                    RemoveHandler grid.CellClick, AddressOf ShowCalendar2
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub


End Class
