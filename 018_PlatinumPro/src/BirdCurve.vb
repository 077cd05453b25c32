' Edits and stores a table of 30 rows, each a day number with female and male weights, for one of
' three curves picked by _GlobalSetting.CurveSelector. It also shows a one-row lower grid with the
' weight interpolated for the current growth day, plus an offset. CopyData moves the whole block
' through conv_buf. ConvertDataFromStructureToDataTable fills the grid from bird_curve and
' refreshes the lower grid and help_array. UpdateStruct writes edits back into the selected curve
' only. ValueValidation restores a rejected cell from help_array. LoadChart and ChangeChartValues
' keep a chart and the grid in step through my_dt.
Imports DalnoMex
Public Class BirdCurve
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Thirty records, indices 0 to 29. In the shown code, Weight's first index is a curve selector
    ''' value and its second is the sex column: 0 is the female column and 1 the male column in the
    ''' two-column modes.
    ''' </summary>
    Private bird_curve(29) As BirdCurve_Struct

    Private _ReferenceWeight As ReferenceWeight
    Private _GlobalSetting As Object
    Private _Time As Time
    ''' <summary>
    ''' Read only in UpdateDownGrid, and only when m_intMemoryVersion is 22 or more.
    ''' </summary>
    Private _Offset As Sys_BirdCurveNew

    Public Sub New()

        m_intTableCommandID = 44
        _ShowColumnsHeader = True

        ' Each record is initialized before Len measures it below, so m_intRecordSize is taken
        ' from a ready record.
        For i As Integer = 0 To 29
            bird_curve(i).Initialize()
        Next
        enable_send_to = True

        m_intRecordSize = Len(bird_curve(0))
        m_boolUseGraph = True
        m_boolShowDownGrid = True
        m_objDtForDownGrid = New DataTable
        ' Matches the 30-element bird_curve array; UpdateStruct,
        ' ConvertDataFromStructureToDataTable and UpdateDownGrid all assume exactly 30 rows.
        m_intTableTotalRows = 30
    End Sub


    Public Overrides ReadOnly Property DownGridProperties As DalnoMex.GridProperties
        Get
            ' A new GridProperties is built on every read, so callers always get the current row
            ' and column counts of the lower-grid table.
            Dim grid_properties As New DalnoMex.GridProperties
            grid_properties.TotalColumns = m_objDtForDownGrid.Columns.Count
            grid_properties.TotalRows = m_objDtForDownGrid.Rows.Count
            grid_properties.ColumnsAlignment = New List(Of System.Windows.Forms.DataGridViewContentAlignment)
            grid_properties.ColumnsAlignment.Add(Windows.Forms.DataGridViewContentAlignment.MiddleCenter)
            grid_properties.Data = m_objDtForDownGrid
            Return grid_properties
        End Get
    End Property

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Related objects are matched by runtime type name. Unknown types are ignored, and with
        ' duplicates the last one wins. _GlobalSetting is late-bound, so later member accesses
        ' such as CurveSelector fail at run time if it was never supplied.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "ReferenceWeight"
                    _ReferenceWeight = _RelatedObjects(i)
                Case "GlobalSetting"
                    _GlobalSetting = _RelatedObjects(i)
                Case "Time"
                    _Time = _RelatedObjects(i)
                Case "Sys_BirdCurveNew"
                    _Offset = _RelatedObjects(i)
            End Select
        Next
        ' Three columns (day plus two weights) for the two-sex modes, two columns for a single
        ' sex. For any other mode the column count is left as already set.
        Select Case m_enumScaleMode
            Case ScaleMode.BOTH, ScaleMode.FEMALE_SERIES
                m_intTableTotalColumns = 3
            Case ScaleMode.MALE_ONLY, ScaleMode.FEMALE_ONLY
                m_intTableTotalColumns = 2
        End Select
        ' Each call adds more columns and another row to the same lower-grid table.
        ' PrepareGridForDisplay later writes into row 0, column 0, and UpdateDownGrid into row 0
        ' of a weight column.
        For i As Integer = 0 To m_intTableTotalColumns - 1
            m_objDtForDownGrid.Columns.Add()
        Next
        m_objDtForDownGrid.Rows.Add()

    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        'this function is called for copy from cStruct to grid if data_direction ='true'
        Dim bytIndex As Integer = 1
        Dim intRow As Integer = 0
        Dim intRowsRead As Integer = 0
        Dim objWeight As Object
        ' The buffer layout is column-major: all 30 Day values, then 30 values for each Weight
        ' cell in the order (0,0), (0,1), (1,0), (1,1), (2,0), (2,1). Reordering these loops
        ' changes the byte layout.
        Do While intRowsRead <= 29
            Utilities.ElementConverterA(conv_buf, bird_curve(intRow).Day, data_direction, bytIndex)
            intRow += 1
            intRowsRead += 1
        Loop
        intRow = 0
        intRowsRead = 0
        Do While intRowsRead <= 29
            ' Each weight is boxed into objWeight for the converter and then stored back with
            ' CSng. In the read direction the record therefore receives whatever the converter put
            ' in objWeight.
            objWeight = bird_curve(intRow).Weight(0, 0)
            Utilities.ElementConverterA(conv_buf, objWeight, data_direction, bytIndex)
            bird_curve(intRow).Weight(0, 0) = CSng(objWeight)
            intRow += 1
            intRowsRead += 1
        Loop
        intRow = 0
        intRowsRead = 0
        Do While intRowsRead <= 29
            objWeight = bird_curve(intRow).Weight(0, 1)
            Utilities.ElementConverterA(conv_buf, objWeight, data_direction, bytIndex)
            bird_curve(intRow).Weight(0, 1) = CSng(objWeight)
            intRow += 1
            intRowsRead += 1
        Loop

        intRow = 0
        intRowsRead = 0
        Do While intRowsRead <= 29
            objWeight = bird_curve(intRow).Weight(1, 0)
            Utilities.ElementConverterA(conv_buf, objWeight, data_direction, bytIndex)
            bird_curve(intRow).Weight(1, 0) = CSng(objWeight)
            intRow += 1
            intRowsRead += 1
        Loop
        intRow = 0
        intRowsRead = 0
        Do While intRowsRead <= 29
            objWeight = bird_curve(intRow).Weight(1, 1)
            Utilities.ElementConverterA(conv_buf, objWeight, data_direction, bytIndex)
            bird_curve(intRow).Weight(1, 1) = CSng(objWeight)
            intRow += 1
            intRowsRead += 1
        Loop
        intRow = 0
        intRowsRead = 0
        Do While intRowsRead <= 29
            objWeight = bird_curve(intRow).Weight(2, 0)
            Utilities.ElementConverterA(conv_buf, objWeight, data_direction, bytIndex)
            bird_curve(intRow).Weight(2, 0) = CSng(objWeight)
            intRow += 1
            intRowsRead += 1
        Loop
        intRow = 0
        intRowsRead = 0
        Do While intRowsRead <= 29
            objWeight = bird_curve(intRow).Weight(2, 1)
            Utilities.ElementConverterA(conv_buf, objWeight, data_direction, bytIndex)
            bird_curve(intRow).Weight(2, 1) = CSng(objWeight)
            intRow += 1
            intRowsRead += 1
        Loop
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        'this function is called to draw the grid for first time
        Dim i As Integer
        Try
            ' Every column is centred. Weights get three decimals in kilograms and two otherwise.
            For i = 0 To m_intTableTotalColumns - 1
                dg_display.ColumnAlignment(i) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Next
            dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Day")
            dg_display.ColumnFormat(0) = "{0:0}"
            Select Case m_enumScaleMode
                Case ScaleMode.BOTH, ScaleMode.FEMALE_SERIES
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Female") & " " & Language.Item("PP_Weight")
                    dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PP_Male") & " " & Language.Item("PP_Weight")
                    If weight_unit = WeightUnits.kilogram Then
                        dg_display.ColumnFormat(1) = "{0:0.000}"
                        dg_display.ColumnFormat(2) = "{0:0.000}"
                    Else
                        dg_display.ColumnFormat(1) = "{0:0.00}"
                        dg_display.ColumnFormat(2) = "{0:0.00}"
                    End If

                Case ScaleMode.MALE_ONLY
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Female") & " " & Language.Item("PP_Weight")
                    If weight_unit = WeightUnits.kilogram Then
                        dg_display.ColumnFormat(1) = "{0:0.000}"
                    Else
                        dg_display.ColumnFormat(1) = "{0:0.00}"
                    End If
                Case ScaleMode.FEMALE_ONLY
                    dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Male") & " " & Language.Item("PP_Weight")
                    If weight_unit = WeightUnits.kilogram Then
                        dg_display.ColumnFormat(1) = "{0:0.000}"
                    Else
                        dg_display.ColumnFormat(1) = "{0:0.00}"
                    End If
            End Select
            ' The lower grid's first cell holds a label; its weight columns are filled by
            ' UpdateDownGrid.
            m_objDtForDownGrid.Rows(0)(0) = Language.Item("PP_Now")
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::DisplayDataGrid")
            Return False
        End Try
    End Function

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        'this function is called when error occure while trying to validate the data to rebuild the data table
        'like for example when copy from memory to the cStruct
        Try
            Dim i As Integer
            Select Case m_enumScaleMode
                Case ScaleMode.BOTH, ScaleMode.FEMALE_SERIES
                    ' Only the curve picked by CurveSelector is shown. The other curves stay in
                    ' bird_curve and are still sent by CopyData.
                    For i = 0 To m_intTableTotalRows - 1
                        dg_table.Item(i, 0, -1) = bird_curve((i)).Day
                        dg_table.Item(i, 1, -1) = WeightToView(bird_curve(i).Weight(_GlobalSetting.CurveSelector, 0), False)
                        dg_table.Item(i, 2, -1) = WeightToView(bird_curve(i).Weight(_GlobalSetting.CurveSelector, 1), False)
                    Next
                    ' Columns 1 and 2 each get their own interpolated "now" value in the lower
                    ' grid.
                    For i = 1 To 2
                        UpdateDownGrid(i, dg_table.GetDataTable)
                    Next
                Case ScaleMode.MALE_ONLY
                    For i = 0 To m_intTableTotalRows - 1
                        dg_table.Item(i, 0, -1) = bird_curve((i)).Day
                        dg_table.Item(i, 1, -1) = WeightToView(bird_curve(i).Weight(_GlobalSetting.CurveSelector, 0), False)
                    Next
                    UpdateDownGrid(1, dg_table.GetDataTable)
                Case ScaleMode.FEMALE_ONLY
                    For i = 0 To m_intTableTotalRows - 1
                        dg_table.Item(i, 0, -1) = bird_curve((i)).Day
                        dg_table.Item(i, 1, -1) = WeightToView(bird_curve(i).Weight(_GlobalSetting.CurveSelector, 1), False)
                    Next
                    UpdateDownGrid(1, dg_table.GetDataTable)
            End Select
            ' Refreshes the last-good values that ValueValidation restores when an entry is
            ' rejected.
            UpdateHelpArray(dg_table)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::CopyDataVer1")
        End Try
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        'this function is called to update the struct with the data from the grid
        Try
            Dim i As Integer
            Select Case m_enumScaleMode
                Case ScaleMode.BOTH, ScaleMode.FEMALE_SERIES
                    ' The loop counts from 1, so row i-1 covers rows 0 to 29. Only the selected
                    ' curve is overwritten. In the single-sex modes the other sex's weight for
                    ' that curve is left as it was.
                    For i = 1 To m_intTableTotalRows
                        bird_curve(i - 1).Day = dg_display.Item(i - 1, 0)
                        bird_curve(i - 1).Weight((_GlobalSetting.CurveSelector), 0) = WeightToTransmit(dg_display.Item(i - 1, 1))
                        bird_curve(i - 1).Weight((_GlobalSetting.CurveSelector), 1) = WeightToTransmit(dg_display.Item(i - 1, 2))
                    Next

                Case ScaleMode.MALE_ONLY
                    For i = 1 To m_intTableTotalRows
                        bird_curve(i - 1).Day = dg_display.Item(i - 1, 0)
                        bird_curve(i - 1).Weight((_GlobalSetting.CurveSelector), 0) = WeightToTransmit(dg_display.Item(i - 1, 1))
                    Next

                Case ScaleMode.FEMALE_ONLY
                    For i = 1 To m_intTableTotalRows
                        bird_curve(i - 1).Day = dg_display.Item(i - 1, 0)
                        bird_curve(i - 1).Weight((_GlobalSetting.CurveSelector), 1) = WeightToTransmit(dg_display.Item(i - 1, 1))
                    Next
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::UpdateStructVer1")
        End Try
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        'this function is called when ever there is a need to validate the data entered in the grid
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim tempSingle As Object
        tempSingle = dg_table.Item(row_num, col_num, -1)

        Try


            ' An empty cell is never accepted; the previous good value from help_array is put
            ' back.
            If dg_table.Item(row_num, col_num, -1).ToString = "" Then
                dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If
            Select Case col_num

                ' Day has no exit of its own. It falls through to the general range check at the
                ' end with the range 0 to 999.
                Case 0 'day
                    max_value = 999 'range
                    min_value = 0   'minimum

                Case 1
                    max_value = 99 'range
                    ' From MemoryVersion 24, column 1 allows down to -7. Values must first pass
                    ' Utilities.CheckMinus and then the general check below with the range -7 to
                    ' 99. For example, -3 is kept if CheckMinus accepts it, while -8 is restored.
                    ' Before version 24 the range is 0 to 99 and is checked right here.
                    If MemoryVersion >= 24 Then
                        min_value = -7 'minimum
                    Else
                        min_value = 0
                    End If


                    If Not MemoryVersion < 24 Then
                        If Not Utilities.CheckMinus(tempSingle) Then
                            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                            Exit Sub
                        End If
                    Else
                        If Utilities.CheckMinMaxValue(tempSingle, min_value, max_value) Then
                            help_array(row_num, col_num) = dg_table.Item(row_num, col_num, -1)
                            Exit Sub
                        Else
                            Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
                            dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                            Exit Sub
                        End If
                    End If

                ' Column 2 is always 0 to 99 and returns here, so the general check below is not
                ' reached.
                Case 2
                    max_value = 99 'range
                    min_value = 0   'minimum

                    If Utilities.CheckMinMaxValue(tempSingle, min_value, max_value) Then
                        dg_table.Item(row_num, col_num, -1) = dg_table.Item(row_num, col_num, -1)
                        help_array(row_num, col_num) = dg_table.Item(row_num, col_num, -1)
                        Exit Sub
                    Else
                        Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
                        dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                        Exit Sub
                    End If

            End Select
            ' Reached by column 0, by column 1 from version 24, and by any other column. Another
            ' column keeps min and max at 0, so only 0 passes.
            If Utilities.CheckMinMaxValue(tempSingle, min_value, max_value) Then
                dg_table.Item(row_num, col_num, -1) = tempSingle
                help_array(row_num, col_num) = dg_table.Item(row_num, col_num, -1)
            Else
                Utilities.ShowMinMaxMsg(Language.Item("PP_Message5"), min_value, max_value)
                dg_table.Item(row_num, col_num, -1) = help_array(row_num, col_num)
                Exit Sub
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::ValueValidationVer1")
        End Try
    End Sub

    Private Sub UpdateDownGrid(ByVal col_num As Integer, ByVal TheGridDt As DataTable)
        Dim i As Integer
        Dim my_key As Single
        Dim dg_prop As New GridProperties
        ' my_key is the offset added to every value shown in the lower grid. It is converted to
        ' display units by WeightToView.
        If m_intMemoryVersion >= 22 Then 'weight offset
            my_key = WeightToView(_Offset.Offset_BirdCurve, False)
        Else
            my_key = 0
        End If
        Try

            If WeightUnit = WeightUnits.pound Then
                ' Before the first row's day, the first row's weight plus the offset is shown
                ' without interpolation.
                If m_intGrowthDay < TheGridDt.Rows(0)(0) Then
                    m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.00}", TheGridDt.Rows(0)(col_num) + (my_key))
                Else
                    i = 30
                    ' Walks back from row 30 to the last row with a nonzero day that is not after
                    ' the growth day. i is 1-based, so row i-1 is the step before today and row i is
                    ' the step after it. This relies on the days rising down the grid.
                    Do While i > 1 And (m_intGrowthDay < TheGridDt.Rows(i - 1)(0) Or TheGridDt.Rows(i - 1)(0) = 0)
                        i -= 1
                    Loop
                    ' Example: days 0, 7, 14 followed by zero rows, with growth day 10. The loop
                    ' stops at i = 2, so row 1 (day 7) is the base.
                    m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.00}", TheGridDt.Rows(i - 1)(col_num) + (my_key))
                    If i < 30 Then
                        ' Adds a share of the step to the next row: (next weight - base weight) *
                        ' ((growth day + GetTime/1440) - base day) / (next day - base day). With
                        ' 0.20 at day 7, 0.48 at day 14 and GetTime 0, this gives 0.20 + 0.28 * 3
                        ' / 7 = 0.32. The formatted text is added back as a number.
                        If TheGridDt.Rows(i)(col_num) > 0 And TheGridDt.Rows(i)(0) - TheGridDt.Rows(i - 1)(0) Then
                            m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.00}", m_objDtForDownGrid.Rows(0)(col_num) + ((TheGridDt.Rows(i)(col_num) - TheGridDt.Rows(i - 1)(col_num)) * ((m_intGrowthDay + (_Time.GetTime / 1440)) - TheGridDt.Rows(i - 1)(0)) / (TheGridDt.Rows(i)(0) - TheGridDt.Rows(i - 1)(0))))

                        End If
                    End If
                    ' While the shown value equals 1, the walk moves up a row and shows that row's
                    ' weight plus the offset, without interpolation.
                    Do While m_objDtForDownGrid.Rows(0)(col_num) = 1 And i > 1
                        i -= 1
                        m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.00}", TheGridDt.Rows(i - 1)(col_num) + (my_key))
                    Loop
                End If

            Else
                If m_intGrowthDay < TheGridDt.Rows(0)(0) Then
                    m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.000}", TheGridDt.Rows(0)(col_num) + (my_key))
                Else
                    i = 30
                    ' This is the same walk as the pound branch, but with three decimals.
                    Do While i > 1 And (m_intGrowthDay < TheGridDt.Rows(i - 1)(0) Or TheGridDt.Rows(i - 1)(0) = 0)
                        i -= 1
                    Loop
                    m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.000}", TheGridDt.Rows(i - 1)(col_num) + (my_key))
                    If i < 30 Then
                        If TheGridDt.Rows(i)(col_num) > 0 And TheGridDt.Rows(i)(0) - TheGridDt.Rows(i - 1)(0) Then
                            m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.000}", m_objDtForDownGrid.Rows(0)(col_num) + ((TheGridDt.Rows(i)(col_num) - TheGridDt.Rows(i - 1)(col_num)) * ((m_intGrowthDay + (_Time.GetTime / 1440)) - TheGridDt.Rows(i - 1)(0)) / (TheGridDt.Rows(i)(0) - TheGridDt.Rows(i - 1)(0))))

                        End If
                    End If
                    Do While m_objDtForDownGrid.Rows(0)(col_num) = 1 And i > 1
                        i -= 1
                        m_objDtForDownGrid.Rows(0)(col_num) = String.Format("{0:0.000}", TheGridDt.Rows(i - 1)(col_num) + (my_key))
                    Loop
                End If
            End If
            dg_prop.Data = m_objDtForDownGrid
            ' The lower grid is only redrawn through this delegate; filling m_objDtForDownGrid
            ' alone does not update the screen.
            m_objUpdateLowerGridMethod.Invoke(dg_prop)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "BirdCurve::ValueValidationDownGrid")
        End Try

    End Sub
    ''' <summary>
    ''' Handles mouse-up on the chart built by LoadChart. Series s is taken to be grid column s+1,
    ''' and point p to be row p of my_dt.
    ''' </summary>
    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim tmp_chart As Dundas.Charting.WinControl.Chart = sender
        Dim BreakFlag As Boolean = False
        For s As Integer = 0 To tmp_chart.Series.Count - 1
            If tmp_chart.Series(s).Enabled Then
                Dim points As Dundas.Charting.WinControl.DataPointCollection = tmp_chart.Series(s).Points
                For p As Integer = 0 To points.Count - 1
                    Dim point As Dundas.Charting.WinControl.DataPoint = points(p)
                    Dim y_values As Double() = point.YValues
                    ' Each point is formatted with its series format so that it compares as text
                    ' with the cell in my_dt. Only the first differing point is written and
                    ' validated, and then the scan stops.
                    Dim y_str As String = String.Format("{0:" + m_objChart.SeriesFormat(s) + "}", y_values(0))
                    If my_dt.Item(p, s + 1, -1) <> y_str Then
                        my_dt.Item(p, s + 1, -1) = y_str
                        ValueValidation(p, s + 1, my_dt)
                        BreakFlag = True
                        Exit For
                    End If
                Next
            End If
            If BreakFlag Then Exit For
        Next
        ' Every point is reloaded from my_dt. A value that validation rejected and restored snaps
        ' back to the stored value on the chart.
        For i As Integer = 0 To tmp_chart.Series.Count - 1
            For j As Integer = 0 To tmp_chart.Series(i).Points.Count - 1
                Dim tmp_point As Dundas.Charting.WinControl.DataPoint = tmp_chart.Series(i).Points(j)
                tmp_point.YValues(0) = my_dt.Item(j, i + 1, -1)
            Next
        Next
        ' The chart is redrawn only when a point was written to the grid.
        If BreakFlag Then
            tmp_chart.Invalidate()
        End If
    End Sub
    Public Overrides Sub UpdateVariables(ByRef param As Byte)
        param = m_enumScaleMode
    End Sub
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))
        ' Reads ScaleMode through the late-bound _GlobalSetting, while the Byte overload returns
        ' m_enumScaleMode.
        VariablesList.Add(_GlobalSetting.ScaleMode)
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        ' Dropping the previous chart first means a repeated right-click builds a new chart, and
        ' the new handler below is attached to that chart.
        m_objChart = Nothing 'in case the user will click with the right button several times
        Dim tmp_table As New DataTable
        Dim start_row As Integer = 0

        tmp_table = dg_table.GetDataTable.Copy
        ' start_row counts the leading rows whose day, read with Val, rises strictly. It stops at
        ' the first row that does not rise. For days 0, 7, 14, 0, 0 it is 3, and that count is
        ' passed to the chart.
        For i As Integer = 0 To tmp_table.Rows.Count - 1
            If i = 0 Then
                start_row += 1
            Else
                If Val(tmp_table.Rows(i).Item(0)) > Val(tmp_table.Rows(i - 1).Item(0)) Then
                    start_row += 1
                Else
                    Exit For
                End If
            End If
        Next
        m_objChart = New ZalviNo.Chart(tmp_table, form_title, start_row, file_path, TableCaption, 17, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        ' This matches the upper limit of 99 that ValueValidation applies to weights.
        m_objChart.MaxYAxis = 99

        m_objChart.InitializeChart()
        ' Chart formats use two decimals for pounds and three otherwise, so the text comparison in
        ' ChangeChartValues matches the grid's formatting.
        For i As Integer = 0 To m_objChart.NumberOfSeries - 1
            If weight_unit = WeightUnits.pound Then
                m_objChart.SeriesFormat(i) = "0.00"
            Else
                m_objChart.SeriesFormat(i) = "0.000"
            End If
        Next
        ' The grid table is kept so that ChangeChartValues can write and validate edits made on
        ' the chart.
        my_dt = dg_table
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues
        m_objChart.ShowChart()
        Return True
    End Function
    ''' <summary>
    ''' Set by LoadChart. It is Nothing until a chart has been loaded, so ChangeChartValues depends
    ''' on LoadChart running first.
    ''' </summary>
    Private my_dt As datagridTable
    Private t_date As String
    Private dd1 As Integer
    Private arr_tdate(13) As String
    Private arr_dd1(13) As Integer
    Private arr_week(13) As Integer
End Class
