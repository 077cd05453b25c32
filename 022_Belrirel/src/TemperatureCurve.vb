' Lets a user edit a temperature curve of up to ten rows (day, vent, heat, cool, low alarm, high
' alarm) as a grid or as a chart, and exchanges it with the controller through a byte buffer.
' CopyData fills or reads conv_buf from the temp_curve structures. UpdateDataGridVer1 shows the
' structures in the grid and takes a help_array snapshot. ValueValidationVer1 checks each edited
' cell against that snapshot and writes the grid back, and UpdateStructVer1 copies the grid into
' the structures. The chart's mouse handler pushes dragged points through the same validation, so
' chart and grid follow the same rules.
Imports DalnoMex

Public Class TemperatureCurve
    Inherits SolnoLio.cTable

    Const ARRAY_SIZE As Short = 10
    ''' <summary>
    ''' Declared with bounds 0 to ARRAY_SIZE; the grid code uses elements 1 to 10, so grid row i is
    ''' element i + 1.
    ''' </summary>
    Dim temp_curve(ARRAY_SIZE) As TemperatureCurve_Struct
    ''' <summary>
    ''' Set by LoadChart so that ChangeChartValues can write dragged chart values back into the grid
    ''' table.
    ''' </summary>
    Dim my_dt As datagridTable

    Public Sub New()
        m_intTableCommandID = 30
        _ShowColumnsHeader = True
        m_strTableName = "Menu_1_1P"
        enable_send_to = True
        m_boolUseGraph = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim buffer_pos As Integer = 1
        Dim loop_num As Integer
        Dim current_ele As Integer = 0
        Dim dont_copy_before_send As Boolean
        Dim temp_len As Integer

        ' A fresh buffer of the full table size is allocated only when sending; in the other
        ' direction the existing conv_buf contents are parsed into the structures.
        dont_copy_before_send = data_direction = DataDirection.ToPeripheralArray
        If dont_copy_before_send Then
            ReDim conv_buf(m_intTotalTableDataSize)
        End If

        ' One pass of the loop handles one record, so the step is the record length; for example,
        ' a table size of 120 with a 12-byte record gives 10 passes.
        temp_len = Len(temp_curve(1))
        For loop_num = 1 To m_intTotalTableDataSize Step temp_len
            'this next copies perform the data conversion

            ElementConverter(conv_buf, temp_curve(current_ele).Day, data_direction, buffer_pos, IsBigEndian)
            ElementConverter(conv_buf, temp_curve(current_ele).Vent, data_direction, buffer_pos, IsBigEndian)
            ElementConverter(conv_buf, temp_curve(current_ele).Heat, data_direction, buffer_pos, IsBigEndian)
            ElementConverter(conv_buf, temp_curve(current_ele).Cool, data_direction, buffer_pos, IsBigEndian)
            ElementConverter(conv_buf, temp_curve(current_ele).Lo_Alarm, data_direction, buffer_pos, IsBigEndian)
            ElementConverter(conv_buf, temp_curve(current_ele).Hi_Alarm, data_direction, buffer_pos, IsBigEndian)

            current_ele = current_ele + 1
        Next
        current_ele = 0
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' Only version 1 is handled; for any other version the function returns False by default.
        If table_version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_num As Integer

        Try
            dg_display.CaptionText = m_strTableCaption
            'set columns alignment
            For col_num = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(col_num) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                ' Header texts come from the language keys PPE_Temp_Curve0 to PPE_Temp_Curve5, one
                ' for each column index.
                dg_display.TheDataGrid.Columns.Item(col_num).HeaderText = Language.Item("PPE_Temp_Curve" & col_num).ToString
            Next
            'set columns format
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.0}"
            dg_display.ColumnFormat(2) = "{0:0.0}"
            dg_display.ColumnFormat(3) = "{0:0.0}"
            dg_display.ColumnFormat(4) = "{0:0.0}"
            dg_display.ColumnFormat(5) = "{0:0.0}"
            DisplayDataGridVer1 = True
        Catch ex As Exception
            ' A failure is logged with the controller and command IDs, and False tells the caller
            ' the grid was not prepared.
            WriteErrorToFile("TemperatureCurve", "DisplayDataGridVer1", m_intControllerID, m_intTableCommandID, ex.ToString)
            DisplayDataGridVer1 = False
        End Try
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If table_version = 1 Then
            ' Ten rows, matching grid rows 0 to 9 to structure elements 1 to 10.
            m_intTableTotalRows = ARRAY_SIZE
            m_intTableTotalColumns = 6
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If table_version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(temp_curve(i + 1).Day, i, 0)
            ' Temperatures go through TempToView for display, but the day value is shown
            ' unconverted.
            dg_table.AddData(TempToView(temp_curve(i + 1).Vent), i, 1)
            dg_table.AddData(TempToView(temp_curve(i + 1).Heat), i, 2)
            dg_table.AddData(TempToView(temp_curve(i + 1).Cool), i, 3)
            dg_table.AddData(TempToView(temp_curve(i + 1).Lo_Alarm), i, 4)
            dg_table.AddData(TempToView(temp_curve(i + 1).Hi_Alarm), i, 5)
        Next
        ' The snapshot taken here is the "previous value" that ValueValidation restores after a
        ' rejected edit.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If table_version = 1 Then
            UpdateStructVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            temp_curve(i + 1).Day = dg_table(i, 0, -1)
            ' CSng converts the cell text before TempToTransmit turns the displayed value back
            ' into the transmitted form; this is the reverse of UpdateDataGridVer1.
            temp_curve(i + 1).Vent = TempToTransmit(CSng(dg_table(i, 1, -1)))
            temp_curve(i + 1).Heat = TempToTransmit(CSng(dg_table(i, 2, -1)))
            temp_curve(i + 1).Cool = TempToTransmit(CSng(dg_table(i, 3, -1)))
            temp_curve(i + 1).Lo_Alarm = TempToTransmit(CSng(dg_table(i, 4, -1)))
            temp_curve(i + 1).Hi_Alarm = TempToTransmit(CSng(dg_table(i, 5, -1)))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If table_version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num, -1)
        Dim i As Integer

        ' Clearing a cell puts back its last accepted value rather than leaving it empty.
        If new_val.ToString = String.Empty Then 'restores previous value
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
            Exit Sub
        End If

        If (Not CheckMinus(new_val) Or Not IsNumeric(new_val)) Then 'minus sign is not aloud
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'restores previous value
            Exit Sub
        End If

        Select Case col_num
            Case 0
                min = 0
                max = 999
                ' A day of 0 clears the whole row in both the grid and the snapshot; the value 0
                ' then goes on to the range check after the Select, which accepts it.
                If new_val = 0 Then
                    'reset values for all columns
                    For i = 0 To m_intTableTotalColumns - 1
                        dg_table(row_num, i, -1) = 0
                        help_array(row_num, i) = 0
                    Next
                End If
            Case 1
                min = TempToView(0.5)
                max = TempToView(50)
                ' Range for vent is TempToView(0.5) to TempToView(50), the same ceiling the chart
                ' uses for its Y axis.
                If CheckMinMaxValue(new_val, min, max) Then
                    ' Changing vent pulls the other temperatures with it, so that heat and low
                    ' alarm stay at or below vent and cool and high alarm stay at or above it. For
                    ' example, vent 20 with heat 22 and cool 18 sets both heat and cool to 20.
                    If Val(new_val) < Val(dg_table(row_num, 2, -1)) Then
                        dg_table(row_num, 2, -1) = new_val
                        help_array(row_num, 2) = new_val
                    End If
                    If Val(new_val) > Val(dg_table(row_num, 3, -1)) Then
                        dg_table(row_num, 3, -1) = new_val
                        help_array(row_num, 3) = new_val
                    End If
                    If Val(new_val) < Val(dg_table(row_num, 4, -1)) Then
                        dg_table(row_num, 4, -1) = new_val
                        help_array(row_num, 4) = new_val
                    End If
                    If Val(new_val) > Val(dg_table(row_num, 5, -1)) Then
                        dg_table(row_num, 5, -1) = new_val
                        help_array(row_num, 5) = new_val
                    End If
                    help_array(row_num, col_num) = new_val
                    Exit Sub
                Else
                    ShowMinMaxMsg(CStr(Language.Item("PPE_Message3")), min, max)
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num) 'restores previous value
                End If
                Exit Sub
            Case 2, 4
                min = TempToView(0.5)
                ' Heat and low alarm are bounded above by the row's current vent value, so they
                ' can never be set above it.
                max = dg_table(row_num, 1, -1)
                If CheckMinMaxValue(new_val, min, max) Then
                    ' A value that passed the range check but is still above vent is rejected
                    ' without a message, and the old value is put back.
                    If Val(new_val) > Val(dg_table(row_num, 1, -1)) Then
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                    help_array(row_num, col_num) = new_val
                Else
                    ShowMinMaxMsg(CStr(Language.Item("PPE_Message3")), min, max)
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                End If
                Exit Sub
            Case 3, 5
                ' Cool and high alarm are bounded below by the row's vent value and above by the
                ' fixed ceiling.
                min = dg_table(row_num, 1, -1)
                max = TempToView(50)
                If CheckMinMaxValue(new_val, min, max) Then
                    If Val(new_val) < Val(dg_table(row_num, 1, -1)) Then
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If
                    help_array(row_num, col_num) = new_val
                Else
                    ShowMinMaxMsg(CStr(Language.Item("PPE_Message3")), min, max)
                    dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                End If
                Exit Sub
        End Select

        ' Only column 0 gets here, because every other case exits inside the Select.
        If CheckMinMaxValue(new_val, min, max) Then
            help_array(row_num, col_num) = new_val
        Else
            ShowMinMaxMsg(CStr(Language.Item("PPE_Message3")), min, max)
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        End If
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        m_objChart = Nothing
        Dim convert_dt As DataTable = New DataTable
        Dim num_of_series As Integer = 0
        Dim i As Integer
        convert_dt = dg_table.GetDataTable.Copy
        ' Counts the leading run of rows whose day values strictly increase; counting stops at the
        ' first row that is not greater than the one before. For example, days 1, 4, 9, 0 give 3.
        For i = 0 To convert_dt.Rows.Count - 1
            If i = 0 Then
                num_of_series = num_of_series + 1
            ElseIf Val(convert_dt.Rows(i)(0)) > Val(convert_dt.Rows(i - 1)(0)) Then
                num_of_series = num_of_series + 1
            Else
                Exit For
            End If
        Next
        ' The chart is built from a copy of the grid's table, so drawing it does not change the
        ' grid data.
        m_objChart = New ZalviNo.Chart(convert_dt, form_title, num_of_series, file_path, TableCaption, 2)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        m_objChart.MaxYAxis = TempToView(50)
        m_objChart.InitializeChart()
        ' Every series is shown with one decimal place, and ChangeChartValues uses the same format
        ' to compare chart points with grid cells.
        For i = 0 To m_objChart.NumberOfSeries - 1
            m_objChart.SeriesFormat(i) = "0.0"
        Next
        my_dt = dg_table
        ' The handler is attached to the newly created chart, and mouse releases on it become grid
        ' edits.
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf Me.ChangeChartValues
        m_objChart.ShowChart()
        Return True
    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim mychart As Dundas.Charting.WinControl.Chart = sender
        Dim CellChange As Boolean = False
        Dim series As Dundas.Charting.WinControl.DataPointCollection
        Dim data_point As Dundas.Charting.WinControl.DataPoint
        Dim point_num, ser_index, i As Integer
        Dim y_values() As Double
        For ser_index = 0 To mychart.Series.Count - 1
            If mychart.Series(ser_index).Enabled Then
                series = mychart.Series(ser_index).Points
                For point_num = 0 To series.Count - 1
                    data_point = series(point_num)
                    y_values = data_point.YValues
                    ' Series n maps to grid column n + 1, because column 0 holds the day. A point
                    ' counts as changed only when its value, formatted the same way as the series,
                    ' differs from the cell text.
                    If my_dt(point_num, ser_index + 1, -1) <> String.Format("{0:" & m_objChart.SeriesFormat(ser_index) & "}", y_values(0)) Then
                        my_dt(point_num, ser_index + 1, -1) = String.Format("{0:" & m_objChart.SeriesFormat(ser_index) & "}", y_values(0))
                        ' Each changed cell goes through the normal validation, which may clamp
                        ' it, restore it or adjust the other temperatures in the row.
                        ValueValidation(point_num, ser_index + 1, my_dt)
                        CellChange = True
                    End If
                Next
            End If
            ' The scan stops after the first series that holds a change, so one mouse release
            ' applies the edits of only one series.
            If CellChange Then
                Exit For
            End If
        Next
        ' All points are then reloaded from the grid, so the chart shows whatever validation kept,
        ' including any restored values or adjusted values in the row.
        For i = 0 To mychart.Series.Count - 1
            For point_num = 0 To mychart.Series.Item(i).Points.Count - 1
                mychart.Series.Item(i).Points.Item(point_num).YValues(0) = CDbl(my_dt(point_num, i + 1, -1))
            Next
        Next
        ' The chart is redrawn only when a cell actually changed.
        If CellChange Then
            mychart.Invalidate()
        End If
    End Sub
End Class
