''' <summary>
''' Keeps a 16-element array of temperature-curve records and moves them between a raw byte buffer,
''' an editable grid and a chart. Each record holds a day, set points and alarm limits. CopyData
''' packs or unpacks conv_buf. ConvertDataFromStructureToDataTable fills the grid from the records,
''' and UpdateStruct writes grid edits back. ValueValidation checks each edited cell against fixed
''' ranges and the row's vent value, and undoes a rejected edit by copying the cell back from
''' help_array. The grid has six columns when m_enumVentMode is PRECISION and four otherwise, and
''' work is done only for table versions 5 and 69.
''' </summary>
Public Class TemperatureCurve
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Used as an upper bound, so temp_curve gets 16 elements (indices 0 to 15), while the grid
    ''' gets 15 rows from this same value.
    ''' </summary>
    Const ARRAY_SIZE As Short = 15
    Dim temp_curve(ARRAY_SIZE) As TemperatureCurve_Struct
    ''' <summary>
    ''' The grid table that LoadChart last received, kept so the chart's mouse handler can write
    ''' dragged values into it and validate them there.
    ''' </summary>
    Dim my_dt As DalnoMex.datagridTable

    Public Sub New()

        m_intTableCommandID = 29
        _ShowColumnsHeader = True
        enable_send_to = True
        ' The record size comes from the structure itself, so it follows any change to the fields
        ' of TemperatureCurve_Struct.
        m_intRecordSize = Len(temp_curve(0))
        m_boolUseGraph = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)

        ' Versions 5 and 69 share one byte layout. Any other version leaves both the buffer and
        ' the records untouched.
        If (Table_Version = 5) Or (Table_Version = 69) Then
            CopyDataVer5(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DalnoMex.DataDirection)

        Dim k As Integer = 0
        Dim i As Integer
        Dim creation_step As Integer

        ' Only packing rebuilds the buffer. ReDim with upper bound m_intTotalTableDataSize gives
        ' one more byte than that size, and the loop below starts writing at index 1, so index 0
        ' is never touched here.
        If data_direction = DalnoMex.DataDirection.structtobyte Then
            ReDim conv_buf(m_intTotalTableDataSize)
        End If

        ' The stride is one record's length. The field offsets 0, 2, 6, 10, 14 and 18 leave 2
        ' bytes for Day and 4 for each later field. With a 22-byte record, record k would start at
        ' buffer index 1 + 22*k.
        creation_step = Len(temp_curve(1))

        ' k walks the records from 0 in step with i, so each buffer slice maps to one array
        ' element in the same direction for packing and unpacking.
        For i = 1 To m_intTotalTableDataSize Step creation_step
            DalnoMex.Utilities.ElementConverter(conv_buf, temp_curve(k).Day, data_direction, i)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp_curve(k).Vent, data_direction, i + 2)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp_curve(k).Heat, data_direction, i + 6)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp_curve(k).Cool, data_direction, i + 10)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp_curve(k).Lo_Alarm, data_direction, i + 14)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp_curve(k).Hi_Alarm, data_direction, i + 18)

            k += 1
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Any version other than 5 or 69 falls through and returns the Boolean default, False.
        If (Table_Version = 5) Or (Table_Version = 69) Then
            Return DisplayDataGridVer5(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer5(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Integer

        dg_display.CaptionText = m_strTableCaption

        ' Every column is centred, so m_intTableTotalColumns must already match the mode-dependent
        ' count set by SetRowsAndColsNum.
        For i = 0 To (m_intTableTotalColumns - 1)
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' The column order set here (day, vent, heat, cool, low alarm, high alarm) must match the
        ' indices used by UpdateDataGridVer5, UpdateStructVer5 and the validators.
        If m_enumVentMode = DalnoMex.VentMode.PRECISION Then
            ' Day
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day").ToString
            ' Vent
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Temp_Curve1").ToString
            ' Heat
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Temp_Curve2").ToString
            ' Cool
            dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Temp_Curve3").ToString
            ' Lo Alarm
            dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_Temp_Curve4").ToString
            ' Hi Alarm
            dg_display.TheDataGrid.Columns(5).HeaderText = Language("PP_Temp_Curve5").ToString


            ' Day is shown as a whole number and every temperature with one decimal, the same
            ' "0.0" pattern the chart series use.
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.0}"
            dg_display.ColumnFormat(2) = "{0:0.0}"
            dg_display.ColumnFormat(3) = "{0:0.0}"
            dg_display.ColumnFormat(4) = "{0:0.0}"
            dg_display.ColumnFormat(5) = "{0:0.0}"
        Else
            ' Day
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day").ToString
            ' Vent
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Temp_CurveS1").ToString
            ' Lo Alarm
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_Temp_Curve4").ToString
            ' Hi Alarm
            dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Temp_Curve5").ToString


            ' Four columns only: day, vent, low alarm and high alarm. Heat and cool are neither
            ' shown nor edited in this mode.
            dg_display.ColumnFormat(0) = "{0:0}"
            dg_display.ColumnFormat(1) = "{0:0.0}"
            dg_display.ColumnFormat(2) = "{0:0.0}"
            dg_display.ColumnFormat(3) = "{0:0.0}"
        End If

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If (Table_Version = 5) Or (Table_Version = 69) Then
            ' All 15 rows are always shown. The column count set here drives the loops that centre
            ' columns and that clear a row when its day is set to 0.
            m_intTableTotalRows = ARRAY_SIZE
            If m_enumVentMode = DalnoMex.VentMode.PRECISION Then
                m_intTableTotalColumns = 6
            Else
                m_intTableTotalColumns = 4
            End If
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If (Table_Version = 5) Or (Table_Version = 69) Then
            UpdateDataGridVer5(dg_table)
        End If

    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer

        ' Grid row r is filled from temp_curve(r + 1), so rows 0 to 14 show records 1 to 15 and
        ' record 0 is not displayed.
        If m_enumVentMode = DalnoMex.VentMode.PRECISION Then
            For i = 1 To m_intTableTotalRows
                dg_table.AddData(temp_curve(i).Day, i - 1, 0)
                ' A row whose Day is 0 shows 0.0 for every temperature, whatever is stored. IIf
                ' evaluates both branches, so TempToView runs even for those rows.
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Vent), 0.0), i - 1, 1)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Heat), 0.0), i - 1, 2)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Cool), 0.0), i - 1, 3)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Lo_Alarm), 0.0), i - 1, 4)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Hi_Alarm), 0.0), i - 1, 5)
            Next
        Else
            For i = 1 To m_intTableTotalRows
                dg_table.AddData(temp_curve(i).Day, i - 1, 0)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Vent), 0.0), i - 1, 1)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Lo_Alarm), 0.0), i - 1, 2)
                dg_table.AddData(IIf(temp_curve(i).Day <> 0, TempToView(temp_curve(i).Hi_Alarm), 0.0), i - 1, 3)
            Next
        End If

        ' UpdateHelpArray is given the freshly filled grid. help_array is what the validators copy
        ' back into a cell to undo a rejected edit.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' Only the grid is read. dg_display and AbortTransmit are not used by this override.
        If (Table_Version = 5) Or (Table_Version = 69) Then
            UpdateStructVer5(dg_table)
        End If

    End Sub

    Private Sub UpdateStructVer5(ByVal dg_table As DalnoMex.datagridTable)

        Dim i As Integer

        ' This test is on STANDARD, while the display code tests PRECISION. Any mode other than
        ' STANDARD therefore reads six columns here.
        If m_enumVentMode = DalnoMex.VentMode.STANDARD Then
            For i = 1 To m_intTableTotalRows
                ' Day is copied unchanged, and temperatures go back through TempToTransmit, the
                ' reverse path of TempToView. In the four-column case Heat and Cool keep whatever
                ' they already held.
                temp_curve(i).Day = dg_table(i - 1, 0)
                temp_curve(i).Vent = TempToTransmit(dg_table(i - 1, 1))
                temp_curve(i).Lo_Alarm = TempToTransmit(dg_table(i - 1, 2))
                temp_curve(i).Hi_Alarm = TempToTransmit(dg_table(i - 1, 3))
            Next
        Else
            For i = 1 To m_intTableTotalRows
                temp_curve(i).Day = dg_table(i - 1, 0)
                temp_curve(i).Vent = TempToTransmit(dg_table(i - 1, 1))
                temp_curve(i).Heat = TempToTransmit(dg_table(i - 1, 2))
                temp_curve(i).Cool = TempToTransmit(dg_table(i - 1, 3))
                temp_curve(i).Lo_Alarm = TempToTransmit(dg_table(i - 1, 4))
                temp_curve(i).Hi_Alarm = TempToTransmit(dg_table(i - 1, 5))
            Next
        End If

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        ' The two versions validate identically except in the six-column branch, where version 69
        ' ties heat to cool rather than to vent.
        If Table_Version = 5 Then
            ValueValidationVer5(row_num, col_num, dg_table)
        ElseIf Table_Version = 69 Then
            ValueValidationVer69(row_num, col_num, dg_table)
        End If

    End Sub

    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim value As Object
        Dim i As Integer

        ' An emptied cell is not an error. It silently gets its last accepted value back from
        ' help_array.
        value = dg_table(row_num, col_num)
        'check if value is not deleted
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        'check if value is positive integer
        If DalnoMex.Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' In this branch the columns are 0 day, 1 vent, 2 low alarm and 3 high alarm.
        If m_enumVentMode = DalnoMex.VentMode.STANDARD Then
            Select Case col_num
                Case 0
                    '-2..999
                    min_val = -2
                    max_val = 999
                    ' Setting day to 0 zeroes every cell of the row in both the grid and
                    ' help_array, which matches the display rule that rows with day 0 show 0.0.
                    ' The code then falls through to the range check at the end.
                    If value = 0 Then
                        For i = 0 To (m_intTableTotalColumns - 1)
                            dg_table(row_num, i) = 0
                            help_array(row_num, i) = 0
                        Next
                    End If
                ' An accepted vent value keeps low alarm ≤ vent ≤ high alarm by moving whichever
                ' alarm crosses it. For example, vent 20 with low 22 and high 18 sets both alarms
                ' to 20. Val compares the numeric parts of the cell values.
                Case 1
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = value
                            help_array(row_num, 2) = value
                        End If
                        If Val(value) > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, 3) = value
                            help_array(row_num, 3) = value
                        End If
                        help_array(row_num, col_num) = value
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                ' Low alarm may range from 0.5 up to the row's current vent value. With vent 20,
                ' entering 21 shows the range message for 0.5..20 and restores the old cell.
                Case 2
                    'min = prev column
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = dg_table(row_num, col_num - 1)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) > Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub

                ' High alarm may range from the row's vent value up to 50, both in display units.
                Case 3
                    'min = prev column
                    '0.5..50
                    min_val = dg_table(row_num, 1)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
            End Select

        Else

            ' In this branch the columns are 0 day, 1 vent, 2 heat, 3 cool, 4 low alarm and 5 high
            ' alarm.
            Select Case col_num
                Case 0
                    '-2..999
                    min_val = -2
                    max_val = 999
                    If value = 0 Then
                        For i = 0 To (m_intTableTotalColumns - 1)
                            dg_table(row_num, i) = 0
                            help_array(row_num, i) = 0
                        Next
                    End If
                ' An accepted vent value pulls heat and low alarm down to it and pushes cool and
                ' high alarm up to it. For example, vent 25 with heat 26 and cool 24 sets both to
                ' 25.
                Case 1
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = value
                            help_array(row_num, 2) = value
                        End If
                        If Val(value) > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, 3) = value
                            help_array(row_num, 3) = value
                        End If
                        If Val(value) < Val(dg_table(row_num, 4)) Then
                            dg_table(row_num, 4) = value
                            help_array(row_num, 4) = value
                        End If
                        If Val(value) > Val(dg_table(row_num, 5)) Then
                            dg_table(row_num, 5) = value
                            help_array(row_num, 5) = value
                        End If
                        help_array(row_num, col_num) = value
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                ' Heat and low alarm share one rule: from 0.5 up to the row's vent value.
                Case 2, 4
                    'min = prev column
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = dg_table(row_num, 1)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) > Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub

                ' Cool and high alarm share one rule: from the row's vent value up to 50.
                Case 3, 5
                    'min = prev column
                    '0.5..50
                    min_val = dg_table(row_num, 1)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
            End Select


        End If

        ' Only column 0, or a column index outside the cases above, reaches this point, since
        ' every other case exits early. Day is checked here against -2..999, after any row
        ' clearing.
        If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If

    End Sub

    Private Sub ValueValidationVer69(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim value As Object
        Dim i As Integer

        ' Up to the six-column branch this matches ValueValidationVer5 step for step.
        value = dg_table(row_num, col_num)
        'check if value is not deleted
        If value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        'check if value is positive integer
        If DalnoMex.Utilities.CheckMinus(value) = False Or IsNumeric(value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If m_enumVentMode = DalnoMex.VentMode.STANDARD Then
            Select Case col_num
                Case 0
                    '-2..999
                    min_val = -2
                    max_val = 999
                    If value = 0 Then
                        For i = 0 To (m_intTableTotalColumns - 1)
                            dg_table(row_num, i) = 0
                            help_array(row_num, i) = 0
                        Next
                    End If
                Case 1
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 2)) Then
                            dg_table(row_num, 2) = value
                            help_array(row_num, 2) = value
                        End If
                        If Val(value) > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, 3) = value
                            help_array(row_num, 3) = value
                        End If
                        help_array(row_num, col_num) = value
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                Case 2
                    'min = prev column
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = dg_table(row_num, col_num - 1)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) > Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub

                Case 3
                    'min = prev column
                    '0.5..50
                    min_val = dg_table(row_num, 1)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
            End Select

        Else

            Select Case col_num
                Case 0
                    '-2..999
                    min_val = -2
                    max_val = 999
                    If value = 0 Then
                        For i = 0 To (m_intTableTotalColumns - 1)
                            dg_table(row_num, i) = 0
                            help_array(row_num, i) = 0
                        Next
                    End If
                ' Unlike version 5, an accepted vent value leaves heat alone and only moves cool,
                ' low alarm and high alarm. For example, vent 22 with cool 21 sets cool to 22,
                ' while heat 23 stays 23.
                Case 1
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, 3) = value
                            help_array(row_num, 3) = value
                        End If
                        If Val(value) < Val(dg_table(row_num, 4)) Then
                            dg_table(row_num, 4) = value
                            help_array(row_num, 4) = value
                        End If
                        If Val(value) > Val(dg_table(row_num, 5)) Then
                            dg_table(row_num, 5) = value
                            help_array(row_num, 5) = value
                        End If
                        help_array(row_num, col_num) = value
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                ' Heat is bounded by cool in column 3 rather than by vent: from 0.5 up to the
                ' row's cool value.
                Case 2
                    'min = next column
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = dg_table(row_num, 3)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) > Val(dg_table(row_num, 3)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub

                ' Cool runs from the row's vent value up to 50. If an accepted cool is below heat,
                ' heat is pulled down to it and the edit is stored at once. For example, heat 24
                ' and cool 22 give heat 22. Otherwise the code falls through to the final check.
                Case 3
                    'min = prev column
                    '0.5..50
                    min_val = dg_table(row_num, 1)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 2)) Then
                            help_array(row_num, col_num) = value
                            help_array(row_num, 2) = value
                            dg_table(row_num, 2) = value
                            Exit Sub
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Exit Sub
                    End If

                ' Low alarm, like heat in version 5, runs from 0.5 up to the row's vent value.
                Case 4
                    'min = prev column
                    '0.5..50
                    min_val = TempToView(0.5)
                    max_val = dg_table(row_num, 1)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) > Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
                Case 5
                    'min = prev column
                    '0.5..50
                    min_val = dg_table(row_num, 1)
                    max_val = TempToView(50)
                    If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) Then
                        If Val(value) < Val(dg_table(row_num, 1)) Then
                            dg_table(row_num, col_num) = help_array(row_num, col_num)
                        Else
                            help_array(row_num, col_num) = value
                        End If
                    Else
                        DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    End If
                    Exit Sub
            End Select


        End If

        ' This point is reached by column 0 and by an accepted cool value that is not below heat,
        ' which is checked again against the same bounds and then stored in help_array.
        If DalnoMex.Utilities.CheckMinMaxValue(value, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean

        ' Any previous chart object is dropped first, and a new handler is attached for the new
        ' chart below.
        m_objChart = Nothing
        Dim temp_dt As New DataTable
        Dim i As Integer
        ' col_num counts the leading rows whose day is strictly greater than the day in the row
        ' before. For example, days 1, 7, 14, 0, ... give 3, because the fourth row's 0 is not
        ' greater than 14. An empty table gives 0.
        Dim col_num As Integer = 0
        Dim x As Integer

        'Chart data
        temp_dt = dg_table.GetDataTable.Copy

        'for temp curve - prepare Chart for displaying 2 sections
        For x = 0 To (temp_dt.Rows.Count - 1)
            If x = 0 Then
                col_num = col_num + 1
            Else
                If Val(temp_dt.Rows(x)(0)) > Val(temp_dt.Rows(x - 1)(0)) Then
                    col_num = col_num + 1
                Else
                    Exit For
                End If
            End If

        Next
        ' The chart gets the copied table, so its own data stays separate from the grid's table,
        ' together with the counted rows and the table caption.
        m_objChart = New ZalviNo.Chart(temp_dt, form_title, col_num, file_path, Me.TableCaption, 2)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True

        ' The Y axis stops at 50 in display units, the same upper limit that the validators
        ' enforce.
        m_objChart.MaxYAxis = TempToView(50)

        m_objChart.InitializeChart()

        ' Every series uses the "0.0" pattern, which ChangeChartValues also uses to format and
        ' compare point values against grid cells.
        For i = 0 To (m_objChart.NumberOfSeries - 1)
            m_objChart.SeriesFormat(i) = "0.0"
        Next

        ' The handler must edit the live grid, not the chart's copy, so the grid reference is kept
        ' here.
        my_dt = dg_table

        AddHandler m_objChart.ActiveChart.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf ChangeChartValues)

        m_objChart.ShowChart()
        Return True

    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Series i stands for grid column i + 1, because day (column 0) is not charted, and point
        ' j stands for grid row j.
        Dim my_sender As Dundas.Charting.WinControl.Chart = (CType(sender, Dundas.Charting.WinControl.Chart))
        Dim value_changed As Boolean = False
        Dim i As Integer

        ' Each enabled series is scanned in order. Scanning stops after the first series that has
        ' any changed point, though every point of that series is still processed.
        For i = 0 To (my_sender.Series.Count - 1)
            If my_sender.Series(i).Enabled Then
                Dim points_collection As Dundas.Charting.WinControl.DataPointCollection = my_sender.Series(i).Points
                Dim j As Integer
                For j = 0 To (points_collection.Count - 1)
                    Dim data_point As Dundas.Charting.WinControl.DataPoint = points_collection.Item(j)
                    Dim y_value() As Double = data_point.YValues
                    ' Point values are rounded to one decimal as text before they are compared
                    ' with the cell, so 23.46 becomes "23.5" and only a change visible at that
                    ' precision counts.
                    If my_dt(j, (i + 1)) <> String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", y_value(0)) Then
                        my_dt(j, (i + 1)) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", y_value(0))
                        ' Validation may reject the value or move other cells in the row, so the
                        ' grid is read back below instead of trusting the dragged point.
                        ValueValidation(j, (i + 1), my_dt)
                        value_changed = True
                    End If


                Next
            End If
            If value_changed Then Exit For
        Next

        'redraw section - section model
        For i = 0 To (my_sender.Series.Count - 1)
            For j As Integer = 0 To (my_sender.Series(i).Points.Count - 1)
                With my_sender.Series(i).Points.Item(j)
                    .YValues(0) = my_dt(j, i + 1)
                End With
            Next
        Next

        ' The chart is redrawn only when some grid cell was changed.
        If value_changed Then my_sender.Invalidate()

    End Sub

End Class
