Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class BirdCurve
    Inherits cPlatinumTable
#Region "Members"
    ''' <summary>
    ''' 30 curve records, indices 0 to 29. Each holds a day and a 3-by-2 weight array: three
    ''' curves, two weight columns each.
    ''' </summary>
    Private bird_curve(29) As BirdCurve_Struct 'Ver1
    Private m_objWeightReference As ReferenceWeight
    ' The 2.23's GlobalSetting (132) or the 4.0x's (the 4.03 tables' GlobalSetting, 58): both give
    ' ScaleMode and CurveSelector.
    Private m_objGeneralSetting As Object
    Private m_objTime As Time
    Private t_date As String
    Private dd1 As Integer
    Private arr_tdate(13) As String
    Private arr_dd1(13) As Integer
    Private arr_week(13) As Integer
    Private my_dt As datagridTable
#End Region
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        'call base constructor
        MyBase.New()

        'initial table cmd ID
        m_intTableCommandID = 44

        _ShowColumnsHeader = True

        'initialize structure
        For I As Integer = 0 To 29
            bird_curve(I).Initialize()
        Next

        enable_send_to = True

        'record size
        m_intRecordSize = Len(bird_curve(0))

        'show down grid by default
        m_boolShowDownGrid = True

        'initial dt
        m_objDtForDownGrid = New DataTable

        'initial total rows for down grid
        m_intTableTotalRows = 30

        'initial total columns for down grid
        m_intTableTotalColumns = 3

        'add columns and rows
        For I As Integer = 0 To m_intTableTotalColumns - 1
            m_objDtForDownGrid.Columns.Add()
        Next
        ' The lower grid has exactly one row, the current-day summary.
        m_objDtForDownGrid.Rows.Add()
    End Sub
    ''' <summary>
    ''' Return DG properties
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property DownGridProperties() As GridProperties
        Get
            Dim dg_attr As New GridProperties()
            'total columns
            dg_attr.TotalColumns = m_objDtForDownGrid.Columns.Count

            'total rows
            dg_attr.TotalRows = m_objDtForDownGrid.Rows.Count

            'initialize columns alignment
            dg_attr.ColumnsAlignment = New List(Of DataGridViewContentAlignment)

            'add column alignment
            dg_attr.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)

            dg_attr.Data = m_objDtForDownGrid

            Return dg_attr
        End Get
    End Property

    ''' <summary>
    ''' Get related objects
    ''' </summary>
    ''' <param name="TablePreferncesSet"></param>
    ''' <param name="RelatedObjects"></param>
    ''' <remarks></remarks>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'casting related objects
        For I As Integer = 0 To _RelatedObjects.Count - 1
            ' Matches on the runtime type name. Objects of other types are ignored. A missing
            ' GlobalSetting leaves m_objGeneralSetting as Nothing, and CopyData and the
            ' grid methods then fail on it.
            Select Case _RelatedObjects(I).GetType().Name
                Case "ReferenceWeight"
                    m_objWeightReference = _RelatedObjects(I)

                Case "GlobalSetting"
                    m_objGeneralSetting = _RelatedObjects(I)

                Case "Time"
                    m_objTime = _RelatedObjects(I)
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Build structure from byte array
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        'set scale mode
        m_enumScaleMode = m_objGeneralSetting.ScaleMode

        'check version
        If (Table_Version = 1) Then
            ' Only table version 1 is handled. Other versions leave the structure unchanged.
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' Copy bird curve data between byte array and structure(version 1)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CopyDataVer1(ByVal data_direction As DataDirection)

        'buf pointer
        Dim buf_ptr As Integer = 1

        ' buf_ptr is shared by all seven loops, so each loop starts where the previous one
        ' ended.
        Try
            'day
            Dim i As Integer = 0
            ' The loop order is the buffer layout. All 30 days come first, then 30 values for
            ' each Weight(curve, column) pair in the order (0,0), (0,1), (1,0), (1,1), (2,0),
            ' (2,1). Reordering these loops changes which bytes each field maps to.
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Day, data_direction, buf_ptr, IsBigEndian)
            Next

            'weight
            i = 0
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Weight(0, 0), data_direction, buf_ptr, IsBigEndian)
            Next

            i = 0
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Weight(0, 1), data_direction, buf_ptr, IsBigEndian)
            Next

            i = 0
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Weight(1, 0), data_direction, buf_ptr, IsBigEndian)
            Next

            i = 0
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Weight(1, 1), data_direction, buf_ptr, IsBigEndian)
            Next

            i = 0
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Weight(2, 0), data_direction, buf_ptr, IsBigEndian)
            Next

            i = 0
            For e As Integer = 0 To 29
                i = (i + 1)
                Utilities.ElementConverter(conv_buf, bird_curve(e).Weight(2, 1), data_direction, buf_ptr, IsBigEndian)
            Next
        Catch ex As Exception
            ' An exception stops the copy partway. Fields converted before it keep their new
            ' values.
            MessageBox.Show(ex.Message, "BirdCurve::CopyDataVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Present structure values in the DG
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Try
            'alignments
            For I As Integer = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(I) = DataGridViewContentAlignment.MiddleCenter
            Next

            'columns headers
            dg_display.TheDataGrid.Columns(0).HeaderText = Language("PPE_Bird_Curve0")
            dg_display.TheDataGrid.Columns(1).HeaderText = Language("PPE_Bird_Curve1")
            dg_display.TheDataGrid.Columns(2).HeaderText = Language("PPE_Bird_Curve2")

            dg_display.ColumnFormat(0) = "{0:0}"
            ' kg is shown with three decimals, other units with two. UpdateDownGrid and the
            ' chart series use the same precision.
            If weight_unit = WeightUnits.KG Then
                dg_display.ColumnFormat(1) = "{0:0.000}"
                dg_display.ColumnFormat(2) = "{0:0.000}"
            Else
                dg_display.ColumnFormat(1) = "{0:0.00}"
                dg_display.ColumnFormat(2) = "{0:0.00}"
            End If

            ' Row 0 of the lower grid is the single summary row. Column 0 holds its label, and
            ' columns 1 and 2 hold today's weights.
            m_objDtForDownGrid.Rows(0).Item(0) = Language("PPE_Now")

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::DisplayDataGrid")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Update data table of data grid based on structure data
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        'check version
        If (Table_Version = 1) Then
            ' Other versions leave the grid unchanged.
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Update data table of data grid based on structure data version 1
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        'weight convert
        Try
            For I As Integer = 0 To m_intTableTotalRows - 1
                dg_table(I, 0, -1) = bird_curve(I).Day
                ' Only the curve chosen by CurveSelector is shown. Grid columns 1 and 2 map to
                ' Weight(curve, 0) and Weight(curve, 1).
                dg_table(I, 1, -1) = WeightToView(bird_curve(I).Weight(m_objGeneralSetting.CurveSelector, 0), False)
                dg_table(I, 2, -1) = WeightToView(bird_curve(I).Weight(m_objGeneralSetting.CurveSelector, 1), False)
            Next

            'update down Grid
            'call update down grid procedure

            'jumping over day column that can't be change
            For I As Integer = 1 To 2 Step 1
                ' Column 0 holds days and has no summary value, so only columns 1 and 2 are
                ' recomputed.
                UpdateDownGrid(I, dg_table.GetDataTable)
            Next

            'update helparray
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::CopyDataVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Copy values from DG to structure
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        'check version
        If (Table_Version = 1) Then
            ' Other versions leave the structure unchanged; AbortTransmit is not set here.
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Copy values from DG to structure version 1
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        'weight convert
        Try

            ' Rows are counted from 1 here, hence the row - 1 indexing.
            For row As Integer = 1 To m_intTableTotalRows
                bird_curve(row - 1).Day = dg_display.Item(row - 1, 0)
                ' Writes back only the selected curve. The other two curves keep the values
                ' last read from the buffer, so all three are still sent.
                bird_curve(row - 1).Weight(m_objGeneralSetting.CurveSelector, 0) = WeightToTransmit(dg_display.Item(row - 1, 1))
                bird_curve(row - 1).Weight(m_objGeneralSetting.CurveSelector, 1) = WeightToTransmit(dg_display.Item(row - 1, 2))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::UpdateStructVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Validate value
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        'check version
        If (Table_Version = 1) Then
            ValueValidationVer1(row_num, col_num, dg_table)
            ' Column 0 has no summary cell, so a day edit refreshes the summaries of columns 1
            ' and 2.
            If col_num = 0 Then
                UpdateDownGrid(1, dg_table.GetDataTable)
                col_num = 2
            End If
            UpdateDownGrid(col_num, dg_table.GetDataTable)
        End If
    End Sub

    ''' <summary>
    ''' Validate Value
    ''' </summary>
    ''' <remarks>    
    ''' Days values in bird_curve Grid should not be more that 999 , and less than 0
    ''' Weight values in bird_curve Grid should not be more that 99 , and less than 0
    ''' </remarks>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim val_tocheck As Object = dg_table(row_num, col_num, -1)

        Try
            ' An empty cell restores the last accepted value kept in help_array.
            If dg_table(row_num, col_num, -1).ToString = "" Then
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            'check for value type
            If Not Utilities.CheckMinus(val_tocheck) Or Not IsNumeric(val_tocheck) Then
                ' Text that is not numeric, or that CheckMinus rejects, is replaced by the
                ' last accepted value.
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

            ' Days use limits 0 and 999, weights 0 and 99. The weight cases finish inside the
            ' Select; days fall through to the shared check below.
            Select Case col_num
                Case 0 'days
                    max_val = 999
                    min_val = 0

                Case 1 'weight Light
                    max_val = 99
                    min_val = 0

                    'Continue follow and restriction check
                    If Utilities.CheckMinMaxValue(val_tocheck, min_val, max_val) Then
                        'save value
                        dg_table(row_num, col_num, -1) = dg_table(row_num, col_num, -1)
                        ' help_array records each accepted value, so a later rejected entry
                        ' reverts to it.
                        help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                    Else
                        Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                        ' Out-of-range input shows the limits and reverts the cell.
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                    End If
                    Exit Sub


                Case 2 'weight Dark 
                    max_val = 99
                    min_val = 0

                    'Continue follow and restriction check
                    If Utilities.CheckMinMaxValue(val_tocheck, min_val, max_val) Then
                        'save value
                        dg_table(row_num, col_num, -1) = dg_table(row_num, col_num, -1)
                        help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
                    Else
                        Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                        dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                    End If
                    Exit Sub

            End Select

            'Continue follow and restriction check
            If Utilities.CheckMinMaxValue(val_tocheck, min_val, max_val) Then
                'save value
                dg_table(row_num, col_num, -1) = val_tocheck
                help_array(row_num, col_num) = dg_table(row_num, col_num, -1)
            Else
                Utilities.ShowMinMaxMsg(Language("PPE_Message3"), min_val, max_val)
                dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::ValueValidationVer1")
        End Try
    End Sub

    ''' <summary>
    ''' Update values in down grid
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateDownGrid(ByVal col_num As Integer, ByVal TheGridDt As DataTable)
        ' Recomputes the single summary row for one weight column from the grid's current
        ' table, then pushes it to the lower grid. Rows must be in day order for the scan and
        ' interpolation to hold.
        Dim curve_index As Integer
        Dim gp As New GridProperties

        Try
            m_objDtForDownGrid.Rows(0).Item(0) = Language("PPE_Now")

            If WeightUnit = WeightUnits.LB Then
                ' Before the first curve day, the summary shows the first row's weight as it
                ' is.
                If (m_intGrowthDay < TheGridDt.Rows(0).Item(0)) Then
                    m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.00}", TheGridDt.Rows(0).Item(col_num))
                Else    'm_intGrowthDay >= TheGridDt.Rows(0).Item(0)
                    ' 30 is the number of curve rows, matching bird_curve and
                    ' m_intTableTotalRows.
                    curve_index = 30
                    ' Finds the last row with a nonzero day that is not after the growth day.
                    ' curve_index counts rows from 1, so that row is curve_index - 1, and the
                    ' scan stops at 1, which keeps the first row as the floor.
                    While ((curve_index > 1) And ((m_intGrowthDay < TheGridDt.Rows(curve_index - 1).Item(0)) Or (TheGridDt.Rows(curve_index - 1).Item(0) = 0)))
                        curve_index -= 1
                    End While
                    m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.00}", TheGridDt.Rows(curve_index - 1).Item(col_num))
                    ' On the last row there is no next point, so the summary keeps that row's
                    ' value.
                    If (curve_index < 30) Then
                        ' The second operand is the day gap between the two rows. A zero gap
                        ' fails the test, which keeps the division below from dividing by
                        ' zero. A next weight of 0 or less also skips interpolation, and the
                        ' row's own weight stays.
                        If ((TheGridDt.Rows(curve_index).Item(col_num) > 0) And (TheGridDt.Rows(curve_index).Item(0) - TheGridDt.Rows(curve_index - 1).Item(0))) Then
                            ' Interpolates toward the next row using the growth day plus the
                            ' elapsed fraction of today (GetTime / 1440). With rows day 7 at
                            ' 0.180 and day 14 at 0.450, growth day 10 and GetTime 720, the
                            ' fractional day is 10.5, giving 0.180 + 0.270 * 3.5 / 7 = 0.315.
                            m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.00}", (m_objDtForDownGrid.Rows(0).Item(col_num) + ((((TheGridDt.Rows(curve_index).Item(col_num) - TheGridDt.Rows(curve_index - 1).Item(col_num)) * ((m_intGrowthDay + (m_objTime.GetTime / 1440)) - TheGridDt.Rows(curve_index - 1).Item(0))) / (TheGridDt.Rows(curve_index).Item(0) - TheGridDt.Rows(curve_index - 1).Item(0))))))
                        End If
                    End If
                    While ((m_objDtForDownGrid.Rows(0).Item(col_num) = 1) And (curve_index > 1))
                        curve_index -= 1
                        m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.00}", TheGridDt.Rows(curve_index - 1).Item(col_num))
                    End While
                End If
            Else    'weight_unit = WeightUnits.KG
                If (m_intGrowthDay < TheGridDt.Rows(0).Item(0)) Then
                    m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.000}", TheGridDt.Rows(0).Item(col_num))
                Else    'm_intGrowthDay >= TheGridDt.Rows(0).Item(0)
                    curve_index = 30
                    While ((curve_index > 1) And ((m_intGrowthDay < TheGridDt.Rows(curve_index - 1).Item(0)) Or (TheGridDt.Rows(curve_index - 1).Item(0) = 0)))
                        curve_index -= 1
                    End While
                    m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.000}", TheGridDt.Rows(curve_index - 1).Item(col_num))
                    If (curve_index < 30) Then
                        ' Same interpolation as the LB branch, formatted to three decimals for
                        ' kg.
                        If ((TheGridDt.Rows(curve_index).Item(col_num) > 0) And (TheGridDt.Rows(curve_index).Item(0) - TheGridDt.Rows(curve_index - 1).Item(0))) Then
                            m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.000}", (m_objDtForDownGrid.Rows(0).Item(col_num) + ((((TheGridDt.Rows(curve_index).Item(col_num) - TheGridDt.Rows(curve_index - 1).Item(col_num)) * ((m_intGrowthDay + (m_objTime.GetTime / 1440)) - TheGridDt.Rows(curve_index - 1).Item(0))) / (TheGridDt.Rows(curve_index).Item(0) - TheGridDt.Rows(curve_index - 1).Item(0))))))
                        End If
                    End If
                    While ((m_objDtForDownGrid.Rows(0).Item(col_num) = 1) And (curve_index > 1))
                        curve_index -= 1
                        m_objDtForDownGrid.Rows(0).Item(col_num) = String.Format("{0:0.000}", TheGridDt.Rows(curve_index - 1).Item(col_num))
                    End While
                End If
            End If

            gp.Data = m_objDtForDownGrid

            m_objUpdateLowerGridMethod.Invoke(gp)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::ValueValidationDownGrid")
        End Try
    End Sub

    ''' <summary>
    ''' Load chart
    ''' </summary>
    ''' <param name="file_path"></param>
    ''' <remarks></remarks>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dg_num_of_rows As Integer = 0
        Dim dt As New DataTable
        m_objChart = Nothing

        ' The chart gets a copy, so chart edits reach the grid only through my_dt and
        ' ValueValidation.
        dt = dg_table.GetDataTable.Copy

        ' Counts leading rows whose days strictly increase and stops at the first day that
        ' does not. For days 1, 7, 14, 0, 0 the chart gets 3 rows, so trailing unused rows are
        ' left off.
        For t As Integer = 0 To dt.Rows.Count - 1
            If t = 0 Then
                dg_num_of_rows = dg_num_of_rows + 1
            Else
                If Val(dt.Rows(t).Item(0)) > Val(dt.Rows(t - 1).Item(0)) Then
                    dg_num_of_rows = dg_num_of_rows + 1
                Else
                    Exit For
                End If
            End If

        Next


        m_objChart = New ZalviNo.Chart(dt, form_title, dg_num_of_rows, file_path, TableCaption, 17, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        ' Matches the 99 upper limit on weights in ValueValidationVer1.
        m_objChart.MaxYAxis = 99
        m_objChart.InitializeChart()

        'set graph data 
        For I As Integer = 0 To m_objChart.NumberOfSeries - 1
            If weight_unit = WeightUnits.LB Then
                m_objChart.SeriesFormat(I) = "0.00"
            Else
                m_objChart.SeriesFormat(I) = "0.000"
            End If
        Next
        ' Kept so the MouseUp handler can write dragged values back into the grid table.
        my_dt = dg_table

        'hook method
        AddHandler m_objChart.ActiveChart.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf ChangeChartValues)

        'show chart
        m_objChart.ShowChart()
        Return True
    End Function

    ''' <summary>
    ''' change chart values
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ChangeChartValues(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim chart As Dundas.Charting.WinControl.Chart = CType(sender, Dundas.Charting.WinControl.Chart)
        Dim i As Integer
        Dim ii As Integer
        Dim is_changed As Boolean = False

        For i = 0 To chart.Series.Count - 1
            If chart.Series(i).Enabled Then
                Dim points As Dundas.Charting.WinControl.DataPointCollection = chart.Series(i).Points
                For ii = 0 To points.Count - 1
                    Dim point As Dundas.Charting.WinControl.DataPoint = points(ii)
                    Dim dataValuesY() As Double = point.YValues
                    ' Series i maps to grid column i + 1 and point ii to row ii. Values are
                    ' compared as formatted text, so a change smaller than the displayed
                    ' precision is ignored.
                    If my_dt(ii, i + 1, -1) <> String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", dataValuesY(0)) Then
                        my_dt(ii, i + 1, -1) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", dataValuesY(0))
                        ValueValidation(ii, i + 1, my_dt)
                        is_changed = True
                        ' Only the first changed point is applied per mouse release.
                        Exit For
                    End If

                Next

            End If
            If is_changed Then
                Exit For

            End If
        Next

        ' Resets every point from the grid. A drag that validation rejected therefore snaps
        ' back to the stored value.
        For i = 0 To chart.Series.Count - 1
            For ii = 0 To chart.Series(i).Points.Count - 1
                Dim myPoint As Dundas.Charting.WinControl.DataPoint = chart.Series(i).Points(ii)
                myPoint.YValues(0) = my_dt(ii, i + 1, -1)
            Next
        Next

        If is_changed Then
            chart.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Update Scale Parameter according to current data
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        ' Reports the scale mode captured from the general settings in CopyData, so CopyData
        ' must have run first.
        param = m_enumScaleMode
    End Sub

End Class
