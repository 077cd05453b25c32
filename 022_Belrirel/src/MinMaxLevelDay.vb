' Edits a table of day-indexed level limits: ten grid rows, each with a day count and a min and
' max, plus a cold minimum in every layout except by-day. CopyData unpacks raw table bytes into an
' array of structs, ConvertDataFromStructureToDataTable fills the grid from it, and UpdateStruct
' writes grid edits back. ValueValidation checks each edited cell against limits and against
' help_array, which holds the last accepted values. The LevelControl property picks the three- or
' four-column layout, and every layout-dependent method reads it, so it must be set first.
' LoadChart plots the grid, and mouse edits on the chart flow back through the same validation.
Imports DalnoMex
Imports SolnoLio
Imports ZalviNo
Imports modConsts
Public Class MinMaxLevelDay
    Inherits cTable
    ''' <summary>
    ''' Index 0 is filled by CopyData but never shown, so the grid's ten rows map to indices 1
    ''' through 10.
    ''' </summary>
    Private Const ARRAY_SIZE As Int16 = 11
    ''' <summary>
    ''' The wire-format records, read and written field by field in CopyDataVer1.
    ''' </summary>
    Private min_max_level(ARRAY_SIZE - 1) As MinMaxLevelDay_Struct
    Private _LevelControl As LevelControl
    ''' <summary>
    ''' The grid last passed to LoadChart, kept so the chart's mouse-up handler can write edited
    ''' values back into it.
    ''' </summary>
    Private my_dt As datagridTable
    ''' <summary>
    ''' Only sets base-class fields. The grid shape is decided later by SetRowsAndColsNum, once
    ''' LevelControl is known.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 31
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub
    Public Property LevelControl() As LevelControl
        Get
            Return _LevelControl
        End Get
        Set(ByVal value As LevelControl)
            _LevelControl = value
        End Set
    End Property
    ''' <summary>
    ''' The soft-min layout replaces the shared min/max caption with its own. Both the info label
    ''' and the caption take the same text.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strUpperInfoLabelText = Language.Item("PPE_Min_Max")
        m_strTableCaption = m_strUpperInfoLabelText
        If _LevelControl = LevelControl.CM_SoftMin Then
            m_strUpperInfoLabelText = Language.Item("PPE_Min_Soft")
            m_strTableCaption = m_strUpperInfoLabelText
        End If
    End Sub
    ''' <summary>
    ''' Only table version 1 is handled. Any other version leaves the struct array untouched.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub
    ''' <summary>
    ''' Walks the raw buffer one record at a time. StructCounter is passed to every conversion call,
    ''' and each record's fields are processed in the fixed order Day, cold_min, min, max, dummy,
    ''' which must match the byte layout.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim StartLoop As Int32
        Dim StructCounter As Int32 = 1
        Dim StructNum As Int32 = 0
        Dim EndtLoop As Int32 = m_intTotalTableDataSize
        ' The record length in bytes sets the loop step, so the loop makes one pass per record
        ' that fits in m_intTotalTableDataSize.
        Dim step_size As Int32 = Len(min_max_level(1))
        For StartLoop = 1 To EndtLoop Step step_size
            ' StructNum starts at 0, so the first record lands in the unused slot 0.
            Utilities.ElementConverter(conv_buf, min_max_level(StructNum).Day, data_direction, StructCounter, IsBigEndian)
            Utilities.ElementConverter(conv_buf, min_max_level(StructNum).cold_min, data_direction, StructCounter, IsBigEndian)
            Utilities.ElementConverter(conv_buf, min_max_level(StructNum).min, data_direction, StructCounter, IsBigEndian)
            Utilities.ElementConverter(conv_buf, min_max_level(StructNum).max, data_direction, StructCounter, IsBigEndian)
            Utilities.ElementConverter(conv_buf, min_max_level(StructNum).dummy, data_direction, StructCounter, IsBigEndian)
            StructNum += 1
        Next
    End Sub
    ''' <summary>
    ''' For any version other than 1 this returns False, the default for a Boolean function with no
    ''' Return.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function
    ''' <summary>
    ''' Header captions come from language keys built from the layout's numeric value and the column
    ''' index, in the form PPE_Min_Max&lt;n&gt;_&lt;col&gt;.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Int32
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = Language.Item("PPE_Min_Max" & Val(_LevelControl) & "_" & i).ToString
        Next
        ' Both layouts get the same treatment: column 0 (days) is shown as a whole number, and
        ' every column is centred.
        If _LevelControl = LevelControl.CM_ByDay Then
            dg_display.ColumnFormat(0) = "{0:0}" 'Days
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            Return True
        Else
            dg_display.ColumnFormat(0) = "{0:0}" 'Days
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            Return True
        End If

    End Function
    ''' <summary>
    ''' By-day rows hold Day, min and max (3 columns). The other layout adds cold_min (4 columns).
    ''' Both layouts have 10 rows.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            If _LevelControl = LevelControl.CM_ByDay Then
                m_intTableTotalColumns = 3
                m_intTableTotalRows = 10
            Else
                m_intTableTotalColumns = 4
                m_intTableTotalRows = 10
            End If
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Grid row i is read from struct i+1, skipping slot 0. The column order here must match
    ''' UpdateStructVer1 and the column numbers used in ValueValidationVer1.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Int32

        If _LevelControl = LevelControl.CM_ByDay Then
            For i = 0 To m_intTableTotalRows - 1
                dg_table.AddData(min_max_level(i + 1).Day, i, 0)
                dg_table.AddData(min_max_level(i + 1).min, i, 1)
                dg_table.AddData(min_max_level(i + 1).max, i, 2)
            Next
        Else
            For i = 0 To m_intTableTotalRows - 1
                dg_table.AddData(min_max_level(i + 1).Day, i, 0)
                dg_table.AddData(min_max_level(i + 1).cold_min, i, 1)
                dg_table.AddData(min_max_level(i + 1).min, i, 2)
                dg_table.AddData(min_max_level(i + 1).max, i, 3)
            Next
        End If
        ' Refreshes help_array after loading, so validation has accepted values to revert to.
        UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        End If
    End Sub
    ''' <summary>
    ''' The inverse of UpdateDataGridVer1, with the same row offset and column order. It copies
    ''' every cell without checking it, so it relies on ValueValidation having run on each edit.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Int32
        If _LevelControl = LevelControl.CM_ByDay Then
            For i = 0 To m_intTableTotalRows - 1
                min_max_level(i + 1).Day = dg_table(i, 0)
                min_max_level(i + 1).min = dg_table(i, 1)
                min_max_level(i + 1).max = dg_table(i, 2)
            Next
        Else
            For i = 0 To m_intTableTotalRows - 1
                min_max_level(i + 1).Day = dg_table(i, 0)
                min_max_level(i + 1).cold_min = dg_table(i, 1)
                min_max_level(i + 1).min = dg_table(i, 2)
                min_max_level(i + 1).max = dg_table(i, 3)
            Next
        End If

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    ''' <summary>
    ''' Checks one edited cell. Blank, non-numeric or out-of-range input is replaced by the
    ''' help_array copy. Accepted input updates help_array, and sometimes also adjusts sibling cells
    ''' so that cold_min &lt;= min &lt;= max holds within the row.
    ''' </summary>
    Public Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim low_limit1 As Object
        Dim high_limit1 As Object
        Dim cell_value As Object
        Dim i As Int32

        low_limit1 = 0      'initial value
        high_limit1 = 0     'initial value
        cell_value = dg_table(row_num, col_num)

        ' Blank input is reverted silently, with no message.
        If cell_value.ToString = "" Then  'if is blank
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If Not CheckMinus(cell_value) Or Not IsNumeric(cell_value) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' In both layouts the min/max range is 1 to 30, and day counts range from 0 to 999.
        If _LevelControl = LevelControl.CM_ByDay Then
            Select Case col_num
                Case 0
                    low_limit1 = 0
                    high_limit1 = 999

                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        ' Captured before help_array is overwritten, so the code can tell whether
                        ' this row previously had no day.
                        Dim old_day As Object = help_array(row_num, 0)
                        help_array(row_num, col_num) = dg_table(row_num, col_num)
                        ' A day of 0 marks an empty row, so its limits are zeroed.
                        If Val(dg_table(row_num, col_num)) = 0 Then
                            For i = 1 To 2
                                dg_table(row_num, i) = 0
                                help_array(row_num, i) = 0
                            Next i
                            Exit Sub
                        End If

                        ' The first row has no earlier row to inherit from, so its limits default
                        ' to 1.
                        If row_num = 0 Then
                            For i = 1 To 2
                                dg_table(row_num, i) = 1
                                help_array(row_num, i) = 1
                            Next i
                            Exit Sub
                        End If

                        ' Searches upward for the nearest earlier row with a positive column 1. If
                        ' nothing is found, the loop leaves i at 0, so row 0 is the fallback
                        ' checked next.
                        For i = row_num - 1 To 1 Step -1
                            If Val(dg_table(i, 1)) > 0 Then
                                Exit For
                            End If
                        Next

                        ' Example: row 3 gets a day while rows 0 to 2 have column 1 equal to 0.
                        ' Then i ends at 0, row 0's column 1 is 0, and row 3's limits become 1.
                        If Val(dg_table(i, 1)) = 0 Then
                            For i = 1 To 2
                                dg_table(row_num, i) = 1
                                help_array(row_num, i) = 1
                            Next i
                            Exit Sub
                        End If

                        ' In the by-day layout, limits are copied from row i only when this row
                        ' had no day before and the row directly above has one. Otherwise the
                        ' existing min and max are kept.
                        If old_day = 0 Then
                            If dg_table(row_num - 1, 0) <> 0 Then
                                For j = 1 To 2
                                    dg_table(row_num, j) = dg_table(i, j)
                                    help_array(row_num, j) = dg_table(i, j)
                                Next
                                Exit Sub

                            End If
                        End If

                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                ' Column 1 is min here. If a new min exceeds max, max is raised to match, so min
                ' never ends above max.
                Case 1
                    low_limit1 = 1
                    high_limit1 = 30
                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        ' Example: min 12 entered while max is 10 makes both 12.
                        If Val(cell_value) > Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = dg_table(row_num, col_num)
                            help_array(row_num, 2) = dg_table(row_num, col_num)
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Exit Sub
                        Else
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub

                ' The lower limit is the row's current min, so a max below min fails the range
                ' check and is reverted.
                Case 2
                    low_limit1 = dg_table(row_num, col_num - 1)
                    high_limit1 = 30

                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        ' Compares against column 1 as a further guard, in case a value passes the
                        ' range check while still below min.
                        If cell_value < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = dg_table(row_num, 1)
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Exit Sub
                        Else
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
            End Select
        Else
            Select Case col_num
                Case 0
                    low_limit1 = 0
                    high_limit1 = 999
                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        help_array(row_num, col_num) = dg_table(row_num, col_num)
                        If Val(dg_table(row_num, col_num)) = 0 Then
                            For i = 1 To 3
                                dg_table(row_num, i) = 0
                                help_array(row_num, i) = 0
                            Next i
                            Exit Sub
                        End If

                        If row_num = 0 Then
                            For i = 1 To 3
                                dg_table(row_num, i) = 1
                                help_array(row_num, i) = 1
                            Next i
                            Exit Sub
                        End If

                        For i = row_num - 1 To 1 Step -1
                            If Val(dg_table(i, 1)) > 0 Then
                                Exit For
                            End If
                        Next

                        If Val(dg_table(i, 1)) = 0 Then
                            For i = 1 To 3
                                dg_table(row_num, i) = 1
                                help_array(row_num, i) = 1
                            Next i
                            Exit Sub
                        End If

                        ' Unlike the by-day branch, any nonzero day entry here copies cold_min,
                        ' min and max from row i, even when the row already had a day.
                        For j = 1 To 3
                            dg_table(row_num, j) = dg_table(i, j)
                            help_array(row_num, j) = dg_table(i, j)
                        Next
                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub

                Case 1
                    low_limit1 = 1
                    high_limit1 = 30
                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        ' In this layout column 1 is cold_min and column 2 is min. Raising
                        ' cold_min above min pulls min up to match, and max too if below it.
                        If Val(cell_value) > Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = dg_table(row_num, col_num)
                            help_array(row_num, 2) = dg_table(row_num, col_num)
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            If Val(cell_value) > Val(dg_table(row_num, 3)) Then
                                dg_table(row_num, 3) = dg_table(row_num, col_num)
                                help_array(row_num, 3) = dg_table(row_num, col_num)
                            End If
                        Else
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                ' Column 2 is min, bounded below by the row's cold_min in column 1.
                Case 2
                    low_limit1 = dg_table(row_num, col_num - 1)
                    high_limit1 = 30
                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        If cell_value < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = dg_table(row_num, 1)
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                ' Column 3 is max, bounded below by the row's min in column 2.
                Case 3
                    low_limit1 = dg_table(row_num, col_num - 1)
                    high_limit1 = 30
                    If CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
                        If cell_value < Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, col_num) = dg_table(row_num, 2)
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        End If
                    Else
                        ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
            End Select
        End If
        ' Reached only for a column that no case above handles. The limits then keep their initial
        ' values of 0 and 0.
        If Not CheckMinMaxValue(cell_value, low_limit1, high_limit1) Then
            ShowMinMaxMsg(Language.Item("PPE_Message3"), low_limit1, high_limit1)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = cell_value
        End If
    End Sub
    ''' <summary>
    ''' Only leading rows with a nonzero day are plotted. Counting stops at the first row whose day
    ''' is 0, so empty rows after it are left off the chart.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim row_num As Int32 = 0
        Dim dt_data As New DataTable
        Dim CurrentRow As Int32

        m_objChart = Nothing

        dt_data = dg_table.GetDataTable.Copy
        For CurrentRow = 0 To dt_data.Rows.Count - 1
            If Not dt_data.Rows.Item(CurrentRow)(0) = 0 Then
                row_num += 1
            Else
                Exit For
            End If
        Next
        ' The chart is built from a copy of the grid's DataTable, so changes to the chart data do
        ' not reach the grid directly. They return only through ChangeChartValues.
        m_objChart = New Chart(dt_data, form_title, row_num, file_path, TableCaption, 4, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        ' The Y axis limit of 30 matches the upper limit enforced by ValueValidationVer1.
        m_objChart.MaxYAxis = 30
        m_objChart.InitializeChart()
        For i As Int32 = 0 To m_objChart.NumberOfSeries - 1
            m_objChart.SeriesFormat(i) = "0"
        Next
        ' Must be set before the handler is attached, because ChangeChartValues reads and writes
        ' my_dt.
        my_dt = dg_table
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf Me.ChangeChartValues
        m_objChart.ShowChart()
        Return True
    End Function
    ''' <summary>
    ''' Syncs a chart mouse edit back into the grid. Chart series i corresponds to grid column i+1,
    ''' since column 0 holds days, and point j corresponds to row j.
    ''' </summary>
    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim obj As Dundas.Charting.WinControl.Chart = DirectCast(sender, Dundas.Charting.WinControl.Chart)
        Dim i As Integer, j As Integer
        Dim change_flag As Boolean = False

        ' Only the first mismatch found is applied, which is enough for a single dragged point.
        For i = 0 To obj.Series.Count - 1
            If obj.Series(i).Enabled = True Then
                With obj.Series(i).Points
                    For j = 0 To .Count - 1
                        With .Item(j).YValues
                            ' The Y value is formatted with the series format ("0") before
                            ' comparing. For example, a point dragged to 12.4 becomes "12" and is
                            ' compared with the cell text.
                            If my_dt(j, i + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", .GetValue(0)) Then
                                my_dt(j, i + 1) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", .GetValue(0))
                                ' Runs the same checks as a typed edit. This may revert the value
                                ' or move other cells in the row, which is why every point is
                                ' rebuilt below.
                                ValueValidation(j, i + 1, my_dt)
                                change_flag = True
                                Exit For
                            End If
                        End With
                    Next
                End With
            End If
            If change_flag Then Exit For
        Next

        ' Rebuilds every point from the grid so the chart shows the validated values, including
        ' any sibling cells that validation adjusted. X is set to j+1.
        For i = 0 To obj.Series.Count - 1
            For j = 0 To obj.Series(i).Points.Count - 1
                Dim point As New Dundas.Charting.WinControl.DataPoint(j + 1, my_dt(j, i + 1))  'Y value should be Double.
                obj.Series(i).Points(j) = point
                ' Redraws only when a value was actually written, avoiding repaints on clicks that
                ' changed nothing.
                If change_flag Then
                    obj.Invalidate()
                End If

            Next

        Next
    End Sub

End Class
