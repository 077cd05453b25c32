' Holds a table of per-day minimum and maximum level settings, kept in an array of structures,
' shown in an editable grid and shown in an editable chart. CopyData moves the array to or from
' the conversion buffer. ConvertDataFromStructureToDataTable copies array elements 1 to 10 into
' grid rows 0 to 9, and UpdateStruct copies them back. The LevelControl property fixes the layout
' everywhere: the by-day modes show Day, min and max, while CM_SoftMin adds the cold_min column
' and enables the set-point button. ValueValidation checks one edited cell and keeps help_array as
' the last accepted copy, and the chart's mouse handler sends dragged points through it as well.
Imports SolnoLio
Imports DalnoMex
Imports System.Windows.Forms

Public Class MinMaxLevelDay
    Inherits cTable

    ''' <summary>
    ''' Eleven elements, indices 0 to 10, while the grid has ten rows.
    ''' </summary>
    Const ARRAY_SIZE As Short = 11

    ''' <summary>
    ''' Shared by every Ver1 method. CopyDataVer1 fills it from index 0, but the grid methods use
    ''' indices 1 to 10, so grid row r always maps to element r + 1 and element 0 is never
    ''' displayed.
    ''' </summary>
    Private min_max_level(ARRAY_SIZE - 1) As MinMaxLevelDay_Struct
    ''' <summary>
    ''' Declared without a type, so it is late-bound: it can hold either a ToolStrip item or a
    ''' Button, and its Enabled property is set through late binding.
    ''' </summary>
    Private set_button
    ''' <summary>
    ''' The grid table most recently passed to LoadChart, kept so that ChangeChartValues can read
    ''' and write its cells after the chart is shown.
    ''' </summary>
    Private my_dt As datagridTable

    ''' <summary>
    ''' Decides the column count, the headers and the validation rules. It must be set before
    ''' SetRowsAndColsNum and PrepareGridForDisplay run, because a mode other than the three tested
    ''' leaves the counts unchanged and makes display return False.
    ''' </summary>
    Property LevelControl As modConsts.LevelControl

    Sub New()
        MyBase.New()
        m_intTableCommandID = 31
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, _
                                         Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_strTableName = Language.Item("Sys_Param_Soft_Level_Header")
    End Sub

    ''' <summary>
    ''' Only table version 1 is converted; any other version leaves both the buffer and the array
    ''' untouched.
    ''' </summary>
    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        Else

        End If
    End Sub

    ''' <summary>
    ''' Walks conv_buf one structure at a time in the direction given. The same myPointer is passed
    ''' to every call, so the buffer layout must follow the field order Day, cold_min, min, max,
    ''' dummy.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim cur As Integer = 0
        Dim myPointer As Integer = 1
        Dim b_read As Integer = m_intTotalTableDataSize
        ' Len of a structure instance gives its stored size, which is used as the loop step. For
        ' example, a total data size of 4 × var_len gives four passes, which fill elements 0 to 3.
        Dim var_len As Integer = Len(min_max_level(1))
        Dim element_number As Integer
        ' element_number only counts passes; the array position is tracked separately by cur.
        For element_number = 1 To b_read Step var_len
            ElementConverterA(conv_buf, min_max_level(cur).Day, data_direction, myPointer)
            ElementConverterA(conv_buf, min_max_level(cur).cold_min, data_direction, myPointer)
            ElementConverterA(conv_buf, min_max_level(cur).min, data_direction, myPointer)
            ElementConverterA(conv_buf, min_max_level(cur).max, data_direction, myPointer)
            ElementConverterA(conv_buf, min_max_level(cur).dummy, data_direction, myPointer)
            cur += 1
        Next
    End Sub

    ''' <summary>
    ''' Version 1 uses the layout below. For other versions the function ends without a Return, so
    ''' it yields the default False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        ' The button must be located first so that the mode branches below can enable or disable
        ' it.
        SetTheSetPointButton(dg_display)
        If _LevelControl = modConsts.LevelControl.CM_ByDay Or _LevelControl = modConsts.LevelControl.CM_ByDayCurve Then
            dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Day").ToString
            dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("MinLevel").ToString
            dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("MaxLevel").ToString
            ' The Day column is formatted as a whole number with no decimals.
            dg_display.ColumnFormat(0) = "{0:0}"
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next

            If set_button IsNot Nothing Then
                ' The set-point button is available only in soft-min mode, so it is switched off
                ' here.
                set_button.Enabled = False
            End If
            Return True
        ElseIf _LevelControl = modConsts.LevelControl.CM_SoftMin Then
            dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Day").ToString
            dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("MinSoft").ToString
            dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("MinLevel").ToString
            dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("MaxLevel").ToString
            dg_display.ColumnFormat(0) = "{0:0}"
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
            If Not set_button Is Nothing Then
                set_button.Enabled = True
            End If
            Return True

        Else
            ' An unrecognised LevelControl yields False, and the headers are left unchanged.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Both modes use ten rows, which matches array elements 1 to 10. The column count depends on
    ''' whether the cold_min column is shown.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            If _LevelControl = modConsts.LevelControl.CM_ByDay Or _LevelControl = modConsts.LevelControl.CM_ByDayCurve Then
                m_intTableTotalColumns = 3
                m_intTableTotalRows = 10

            End If
            If _LevelControl = modConsts.LevelControl.CM_SoftMin Then
                m_intTableTotalColumns = 4
                m_intTableTotalRows = 10
            End If
        Else
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else
        End If

    End Sub

    ''' <summary>
    ''' Fills the grid from elements 1 to 10. By-day modes skip cold_min. UpdateHelpArray then
    ''' records the loaded values, and ValueValidation later reverts to them.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Int32

        If _LevelControl = modConsts.LevelControl.CM_ByDay Or _LevelControl = modConsts.LevelControl.CM_ByDayCurve Then
            For i = 1 To m_intTableTotalRows
                dg_table.AddData(min_max_level(i).Day, i - 1, 0)
                dg_table.AddData(min_max_level(i).min, i - 1, 1)
                dg_table.AddData(min_max_level(i).max, i - 1, 2)
            Next
        ElseIf _LevelControl = modConsts.LevelControl.CM_SoftMin Then
            For i = 1 To m_intTableTotalRows
                dg_table.AddData(min_max_level(i).Day, i - 1, 0)
                dg_table.AddData(min_max_level(i).cold_min, i - 1, 1)
                dg_table.AddData(min_max_level(i).min, i - 1, 2)
                dg_table.AddData(min_max_level(i).max, i - 1, 3)
            Next
        End If
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                      ByRef dg_display As datagridDisplay, _
                                      Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        Else
        End If
    End Sub

    ''' <summary>
    ''' In by-day modes the grid has no cold_min column, so the stored cold_min is kept but never
    ''' left above min. For example, cold_min 8 and a new min of 5 give cold_min 5, while a min of
    ''' 10 leaves 8. dummy is always written as 0.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable)
        Dim i As Int32

        If _LevelControl = modConsts.LevelControl.CM_ByDay Or _LevelControl = modConsts.LevelControl.CM_ByDayCurve Then
            For i = 1 To m_intTableTotalRows
                min_max_level(i).Day = dg_table(i - 1, 0)
                min_max_level(i).min = dg_table(i - 1, 1)
                min_max_level(i).max = dg_table(i - 1, 2)
                If min_max_level(i).min < min_max_level(i).cold_min Then
                    min_max_level(i).cold_min = min_max_level(i).min
                End If
                min_max_level(i).dummy = 0
            Next
        ElseIf _LevelControl = modConsts.LevelControl.CM_SoftMin Then
            For i = 1 To m_intTableTotalRows
                min_max_level(i).Day = dg_table(i - 1, 0)
                min_max_level(i).cold_min = dg_table(i - 1, 1)
                min_max_level(i).min = dg_table(i - 1, 2)
                min_max_level(i).max = dg_table(i - 1, 3)
                min_max_level(i).dummy = 0
            Next
        End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        Else
        End If
    End Sub

    ''' <summary>
    ''' Checks the single cell at row_num, col_num. A rejected value is replaced by help_array's
    ''' last accepted value, and an accepted value is recorded there. Some columns also adjust their
    ''' neighbours to keep Day, min and max consistent.
    ''' </summary>
    Public Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 0
        Dim valueToCheck As Object = dg_table(row_num, col_num)
        Dim i As Integer

        ' An empty cell is reverted without showing a message.
        If valueToCheck.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        ElseIf Not CheckMinus(valueToCheck) Or Not IsNumeric(valueToCheck) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            Dim j As Integer

            If _LevelControl = modConsts.LevelControl.CM_ByDay Or _LevelControl = modConsts.LevelControl.CM_ByDayCurve Then
                Select Case col_num
                    Case 0
                        ' The Day column accepts values from 0 to 999.
                        min = 0 : max = 999
                        If CheckMinMaxValue(valueToCheck, min, max) Then
                            ' A Day of 0 clears the row: its min and max become 0.
                            If Val(dg_table(row_num, col_num)) = 0 Then
                                For i = 1 To 2
                                    dg_table(row_num, i) = 0
                                    help_array(row_num, i) = 0
                                Next
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Else
                                ' In the first row there is no earlier row to copy from, so a day
                                ' entered where the accepted day was 0 starts with levels of 1.
                                If row_num = 0 Then
                                    If help_array(row_num, col_num) = 0 Then
                                        For i = 1 To 2
                                            dg_table(row_num, i) = 1
                                            help_array(row_num, i) = 1
                                        Next
                                    End If
                                Else
                                    ' Searches upward for the nearest earlier row with a nonzero
                                    ' min. If none is found, i ends at 0, which also happens when
                                    ' row_num is 1. For example, rows 0 to 1 with min 5 and 0:
                                    ' editing row 2 passes row 1 and ends on row 0, so its levels
                                    ' are copied.
                                    For i = row_num - 1 To 1 Step -1
                                        If Val(dg_table(i, 1)) > 0 Then
                                            Exit For
                                        End If
                                    Next
                                    ' The row found, or row 0, has min 0, so there are no levels
                                    ' to inherit and this row gets 1 and 1.
                                    If Val(dg_table(i, 1)) = 0 Then
                                        For i = 1 To 2
                                            dg_table(row_num, i) = 1
                                            help_array(row_num, i) = 1
                                        Next
                                    Else
                                        ' Levels are copied only when the day actually changed
                                        ' from its accepted value, so re-entering the same day
                                        ' keeps the row's own min and max.
                                        If Val(dg_table(row_num, col_num)) <> help_array(row_num, col_num) Then
                                            For j = 1 To 2
                                                dg_table(row_num, j) = dg_table(i, j)
                                                help_array(row_num, j) = dg_table(i, j)
                                            Next
                                        End If
                                    End If
                                End If
                                help_array(row_num, col_num) = dg_table(row_num, col_num)

                            End If

                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If


                    Case 1
                        ' Min accepts 1 to 30. If it exceeds the row's max, max is raised to
                        ' match, so max is never below min.
                        min = 1 : max = 30
                        If CheckMinMaxValue(valueToCheck, min, max) Then

                            If Val(valueToCheck) > Val(dg_table(row_num, 2)) Then
                                dg_table(row_num, 2) = dg_table(row_num, col_num)
                                help_array(row_num, 2) = dg_table(row_num, col_num)
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Else
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            End If
                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If
                    Case 2
                        ' Max accepts values from the row's current min up to 30.
                        min = dg_table(row_num, col_num - 1) : max = 30
                        If CheckMinMaxValue(valueToCheck, min, max) Then
                            If valueToCheck < Val(dg_table(row_num, 1)) Then
                                dg_table(row_num, col_num) = dg_table(row_num, 1)
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Else
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            End If
                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If
                    ' Any other column keeps the initial bounds of 0 and 0.
                    Case Else
                        If Not CheckMinMaxValue(valueToCheck, min, max) Then
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = valueToCheck
                        End If
                End Select

            ElseIf _LevelControl = modConsts.LevelControl.CM_SoftMin Then
                Select Case col_num
                    Case 0
                        min = 0 : max = 999
                        If CheckMinMaxValue(valueToCheck, min, max) Then
                            If Val(dg_table(row_num, col_num)) = 0 Then
                                ' Soft-min mode applies the same day rules as the by-day branch,
                                ' but across three level columns.
                                For i = 1 To 3
                                    dg_table(row_num, i) = 0
                                    help_array(row_num, i) = 0
                                Next
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Else
                                If row_num = 0 Then
                                    If help_array(row_num, col_num) = 0 Then
                                        For i = 1 To 3
                                            dg_table(row_num, i) = 1
                                            help_array(row_num, i) = 1
                                        Next
                                    End If
                                Else
                                    For i = row_num - 1 To 1 Step -1
                                        If Val(dg_table(i, 1)) > 0 Then
                                            Exit For
                                        End If
                                    Next
                                    If Val(dg_table(i, 1)) = 0 Then
                                        For i = 1 To 3
                                            dg_table(row_num, i) = 1
                                            help_array(row_num, i) = 1
                                        Next
                                    Else
                                        ' Unlike the by-day branch, levels are copied only when
                                        ' this row's cold_min is still 0, so a row that already
                                        ' has values keeps them.
                                        If Val(dg_table(row_num, 1)) = 0 Then
                                            For j = 1 To 3
                                                dg_table(row_num, j) = dg_table(i, j)
                                                help_array(row_num, j) = dg_table(i, j)
                                            Next
                                        End If
                                    End If
                                End If
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            End If

                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If


                    Case 1
                        ' Cold_min accepts 1 to 30 and pushes min and max up when they are lower.
                        ' For example, cold_min 12 with min 10 and max 11 makes both 12.
                        min = 1 : max = 30
                        If CheckMinMaxValue(valueToCheck, min, max) Then
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                            If Val(valueToCheck) > Val(dg_table(row_num, 2)) Then
                                dg_table(row_num, 2) = dg_table(row_num, col_num)
                                help_array(row_num, 2) = dg_table(row_num, col_num)
                            End If
                            If Val(valueToCheck) > Val(dg_table(row_num, 3)) Then
                                dg_table(row_num, 3) = dg_table(row_num, col_num)
                                help_array(row_num, 3) = dg_table(row_num, col_num)
                            End If
                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If

                    Case 2
                        ' Min is bounded below by cold_min, and a min larger than max raises max
                        ' to it.
                        min = dg_table(row_num, col_num - 1) : max = 30
                        If CheckMinMaxValue(valueToCheck, min, max) Then
                            If valueToCheck > Val(dg_table(row_num, 3)) Then
                                dg_table(row_num, 3) = valueToCheck
                                help_array(row_num, 3) = valueToCheck
                            End If
                            help_array(row_num, col_num) = dg_table(row_num, col_num)
                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If
                    Case 3
                        ' Max is bounded below by min.
                        min = dg_table(row_num, col_num - 1) : max = 30
                        If CheckMinMaxValue(valueToCheck, min, max) Then
                            If valueToCheck < Val(dg_table(row_num, 2)) Then
                                dg_table(row_num, col_num) = dg_table(row_num, 2)
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            Else
                                help_array(row_num, col_num) = dg_table(row_num, col_num)
                            End If
                        Else
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        End If
                    Case Else
                        If Not CheckMinMaxValue(valueToCheck, min, max) Then
                            ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = valueToCheck
                        End If
                End Select
            Else
                ' For any other LevelControl the bounds stay 0 and 0.
                If Not CheckMinMaxValue(valueToCheck, min, max) Then
                    ShowMinMaxMsg(Language.Item("PB_Message5"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    help_array(row_num, col_num) = valueToCheck
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Charts a copy of the grid. The point count is the number of leading rows with a nonzero Day,
    ''' stopping at the first 0.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Dim table As DataTable
        Dim col As Integer
        Dim row As Integer
        m_objChart = Nothing
        table = New DataTable
        col = 0
        table = dg_table.GetDataTable.Copy

        ' For example, Day values 1, 15, 40, 0, 90 give col = 3: the row after the first 0 is not
        ' counted.
        For row = 0 To table.Rows.Count - 1
            If table.Rows(row)(0) <> 0 Then
                col += 1
            Else : Exit For
            End If
        Next

        m_objChart = New ZalviNo.Chart(table, form_title, col, file_path, _
                                           TableCaption, 4, 0)

        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        ' Thirty matches the upper limit that ValueValidation allows for every level column.
        m_objChart.MaxYAxis = 30
        m_objChart.InitializeChart()

        For col = 0 To m_objChart.NumberOfSeries - 1
            ' With the "0" format, every series value is written as a whole number, and
            ' ChangeChartValues compares values in this same format.
            m_objChart.SeriesFormat(col) = "0"
        Next
        my_dt = dg_table

        ' The handler is attached to the chart just created, so dragging a point feeds back into
        ' my_dt.
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues

        m_objChart.ShowChart()
        Return True

    End Function

    ''' <summary>
    ''' On mouse release, finds the first point in an enabled series whose formatted value differs
    ''' from the grid, writes it to the grid and validates it. It then rebuilds every point from the
    ''' grid, so any corrections made by validation show on the chart.
    ''' </summary>
    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim ch As Dundas.Charting.WinControl.Chart = sender
        Dim bIsPointChanged As Boolean = False
        For s = 0 To ch.Series.Count - 1
            If ch.Series(s).Enabled = True Then
                Dim coll As Dundas.Charting.WinControl.DataPointCollection = ch.Series(s).Points
                For i = 0 To coll.Count - 1
                    Dim p As Dundas.Charting.WinControl.DataPoint = coll(i)
                    Dim ys() As Double = p.YValues
                    ' Series s corresponds to grid column s + 1, because column 0 holds the Day
                    ' and is not plotted.
                    If my_dt(i, s + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(s) & "}", ys(0)) Then
                        my_dt(i, s + 1) = String.Format("{0:" & m_objChart.SeriesFormat(s) & "}", ys(0))
                        ValueValidation(i, s + 1, my_dt)
                        bIsPointChanged = True
                        ' Only one changed point is handled per mouse release; the flag then stops
                        ' the outer loop too.
                        Exit For
                    End If

                Next
            End If
            If bIsPointChanged Then Exit For
        Next

        For s = 0 To ch.Series.Count - 1
            For i As Integer = 0 To ch.Series(s).Points.Count - 1

                ' Each point's X value is its row position plus 1, and its Y value is the grid
                ' value after validation.
                Dim newp As New Dundas.Charting.WinControl.DataPoint(i + 1, CType(my_dt.Item(i, s + 1), Double))
                ch.Series(s).Points(i) = newp
                If bIsPointChanged Then
                    ch.Invalidate()

                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' First looks for btnSet on a ToolStrip1 two parents above the grid, then for a cmdSetPoint
    ''' Button on the grid's parent. Any exception from a missing parent, a missing control or a
    ''' failed cast leaves set_button as Nothing, and the callers check for that.
    ''' </summary>
    Private Sub SetTheSetPointButton(ByVal dg_display As datagridDisplay)
        Try
            set_button = CType(dg_display.TheDataGrid.Parent.Parent.Controls("ToolStrip1"), ToolStrip).Items("btnSet")
        Catch ex As Exception
            set_button = Nothing
        End Try
        If set_button Is Nothing Then
            Try
                set_button = CType(dg_display.TheDataGrid.Parent.Controls("cmdSetPoint"), Button)
            Catch ex As Exception
                set_button = Nothing
            End Try
        End If
    End Sub

End Class
