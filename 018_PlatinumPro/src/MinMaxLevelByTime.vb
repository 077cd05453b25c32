' Holds a time-of-day schedule of minimum and maximum levels and moves it between a raw conversion
' buffer, an editable grid and a chart whose points can be dragged. CopyData fills or empties the
' struct array, ConvertDataFromStructureToDataTable and UpdateStruct carry it to and from the
' grid, and LoadChart plots the grid while ChangeChartValues writes chart drags back into it.
' InitializeTable must run before SetRowsAndColsNum, because it may enlarge the array and with it
' the row count. Array element 0 travels through the buffer but never reaches the grid; grid row r
' always maps to element r + 1.
Imports Dundas.Charting.WinControl
Imports ZalviNo

Public Class MinMaxLevelByTime
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Element count: 11 by default, raised to 31 in InitializeTable for memory version 16 and
    ''' above, which gives 10 or 30 grid rows.
    ''' </summary>
    Private ARRAY_SIZE As Int16 = 11
    Private Min_Max_Level(ARRAY_SIZE - 1) As MinMaxLevelByTime_Struct
    ''' <summary>
    ''' Late bound because it may hold either a ToolStrip item or a Button, as found by
    ''' SetTheSetPointButton.
    ''' </summary>
    Private set_button
    ''' <summary>
    ''' Grid table kept by LoadChart so that the chart's mouse handler can read and write its cells.
    ''' </summary>
    Private my_dt As DalnoMex.datagridTable
    ''' <summary>
    ''' Top of the chart's Y axis, set to 30 in InitializeTable whatever the memory version.
    ''' </summary>
    Private MAX_LEVEL As Byte

    Public Sub New()
        Me.m_intTableCommandID = 32
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        If m_intMemoryVersion >= 16 Then
            ARRAY_SIZE = 31
            ' ReDim without Preserve starts a fresh array of the larger size.
            ReDim Min_Max_Level(ARRAY_SIZE - 1)
        End If
        MAX_LEVEL = 30
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        Dim intr_stp As Int16 = 0
        Dim indx_a As Integer
        ' Each pass consumes one record of struct length, starting at buffer position 1, with min,
        ' max and From at offsets 0, 1 and 2; record k goes into element k, so element 0 receives
        ' the first record.
        For indx_a = 1 To Me.m_intTotalTableDataSize Step Len(Min_Max_Level(1))
            DalnoMex.Utilities.ElementConverter(conv_buf, Min_Max_Level(intr_stp).min, data_direction, indx_a)
            DalnoMex.Utilities.ElementConverter(conv_buf, Min_Max_Level(intr_stp).max, data_direction, indx_a + 1)
            DalnoMex.Utilities.ElementConverter(conv_buf, Min_Max_Level(intr_stp).From, data_direction, indx_a + 2)
            intr_stp += 1
        Next indx_a
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Me.SetTheSetPointButton(dg_display)
        ' The set-point button starts disabled each time the grid is prepared.
        If set_button IsNot Nothing Then
            set_button.Enabled = False
        End If
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_P_From").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("MinLevel").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("MaxLevel").ToString
        Dim intr As Integer
        For intr = 0 To Me.m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(intr) = DataGridViewContentAlignment.MiddleCenter
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One row fewer than the array, because element 0 is not shown.
        m_intTableTotalRows = ARRAY_SIZE - 1
        m_intTableTotalColumns = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Dim intr As Integer
        For intr = 1 To m_intTableTotalRows
            ' Grid row intr - 1 shows element intr, so with 11 elements rows 0 to 9 hold elements
            ' 1 to 10; column 0 holds From as a time string.
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(Min_Max_Level(intr).From), intr - 1, 0)
            dg_table.AddData(Min_Max_Level(intr).min, intr - 1, 1)
            dg_table.AddData(Min_Max_Level(intr).max, intr - 1, 2)
        Next intr

        MyBase.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim intr As Integer
        For intr = 1 To m_intTableTotalRows
            Min_Max_Level(intr).From = DalnoMex.Utilities.FromTimeToNum(CStr(dg_table(intr - 1, 0, -1)))
            ' CByte throws for a cell that is not numeric or lies outside 0 to 255, leaving
            ' earlier rows already written.
            Min_Max_Level(intr).min = CByte(dg_table(intr - 1, 1, -1))
            Min_Max_Level(intr).max = CByte(dg_table(intr - 1, 2, -1))
        Next intr

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        m_objChart = Nothing
        Dim dt As New DataTable
        Dim p_count As Integer = 0
        dt = dg_table.GetDataTable.Copy
        Dim rowDate1, rowDate0 As DateTime
        ' Counts the leading rows whose times strictly rise and stops at the first that does not;
        ' for example 06:00, 09:00, 14:00, 00:00 gives 3, so the chart gets only the first three
        ' points.
        For row = 0 To dt.Rows.Count - 1
            If row = 0 Then
                p_count += 1
            Else
                rowDate1 = TimeValue(CStr(dt.Rows(row)(0)))
                rowDate0 = TimeValue(CStr(dt.Rows(row - 1)(0)))
                If rowDate1.ToOADate > rowDate0.ToOADate Then
                    p_count += 1
                Else
                    Exit For
                End If
            End If
        Next row

        m_objChart = New ZalviNo.Chart(dt, form_title, p_count, file_path, Me.TableCaption, 5, 0)
        m_objChart.Language = MyBase.LangCollection
        m_objChart.AllowUpdateChart = True
        m_objChart.MaxYAxis = MAX_LEVEL
        m_objChart.InitializeChart()
        m_objChart.AxisXTitle = dt.Columns(0).Caption
        Dim intr As Integer
        For intr = 0 To m_objChart.NumberOfSeries - 1
            ' Format "0" shows whole numbers; ChangeChartValues uses the same format when
            ' comparing points with grid cells.
            m_objChart.SeriesFormat(intr) = "0"
        Next intr
        my_dt = dg_table
        ' The handler is attached to the chart created by this call.
        AddHandler CType(m_objChart.ActiveChart, Control).MouseUp, AddressOf Me.ChangeChartValues
        m_objChart.ShowChart()
        Return True

    End Function

    ''' <summary>
    ''' Series s maps to grid column s + 1 and point p to grid row p, so series 0 edits Min and
    ''' series 1 edits Max.
    ''' </summary>
    Private Sub ChangeChartValues(sender As Object, e As MouseEventArgs)
        Dim cht_chart = CType(sender, Dundas.Charting.WinControl.Chart)
        Dim value_changed As Boolean = False
        Dim intr_sseries As Integer
        For intr_sseries = 0 To cht_chart.Series.Count - 1
            If cht_chart.Series.Item(intr_sseries).Enabled Then
                Dim current_series = cht_chart.Series.Item(intr_sseries).Points
                Dim intr_sspoints As Integer
                For intr_sspoints = 0 To current_series.Count - 1
                    Dim current_point As DataPoint = current_series.Item(intr_sspoints)
                    Dim p_values() As Double = current_point.YValues
                    If my_dt(intr_sspoints, intr_sseries + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(intr_sseries) & "}", p_values(0)) Then
                        my_dt(intr_sspoints, intr_sseries + 1) = String.Format("{0:" & m_objChart.SeriesFormat(intr_sseries) & "}", p_values(0))
                        ValueValidation(intr_sspoints, intr_sseries + 1, my_dt)
                        value_changed = True
                        ' Only the first differing cell is written and validated for each mouse
                        ' release.
                        Exit For
                    End If

                Next intr_sspoints
            End If
            If value_changed Then
                Exit For
            End If

        Next intr_sseries

        ' Reloads every point from the grid so the chart shows the grid's values after validation.
        For intr_a As Integer = 0 To cht_chart.Series.Count - 1
            For intr_l2 As Integer = 0 To cht_chart.Series.Item(intr_a).Points.Count - 1
                Dim temp_value As DataPoint = cht_chart.Series.Item(intr_a).Points.Item(intr_l2)
                temp_value.YValues(0) = my_dt(intr_l2, intr_a + 1)
            Next intr_l2
        Next intr_a

        ' Redraws only when a cell was changed.
        If value_changed Then
            cht_chart.Invalidate()
        End If


    End Sub

    ''' <summary>
    ''' Tries the toolbar's btnSet first, then a cmdSetPoint button next to the grid; a missing
    ''' parent or a wrong control type is caught and leaves set_button as Nothing.
    ''' </summary>
    Private Sub SetTheSetPointButton(dg_display As DalnoMex.datagridDisplay)
        Try
            set_button = CType(dg_display.TheDataGrid.Parent.Parent.Controls.Item("ToolStrip1"), ToolStrip).Items.Item("btnSet")
        Catch ex As Exception
            set_button = Nothing
        End Try
        If set_button Is Nothing Then
            Try
                set_button = CType(dg_display.TheDataGrid.Parent.Controls.Item("cmdSetPoint"), Button)

            Catch ex As Exception
                set_button = Nothing
            End Try
        End If
    End Sub

End Class
