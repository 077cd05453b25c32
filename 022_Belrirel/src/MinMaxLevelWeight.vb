' Maps between a raw byte buffer and ten day-keyed rows, each with one or two scaled values and a
' count, in a weight or flex mode chosen by m_enumLevelControl. CopyData moves bytes between
' conv_buf and the structure array. ConvertDataFromStructureToDataTable fills the grid from array
' elements 1 to 10 with a unit conversion for display, and UpdateStruct writes the grid back with
' the inverse conversion. ValueValidation checks each edited cell against per-column limits,
' restores the help_array snapshot on bad input and spreads changes to other columns of the row.
' LoadChart plots the rows and keeps the grid so that points dragged on the chart go back through
' the same validation.
Option Explicit On
Imports DalnoMex.Utilities
Imports DalnoMex.MyEnums
Imports DalnoMex.MyStrings
Imports SolnoLio.cPlatinumTable
Imports DalnoMex


Public Class MinMaxLevelWeight
    Inherits SolnoLio.cPlatinumTable

    Private Const ARRAY_SIZE As Short = 11
    ''' <summary>
    ''' Element 0 is filled by CopyData but never shown; grid row i always maps to element i + 1.
    ''' </summary>
    Private min_max_level(ARRAY_SIZE - 1) As MinMaxLevelWeight_Struct
    ''' <summary>
    ''' Grid handed to LoadChart, kept so the chart's MouseUp handler can write dragged values back
    ''' into it.
    ''' </summary>
    Dim my_dt As datagridTable


    Sub New()
        m_intTableCommandID = 33

        '*******************************************
        '*                                         *
        '*  Initialize Paltinum Min/Max Weight     *
        '*                                         *
        '*******************************************
        For i = 0 To ARRAY_SIZE - 1
            min_max_level(i).Initialize()
        Next

        _ShowColumnsHeader = True
        enable_send_to = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The mode picks the caption key; every mode other than weight is handled as flex, here
        ' and in the methods below.
        If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
            m_strUpperInfoLabelText = CStr(Language("PPE_Min_Max_Weight"))
            m_strTableCaption = m_strUpperInfoLabelText
        Else
            m_strUpperInfoLabelText = CStr(Language("PPE_Min_Max_Flex"))
            m_strTableCaption = m_strUpperInfoLabelText
        End If

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim j, k As Integer
        j = 1
        k = 0
        ' Records are read in struct_len-sized strides, so the loop runs the data size divided by
        ' struct_len times, rounded up; for example, three records' worth of bytes fills elements
        ' 0, 1 and 2.
        Dim array_bound As Integer = m_intTotalTableDataSize
        Dim struct_len As Integer = Len((min_max_level(1)))
        For i = 1 To array_bound Step struct_len
            ' j is the buffer position shared by all field conversions, starting at 1; the order
            ' of these five calls fixes the record layout in conv_buf, so it must not be
            ' reordered.
            Utilities.ElementConverter(conv_buf, min_max_level(k).Day, data_direction, j, IsBigEndian)

            Utilities.ElementConverter(conv_buf, min_max_level(k).Cfm_Lb(0), data_direction, j, IsBigEndian)

            Utilities.ElementConverter(conv_buf, min_max_level(k).Cfm_Lb(1), data_direction, j, IsBigEndian)

            Utilities.ElementConverter(conv_buf, min_max_level(k).max, data_direction, j, IsBigEndian)

            Utilities.ElementConverter(conv_buf, min_max_level(k).dummy, data_direction, j, IsBigEndian)
            k = k + 1
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim col_num As Integer

        ' set columns names
        For i = 0 To m_intTableTotalColumns - 1
            ' Header keys are built from the numeric mode value and the column index, so each mode
            ' needs its own set of language entries, one per column.
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PPE_Min_Max" & Val(m_enumLevelControl) & "_" & CStr(i)).ToString()
        Next i

        ' Weight mode shows one value column with one decimal place; flex shows two. The day and
        ' count columns are whole numbers.
        If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.0}"
            dg_display.ColumnFormat(2) = "{0:0}"
            For col_num = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
            Next col_num
            Return True
        Else
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.0}"
            dg_display.ColumnFormat(2) = "{0:0.0}"
            dg_display.ColumnFormat(3) = "{0:0}"
            For col_num = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(col_num) = DataGridViewContentAlignment.MiddleCenter
            Next col_num
            Return True
        End If
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then

            ' Both modes use ten rows, matching elements 1 to 10; flex adds a column for the
            ' second value.
            If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
                m_intTableTotalColumns = 3
                m_intTableTotalRows = 10
            Else
                m_intTableTotalColumns = 4
                m_intTableTotalRows = 10
            End If

        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer
        If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
            For i = 0 To m_intTableTotalRows - 1
                dg_table.AddData(min_max_level(i + 1).Day, i, 0)
                ' Weight mode shows only Cfm_Lb(1); Cfm_Lb(0) stays in the structure and is
                ' changed only through validation of column 1.
                dg_table.AddData(Min_Max_View(min_max_level(i + 1).Cfm_Lb(1)), i, 1)
                dg_table.AddData(min_max_level(i + 1).max, i, 2)
            Next i
        Else
            For i = 0 To m_intTableTotalRows - 1
                dg_table.AddData(min_max_level(i + 1).Day, i, 0)
                dg_table.AddData(Min_Max_View(min_max_level(i + 1).Cfm_Lb(0)), i, 1)
                dg_table.AddData(Min_Max_View(min_max_level(i + 1).Cfm_Lb(1)), i, 2)
                dg_table.AddData(min_max_level(i + 1).max, i, 3)
            Next i
        End If

        ' Snapshots the freshly filled grid into help_array, which ValueValidation uses to restore
        ' cells after rejected input.
        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Integer
        If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
            For i = 0 To m_intTableTotalRows - 1
                ' CShort and CByte raise an exception on values out of their range; the column
                ' limits in ValueValidation (999 and 30) keep edited cells inside them.
                min_max_level(i + 1).Day = CShort(dg_table(i, 0))
                min_max_level(i + 1).Cfm_Lb(1) = Min_Max_Transmit(CSng(dg_table(i, 1)))
                min_max_level(i + 1).max = CByte(dg_table(i, 2))
            Next i
        Else
            For i = 0 To m_intTableTotalRows - 1
                min_max_level(i + 1).Day = CShort(dg_table(i, 0))
                min_max_level(i + 1).Cfm_Lb(0) = Min_Max_Transmit(CSng(dg_table(i, 1)))
                min_max_level(i + 1).Cfm_Lb(1) = Min_Max_Transmit(CSng(dg_table(i, 2)))
                min_max_level(i + 1).max = CByte(dg_table(i, 3))
            Next i
        End If

    End Sub

    ''' <summary>
    ''' Converts a stored value to display units by dividing by 1.699 for lb capacity and by 2.206
    ''' for in_lb weight; with both set, a stored 37.48 shows as about 10.0.
    ''' </summary>
    Private Function Min_Max_View(ByVal value As Single) As Single
        If capacity_unit = CapcityUnits.lb Then value /= 1.699
        If weight_unit = WeightUnits.in_lb Then value /= 2.206
        Return value
    End Function

    ''' <summary>
    ''' Inverse of Min_Max_View: 10 becomes 16.99 with lb capacity, then about 37.48 if in_lb is
    ''' also set; a round trip matches only up to Single rounding.
    ''' </summary>
    Public Function Min_Max_Transmit(ByVal value As Single) As Single
        If capacity_unit = CapcityUnits.lb Then value *= 1.699
        If weight_unit = WeightUnits.in_lb Then value *= 2.206
        Return value
    End Function

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then ValueValidationVer1(row_num, col_num, dg_table)

    End Sub

    Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim mymin As Object = 0
        Dim mymax As Object = 0
        Dim cell_value As Object = dg_table(row_num, col_num)
        Dim ii As Integer
        ' An emptied cell is restored from the snapshot rather than validated.
        If cell_value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' Non-numeric text, or a value CheckMinus rejects, is also restored silently, with no
            ' message.
            If CheckMinus(cell_value) = False Or Not IsNumeric(cell_value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
                    Select Case col_num
                        Case 0
                            mymin = 0
                            mymax = 999
                            If CheckMinMaxValue(cell_value, mymin, mymax) = True Then
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                                ' A day of 0 marks the row as unused, so its other columns are
                                ' cleared in both the grid and the snapshot.
                                If Val(dg_table(row_num, col_num)) = 0 Then 'if day = 0 cfm_lb=0 and max=0
                                    For ii = 1 To 2
                                        dg_table(row_num, ii) = 0
                                        help_array(row_num, ii) = 0
                                    Next ii
                                Else  ' if day > 001 min_max_level(previous row).cfm_lb = min_max_level(row-1).cfm_lb and max = max
                                    ' The first row has no row above it to copy from, so its other
                                    ' columns start at 1.
                                    If row_num = 0 Then
                                        For ii = 1 To 2
                                            dg_table(row_num, ii) = 1
                                            help_array(row_num, ii) = 1
                                        Next ii

                                    Else
                                        ' Searches upward for the nearest row with a positive
                                        ' column 1 value. If none is found, the loop ends with ii
                                        ' = 0, so row 0 is tested next; for row_num = 1 the loop
                                        ' body never runs and ii is already 0.
                                        For ii = row_num - 1 To 1 Step -1
                                            If Val(dg_table(ii, 1)) > 0 Then Exit For
                                        Next ii

                                        ' If no earlier row has a value, the columns default to 1;
                                        ' otherwise the found row's columns are copied.
                                        If Val(dg_table(ii, 1)) = 0 Then
                                            For ii = 1 To 2
                                                dg_table(row_num, ii) = 1
                                                help_array(row_num, ii) = 1
                                            Next ii
                                        Else
                                            For jj = 1 To 2
                                                dg_table(row_num, jj) = dg_table(ii, jj)
                                                help_array(row_num, jj) = dg_table(ii, jj)
                                            Next jj
                                        End If
                                    End If
                                End If
                            Else
                                ShowMinMaxMsg(CStr(Language("PPE_Message3")), mymin, mymax)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                            End If
                            ' Column 0 is finished here, so the general range check at the end
                            ' never runs for the day column.
                            Exit Sub
                        Case 1
                            mymin = 1
                            mymax = 99.9
                            ' The typed value is compared in stored units, and Cfm_Lb(0) in the
                            ' structure is lowered to it when smaller, so it never stays above the
                            ' edited value. This happens before the range check below, even if
                            ' that check later rejects the value.
                            If Min_Max_Transmit(CSng(Val(cell_value))) < min_max_level(row_num + 1).Cfm_Lb(0) Then min_max_level(row_num + 1).Cfm_Lb(0) = Min_Max_Transmit(CSng(Val(cell_value)))
                        Case 2
                            mymin = 1
                            mymax = 30
                        Case Else
                    End Select
                Else
                    Select Case col_num
                        Case 0
                            mymin = 0
                            mymax = 999
                            If CheckMinMaxValue(cell_value, mymin, mymax) = True Then
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                                If Val(dg_table(row_num, col_num)) = 0 Then 'if day = 0 cfm_lb=0 and max=0
                                    For ii = 1 To 3
                                        dg_table(row_num, ii) = 0
                                        help_array(row_num, ii) = 0
                                    Next ii
                                Else  ' if day > 001 min_max_level(previous row).cfm_lb = min_max_level(row-1).cfm_lb and max = max
                                    If row_num = 0 Then
                                        For ii = 1 To 3
                                            dg_table(row_num, ii) = 1
                                            help_array(row_num, ii) = 1
                                        Next ii

                                    Else
                                        ' Same upward search as in weight mode, but the copy below
                                        ' also takes the count column from the found row.
                                        For ii = row_num - 1 To 1 Step -1
                                            If Val(dg_table(ii, 1)) > 0 Then Exit For
                                        Next ii
                                        If Val(dg_table(ii, 1)) = 0 Then
                                            For ii = 1 To 3
                                                dg_table(row_num, ii) = 1
                                                help_array(row_num, ii) = 1
                                            Next ii
                                        Else
                                            For jj = 1 To 3
                                                dg_table(row_num, jj) = dg_table(ii, jj)
                                                help_array(row_num, jj) = dg_table(ii, jj)
                                            Next jj
                                        End If
                                    End If
                                End If
                            Else
                                ShowMinMaxMsg(CStr(Language("PPE_Message3")), mymin, mymax)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                            End If
                            Exit Sub
                        Case 1
                            mymin = 0
                            mymax = 99.9
                            If CheckMinMaxValue(cell_value, mymin, mymax) = True Then
                                ' Keeps column 1 no higher than column 2: entering 40 when column
                                ' 2 holds 25 raises column 2 to 40 as well.
                                If Val(cell_value) > Val(dg_table(row_num, 2)) Then
                                    dg_table(row_num, 2) = dg_table(row_num, col_num)
                                    help_array(row_num, 2) = dg_table(row_num, col_num)
                                    help_array(row_num, col_num) = dg_table(row_num, col_num)
                                Else
                                    help_array(row_num, col_num) = dg_table(row_num, col_num)
                                End If
                            Else
                                ShowMinMaxMsg(CStr(Language("PPE_Message3")), mymin, mymax)
                                dg_table(row_num, col_num) = help_array(row_num, col_num)
                            End If
                            Exit Sub
                        Case 2
                            ' The lower limit for column 2 is the row's column 1 value, so the
                            ' pair stays ordered from both sides.
                            mymin = dg_table(row_num, col_num - 1)
                            mymax = 99.9
                        Case 3
                            mymin = 1
                            mymax = 30
                        Case Else
                    End Select

                End If
                ' Any other column number leaves both limits at 0, so only 0 passes this check.
                If CheckMinMaxValue(cell_value, mymin, mymax) = False Then
                    ShowMinMaxMsg(CStr(Language("PPE_Message3")), mymin, mymax)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    ' The accepted value becomes the new restore point for this cell.
                    help_array(row_num, col_num) = cell_value
                End If

            End If
        End If
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim tmp_dt As New DataTable
        Dim rows_num As Integer = 0
        m_objChart = Nothing


        ' Works on a copy so the chart cannot change the grid's table directly; edits come back
        ' only through ChangeChartValues.
        tmp_dt = dg_table.GetDataTable.Copy

        ' Only the leading rows with a nonzero day are plotted; the first unused row ends the
        ' count even if later rows have values.
        For i = 0 To tmp_dt.Rows.Count - 1
            If tmp_dt.Rows(i).Item(0) <> 0 Then
                rows_num = rows_num + 1
            Else
                Exit For
            End If
        Next

        m_objChart = New ZalviNo.Chart(tmp_dt, form_title, rows_num, file_path, TableCaption, 6, 0)
        m_objChart.Language = CType(LangCollection, MyCol)
        m_objChart.AllowUpdateChart = True
        ' Matches the 99.9 upper limit of the value columns in ValueValidation.
        m_objChart.MaxYAxis = 99.9
        m_objChart.InitializeChart()

        If m_enumLevelControl = eBaseChartType.STR_MIN_MAX_WEIGHT Then
            ' Series x shows grid column x + 1, so these formats follow the column formats set in
            ' DisplayDataGridVer1.
            m_objChart.SeriesFormat(0) = "0.0"
            m_objChart.SeriesFormat(1) = "0"

        Else
            m_objChart.SeriesFormat(0) = "0.0"
            m_objChart.SeriesFormat(1) = "0.0"
            m_objChart.SeriesFormat(2) = "0"

        End If

        my_dt = dg_table
        ' A new chart is built on each call, and this handler is attached to it.
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues
        m_objChart.ShowChart()

        Return True

    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim cht = DirectCast(sender, Dundas.Charting.WinControl.Chart)
        Dim change_on As Boolean = False
        ' Checks if data has changed
        For x = 0 To cht.Series.Count - 1
            ' Finds the first point whose value, formatted like its series, differs from the grid
            ' text; only that one edit is applied per mouse release.
            If cht.Series(x).Enabled = True Then
                Dim datap As Dundas.Charting.WinControl.DataPointCollection = cht.Series(x).Points
                For i = 0 To datap.Count - 1
                    'Goes through all points
                    Dim point = datap(i)
                    Dim zvalues() As Double = point.YValues
                    If my_dt(i, x + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(x) & "}", zvalues(0)) Then
                        my_dt(i, x + 1) = String.Format("{0:" & m_objChart.SeriesFormat(x) & "}", zvalues(0))
                        ' The dragged value goes through normal cell validation, which may reject
                        ' it or change other columns of the row.
                        ValueValidation(i, x + 1, my_dt)
                        change_on = True
                        ' Stops the inner scan; the outer loop then stops on change_on, so a
                        ' second moved point is ignored until the next release.
                        Exit For
                    End If
                Next
            End If
            If change_on Then Exit For
        Next
        ' Rebuilds every point from the grid, with X = row + 1, so that rejected values and
        ' changes to other columns appear on the chart; the redraw happens only if something
        ' changed.
        For i = 0 To cht.Series.Count - 1
            ' updates all series after changes
            For j = 0 To cht.Series(i).Points.Count - 1
                ' updates all points after changes
                Dim dp As New Dundas.Charting.WinControl.DataPoint(j + 1, CDbl(my_dt(j, i + 1)))

                cht.Series(i).Points(j) = dp
                If change_on Then cht.Invalidate()
            Next
        Next

    End Sub
End Class
 'End of Class MinMaxLevelWeight
'End of Namespace Belrirel
