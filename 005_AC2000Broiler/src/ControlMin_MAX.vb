' Holds a ten-row minimum/maximum level table in one of two layouts, chosen by MyBase.MinMaxMode.
' A value of 1 selects the day-keyed m_structMin_MAx array, and any other value selects the
' time-keyed m_structMin_MAx_Time array. CopyData moves the active array to or from conv_buf,
' ConvertDataFromStructureToDataTable fills the grid table from it, and UpdateStruct writes the
' edited grid back. All of these methods must see the same MinMaxMode, or the grid columns are
' read in the other layout. LoadChart plots a copy of the grid and keeps the grid itself, so
' points moved on the chart are written back and validated.
Partial Public Class ControlMin_MAX
    Inherits SolnoLio.cAC2000Table

    Structure Min_MAx
        Dim Day As Short
        Dim Min As Byte
        Dim Max As Byte
    End Structure

    Structure Min_Max_Time
        Dim From As Short
        Dim min As Byte
        Dim max As Byte
    End Structure


    ''' <summary>
    ''' Both arrays hold ten entries (indexes 0 to 9), which matches the ten rows set in
    ''' SetRowsAndColsNum. The loops below index them by grid row, so the row count must not exceed
    ''' ten.
    ''' </summary>
    Public m_structMin_MAx(9) As Min_MAx
    Public m_structMin_MAx_Time(9) As Min_Max_Time ' Used when using minmax in time mode

    ''' <summary>
    ''' Set by LoadChart and read by ChangeChartValues, which edits this grid table when chart
    ''' points are moved.
    ''' </summary>
    Private my_dt As DalnoMex.datagridTable    ' My Table

    Sub New()
        m_intTableCommandID = Tablesi.Control_MinMaxLevel
        m_strTableName = "Min/Max Level"
        m_boolUseGraph = True
        MyBase.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim index As Integer = 1

        ' The same index variable is passed to every ElementConverter call, so the call order
        ' fixes the buffer layout, starting at index 1: Day, Min, Max for entry 0, then entry 1,
        ' and so on to entry 9. Only the array for the current mode is copied.
        If MyBase.MinMaxMode = 1 Then
            For i = 0 To m_structMin_MAx.Length - 1
                DalnoMex.Utilities.ElementConverter(conv_buf, m_structMin_MAx(i).Day, data_direction, index, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_structMin_MAx(i).Min, data_direction, index, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_structMin_MAx(i).Max, data_direction, index, MyBase.IsBigEndian)
            Next
        Else
            For i = 0 To m_structMin_MAx_Time.Length - 1
                DalnoMex.Utilities.ElementConverter(conv_buf, m_structMin_MAx_Time(i).From, data_direction, index, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_structMin_MAx_Time(i).min, data_direction, index, MyBase.IsBigEndian)
                DalnoMex.Utilities.ElementConverter(conv_buf, m_structMin_MAx_Time(i).max, data_direction, index, MyBase.IsBigEndian)
            Next
        End If

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer1(dg_display)
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        If MyBase.MinMaxMode = 1 Then
            ' Header text comes from language keys built from the column number. For example,
            ' column 2 uses Ac2_Min_Col2 in day mode and Ac2_Min_1Col2 in time mode.
            For i = 0 To MyBase.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = CStr(MyBase.Language("Ac2_Min_Col" & CStr(i))).ToString
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
        Else
            For i = 0 To MyBase.m_intTableTotalColumns - 1
                dg_display.TheDataGrid.Columns(i).HeaderText = CStr(MyBase.Language("Ac2_Min_1Col" & CStr(i))).ToString
                dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            Next
        End If

        ' Column 0 shows the generated row number, so it is locked against editing.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:0}"
        dg_display.ColumnFormat(2) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 4
        MyBase.m_intTableTotalRows = 10
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer
        If MyBase.MinMaxMode = 1 Then
            For i = 0 To MyBase.m_intTableTotalRows - 1
                ' Column 0 is the one-based row number, so array entry 0 shows as row 1.
                ' UpdateStructVer1 never reads it back.
                dg_table(i, 0) = i + 1
                dg_table(i, 1) = m_structMin_MAx(i).Day
                dg_table(i, 2) = m_structMin_MAx(i).Min
                dg_table(i, 3) = m_structMin_MAx(i).Max
            Next
        Else
            For i = 0 To MyBase.m_intTableTotalRows - 1
                dg_table(i, 0) = i + 1
                ' In time mode the stored number is shown as time text through FromNumToTime, and
                ' UpdateStructVer1 turns it back with FromTimeToNum.
                dg_table(i, 1) = DalnoMex.Utilities.FromNumToTime(m_structMin_MAx_Time(i).From)
                dg_table(i, 2) = m_structMin_MAx_Time(i).min
                dg_table(i, 3) = m_structMin_MAx_Time(i).max
            Next
        End If

        ' Runs after every cell is filled, so it sees the values just shown.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer1(dg_table, dg_display)
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer
        If MyBase.MinMaxMode = 1 Then
            For i = 0 To MyBase.m_intTableTotalRows - 1
                ' CShort and CByte throw if a cell holds non-numeric text or a value outside the
                ' target type. For example, a Min of 300 does not fit a Byte.
                m_structMin_MAx(i).Day = CShort(dg_table(i, 1))
                m_structMin_MAx(i).Min = CByte(dg_table(i, 2))
                m_structMin_MAx(i).Max = CByte(dg_table(i, 3))
            Next
        Else
            For i = 0 To MyBase.m_intTableTotalRows - 1
                m_structMin_MAx_Time(i).From = DalnoMex.Utilities.FromTimeToNum(CStr(dg_table(i, 1)))
                m_structMin_MAx_Time(i).min = CByte(dg_table(i, 2))
                m_structMin_MAx_Time(i).max = CByte(dg_table(i, 3))
            Next
        End If

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim ds As New DataTable
        ' The chart is built from a copy of the grid's DataTable, so drawing does not touch the
        ' grid. Edits reach the grid only through ChangeChartValues.
        ds = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(ds, form_title, file_path, MyBase.TableCaption, ZalviNo.StartRange.SR_MinMax, 0)
        m_objChart.Language = MyBase.LangCollection
        m_objChart.AllowUpdateChart = True
        m_objChart.ShowUpToMax = True

        m_objChart.InitializeChart()
        my_dt = dg_table

        ' my_dt is assigned just above, so the handler has a grid to write to as soon as it can
        ' fire.
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues

        m_objChart.ShowChart()

        Return True
    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim chr As Dundas.Charting.WinControl.Chart
        chr = CType(sender, Dundas.Charting.WinControl.Chart)
        Dim value_changed As Boolean = False
        ' Series start at 1 and points at 0. Series 0 is neither written to the grid nor
        ' reloaded from it. Series i maps to grid column i + 1.
        For i As Integer = 1 To chr.Series.Count - 1
            'finding the right series 
            If chr.Series(i).Enabled Then

                'change the relvant values on the table
                'update the table
                With chr.Series(i).Points
                    For j As Integer = 0 To .Count - 1
                        With .Item(j)
                            Dim y_values() As Double
                            y_values = .YValues
                            ' Formats the point's Y value with the series format and compares it
                            ' with the cell. Only a difference counts as a user edit; it is
                            ' written to the grid and passed to ValueValidation.
                            If my_dt(j, i + 1) <> (String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", y_values(0))) Then
                                my_dt(j, i + 1) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", y_values(0))
                                ValueValidation(j, i + 1, my_dt)
                                value_changed = True
                            End If
                        End With
                    Next
                End With

            End If
            ' Scanning stops after the first series that held a change.
            If value_changed Then
                Exit For
            End If
        Next

        ' the table values are updated , update the chart values
        For i As Integer = 1 To chr.Series.Count - 1
            ' Every point is reloaded from the grid, so a value that ValueValidation replaced
            ' snaps back to what the grid now holds.
            For j As Integer = 0 To chr.Series.Item(i).Points.Count - 1
                Dim datapoint As Dundas.Charting.WinControl.DataPoint
                datapoint = chr.Series.Item(i).Points.Item(j)
                datapoint.YValues(0) = CType(my_dt(j, i + 1), Double)
            Next
        Next

        ' The chart is redrawn only when a cell was changed.
        If value_changed Then
            chr.Invalidate()
        End If

    End Sub

End Class
