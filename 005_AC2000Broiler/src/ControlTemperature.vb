''' <summary>
''' Holds a ten-row temperature curve; each row is a day number with vent, heat and cool
''' temperatures. CopyData moves the temp array to or from conv_buf,
''' ConvertDataFromStructureToDataTable shows it in the grid through ACTempToView, and UpdateStruct
''' stores edited rows back through TempToTransmit. ValueValidation limits heat to at most the row's
''' vent and cool to at least it, and restores the last accepted value from help_array when a cell
''' is rejected. LoadChart plots a copy of the grid. Moving points on that chart edits and validates
''' the grid, then reloads every point from it.
''' </summary>
Public Class ControlTemperature
    Inherits SolnoLio.cAC2000Table


    Structure Temperature_Struct
        Dim day As UInt16
        Dim Vent As Single
        Dim Heat As Single
        Dim cool As Single
    End Structure

    ''' <summary>
    ''' Ten entries, matching the ten rows from SetRowsAndColsNum; grid row i maps to temp(i).
    ''' </summary>
    Private temp(9) As Temperature_Struct

    ''' <summary>
    ''' Grid table kept by LoadChart for ChangeChartValues to edit.
    ''' </summary>
    Private m_dgt As DalnoMex.datagridTable ' My Table

    Sub New()
        m_intTableCommandID = Tablesi.Control_Temperature
        m_strTableName = "Temperature"
        m_boolUseGraph = True
        MyBase.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim index As Integer = 1
        ' One index is shared by every ElementConverter call, so the call order sets the layout,
        ' starting at index 1: day, Vent, Heat, cool for each of the ten entries in turn.
        For i = 0 To temp.Length - 1
            DalnoMex.Utilities.ElementConverter(conv_buf, temp(i).day, data_direction, index, MyBase.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp(i).Vent, data_direction, index, MyBase.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp(i).Heat, data_direction, index, MyBase.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, temp(i).cool, data_direction, index, MyBase.IsBigEndian)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Return DisplayDataGridVer1(dg_display)
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer
        For i = 0 To MyBase.m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = CStr(MyBase.Language("Ac2_Temp_Col" & CStr(i))).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Column 3 holds the cool value, and its header gets the Tunnel text appended in brackets.
        With dg_display.TheDataGrid.Columns(3)
            .HeaderText = .HeaderText & " (" & CStr(MyBase.Language("Tunnel")).ToString & ")"
        End With

        dg_display.ColumnFormat(0) = "{0:0}"
        dg_display.ColumnFormat(1) = "{0:0.0}"
        dg_display.ColumnFormat(2) = "{0:0.0}"
        dg_display.ColumnFormat(3) = "{0:0.0}"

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
        For i = 0 To MyBase.m_intTableTotalRows - 1
            ' Column 0 holds the stored day itself rather than a row number, and UpdateStructVer1
            ' reads it back.
            dg_table(i, 0) = temp(i).day
            dg_table(i, 1) = MyBase.ACTempToView(temp(i).Vent, False)
            dg_table(i, 2) = MyBase.ACTempToView(temp(i).Heat, False)
            dg_table(i, 3) = MyBase.ACTempToView(temp(i).cool, False)
        Next
        ' Runs after every cell is filled, so it sees the values just shown.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        UpdateStructVer1(dg_table, dg_display)
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer, j As Short
        Dim day As Short
        Dim SingleDay As Single
        For i = 0 To MyBase.m_intTableTotalRows - 1
            ' The day is read through CUShort, so a negative or non-numeric cell throws here.
            day = CUShort(dg_table(i, 0))
            SingleDay = 0
            ' The running sum is held in a Single, so fractional temperatures are kept. For
            ' example, 0.3 + 0.2 + 0.4 gives 0.9.
            For j = 1 To 3
                SingleDay = SingleDay + CSng(dg_table(i, j))
            Next
            ' A row whose three temperatures sum to zero is stored with day 0. For example, day 12
            ' with 0.0, 0.0 and 0.0 is sent as day 0.
            If SingleDay = 0 Then day = 0
            temp(i).day = day
            ' Grid values are converted with TempToTransmit before storing, while
            ' UpdateDataGridVer1 shows stored values through ACTempToView.
            temp(i).Vent = MyBase.TempToTransmit(dg_table(i, 1))
            temp(i).Heat = MyBase.TempToTransmit(dg_table(i, 2))
            temp(i).cool = MyBase.TempToTransmit(dg_table(i, 3))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min, max As Object
        Dim value As Object
        min = 0
        max = 0
        value = dg_table(row_num, col_num)
        Dim vent, heat, cool As Object
        vent = 0
        heat = 0
        cool = 0

        ' The row's three temperatures are read only for temperature columns. For column 0 they
        ' stay 0 and are not used.
        If col_num > 0 Then
            vent = dg_table(row_num, 1)
            heat = dg_table(row_num, 2)
            cool = dg_table(row_num, 3)
        End If

        ' Text that fails CheckMinus or is not numeric is replaced, without any message, by the
        ' last accepted value in help_array.
        If (Not DalnoMex.Utilities.CheckMinus(value)) Or (Not IsNumeric(value)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case col_num
            Case 0
                min = 0
                ' The day limit depends on the table version: 500 for version 1, 360 for version
                ' 2, and 299 for any other version.
                Select Case MyBase.Table_Version
                    Case 1
                        max = 500
                    Case 2
                        max = CShort(360)
                    Case Else
                        max = CShort(299)
                End Select

            Case 1
                min = MyBase.ACTempToView(0, False)
                max = MyBase.ACTempToView(50, False)

                ' When SensorTemperatureLimit is 0, the vent range becomes -10 to 40 instead of 0
                ' to 50; both ranges pass through ACTempToView.
                If MyBase.SensorTemperatureLimit = 0 Then
                    min = MyBase.ACTempToView(-10, False)
                    max = MyBase.ACTempToView(40, False)
                End If
                If (Not DalnoMex.Utilities.CheckMinMaxValue(value, min, max)) Then
                    DalnoMex.Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min, max)
                    dg_table(row_num, col_num) = help_array(row_num, col_num)
                Else
                    ' vent already holds the new value, because it was read from the edited cell,
                    ' and only one neighbour is moved. For example, vent 20 with heat 22 and cool
                    ' 25 sets heat to 20, while vent 27 with heat 18 and cool 25 sets cool to 27.
                    If vent < heat Then
                        heat = vent
                    ElseIf vent > cool Then
                        cool = vent
                    End If
                    ' All three cells and their help_array copies are written together. Exit Sub
                    ' then skips the shared range check below, since vent was already checked.
                    help_array(row_num, 1) = vent
                    help_array(row_num, 2) = heat
                    help_array(row_num, 3) = cool
                    dg_table(row_num, 1) = vent
                    dg_table(row_num, 2) = heat
                    dg_table(row_num, 3) = cool
                End If
                Exit Sub
            Case 2
                min = MyBase.ACTempToView(0, False)
                ' Heat may range from the view value of 0 up to the row's current vent, so it
                ' cannot be set above vent.
                max = vent
            Case 3
                ' Cool may range from the row's vent up to the view value of 50, or up to 40 when
                ' SensorTemperatureLimit is 0.
                min = vent
                max = MyBase.ACTempToView(50, False)

                If MyBase.SensorTemperatureLimit = 0 Then
                    min = vent
                    max = MyBase.ACTempToView(40, False)
                End If
        End Select

        ' An out-of-range value shows the limits and the cell reverts. An accepted value becomes
        ' the new help_array entry used for the next rejection.
        If (Not DalnoMex.Utilities.CheckMinMaxValue(value, min, max)) Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = value
        End If
    End Sub


    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim ds As New DataTable
        ' The chart gets a copy of the grid's DataTable, so grid changes reach it only through
        ' ChangeChartValues.
        ds = dg_table.GetDataTable.Copy

        m_objChart = New ZalviNo.Chart(ds, form_title, file_path, MyBase.TableCaption, ZalviNo.StartRange.SR_ControlTemperature, 0)
        m_objChart.Language = MyBase.LangCollection
        m_objChart.AllowUpdateChart = True
        m_objChart.ShowUpToMax = True
        m_objChart.InitializeChart()
        m_dgt = dg_table

        ' m_dgt is set just above, so the handler has a grid to write to as soon as it can fire.
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues

        m_objChart.ShowChart()
        Return True
    End Function

    Private Sub ChangeChartValues(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim chr As Dundas.Charting.WinControl.Chart
        chr = CType(sender, Dundas.Charting.WinControl.Chart)
        Dim value_changed As Boolean = False

        ' Series indexes start at 0 here, so series 0 maps to grid column 1 (vent), series 1 to
        ' heat and series 2 to cool.
        For i As Integer = 0 To chr.Series.Count - 1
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
                            ' with the cell. A difference is written to the grid and validated,
                            ' which may revert or adjust it.
                            If m_dgt(j, i + 1) <> (String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", y_values(0))) Then
                                m_dgt(j, i + 1) = (String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", y_values(0)))
                                ValueValidation(j, i + 1, m_dgt)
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
        For i As Integer = 0 To chr.Series.Count - 1
            ' Every point is reloaded from the grid, so rejected or adjusted values, including
            ' neighbours moved by a vent change, show on the chart.
            For j As Integer = 0 To chr.Series.Item(i).Points.Count - 1
                Dim datapoint As Dundas.Charting.WinControl.DataPoint
                datapoint = chr.Series.Item(i).Points.Item(j)
                datapoint.YValues(0) = CType(m_dgt(j, i + 1), Double)
            Next
        Next

        ' The chart is redrawn only when a cell was changed.
        If value_changed Then
            chr.Invalidate()
        End If

    End Sub

End Class
