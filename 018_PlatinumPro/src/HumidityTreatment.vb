' Holds a humidity treatment table of 20 rows, each a day, a humidity target and two further short
' values, and moves it between the shared byte buffer conv_buf, an editable grid and a draggable
' chart. Data arrives through CopyDataForReceive into m_listStructHumidityTreatment and is shown
' by ConvertDataFromStructureToDataTable. Edited cells pass through ValueValidation, and
' UpdateStruct writes the grid back into the list before CopyDataForTransmit packs it.
' InitializeTable has to run before SetRowsAndColsNum and PrepareGridForDisplay, because the
' column count comes from the header list. m_structHumidityTreatment is a working record that
' every method overwrites.
Imports DalnoMex


Public Class HumidityTreatment
    Inherits cPlatinumProTable


    Private Const DAY_COL As Byte = 0
    Private Const HUMIDITY_COL As Byte = 1
    Private Const DELAY_COL As Byte = 2
    Private Const DURATION_COL As Byte = 3

    ''' <summary>
    ''' One record, with all four fields Short. Each is converted with step size 1 in the order Day,
    ''' Target, Duration, _On, which is the buffer layout of every record.
    ''' </summary>
    Protected Class HumidityTreatment_Struct
        Public Day As Short
        Public Target As Short
        Public Duration As Short
        Public _On As Short
    End Class

    ''' <summary>
    ''' Rows in grid order. After CopyDataForReceive it holds m_intTableTotalRows entries, and
    ''' CopyDataForTransmit indexes into it by row, so a receive must fill it first.
    ''' </summary>
    Protected m_listStructHumidityTreatment As New List(Of HumidityTreatment_Struct)
    ''' <summary>
    ''' Scratch record reused by every loop; after any call it holds whichever row was handled last.
    ''' </summary>
    Protected m_structHumidityTreatment As HumidityTreatment_Struct

    ''' <summary>
    ''' Grid handed from LoadChart to the chart mouse handler, so chart edits land in the same
    ''' table.
    ''' </summary>
    Protected m_objDgTable As datagridTable
    Protected m_listColumnsHeader As New List(Of String)

    Public Sub New()

        m_intTableCommandID = 34
        _ShowColumnsHeader = True

        enable_send_to = True
        ' The row count drives both buffer loops, so the buffer carries one leading record plus 20
        ' rows, 21 records of four shorts.
        m_intTableTotalRows = 20

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As System.Collections.Generic.List(Of Object) = Nothing)

        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        ' Clearing first keeps the list at exactly four headers if InitializeTable runs again;
        ' SetRowsAndColsNum takes the column count from it.
        m_listColumnsHeader.Clear()
        m_listColumnsHeader.AddRange(New String() {Language("PP_Day"), _
                                                   Language("PP_Humidity"), _
                                                   Language("HumidityTreatment.Delay"), _
                                                   Language("HumidityTreatment.Duration")})

    End Sub


    Protected Overrides Sub CopyDataForReceive()

        Dim i As Integer

        Dim step_size As Integer = 1

        ' The list is rebuilt on each receive, so grid edits not yet written back are replaced.
        m_listStructHumidityTreatment.Clear()

        ' One leading record is read before the rows and is not added to the list; it moves the
        ' buffer position by four elements, so row 0 starts at the fifth.
        m_structHumidityTreatment = New HumidityTreatment_Struct

        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Day, m_enumDataDirection, step_size)
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Target, m_enumDataDirection, step_size)
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Duration, m_enumDataDirection, step_size)
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment._On, m_enumDataDirection, step_size)

        For i = 0 To m_intTableTotalRows - 1

            ' A new object per row is needed because the list stores references; reusing one
            ' object would make every row identical.
            m_structHumidityTreatment = New HumidityTreatment_Struct

            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Day, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Target, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Duration, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment._On, m_enumDataDirection, step_size)

            m_listStructHumidityTreatment.Add(m_structHumidityTreatment)

        Next

    End Sub

    Protected Overrides Sub CopyDataForTransmit()

        Dim i As Integer

        Dim step_size As Integer = 1

        ' The leading record is written from the working record as it stands, giving the same
        ' layout as on receive: one record, then m_intTableTotalRows rows.
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Day, m_enumDataDirection, step_size)
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Target, m_enumDataDirection, step_size)
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Duration, m_enumDataDirection, step_size)
        Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment._On, m_enumDataDirection, step_size)

        For i = 0 To m_intTableTotalRows - 1

            ' List.Item throws if the list holds fewer rows than m_intTableTotalRows, so a receive
            ' must have filled it.
            m_structHumidityTreatment = m_listStructHumidityTreatment.Item(i)

            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Day, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Target, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment.Duration, m_enumDataDirection, step_size)
            Utilities.ElementConverterA(conv_buf, m_structHumidityTreatment._On, m_enumDataDirection, step_size)

        Next


    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.CaptionText = m_strTableCaption
        dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = m_listColumnsHeader.Item(DAY_COL)
        dg_display.TheDataGrid.Columns(HUMIDITY_COL).HeaderText = m_listColumnsHeader.Item(HUMIDITY_COL)
        dg_display.TheDataGrid.Columns(DELAY_COL).HeaderText = m_listColumnsHeader.Item(DELAY_COL)
        dg_display.TheDataGrid.Columns(DURATION_COL).HeaderText = m_listColumnsHeader.Item(DURATION_COL)

        Dim i As Integer

        ' Relies on m_intTableTotalColumns from SetRowsAndColsNum; every column shows whole
        ' numbers, centred.
        For i = 0 To m_intTableTotalColumns - 1

            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0}"

        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = m_listColumnsHeader.Count

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        Dim i As Integer

        For i = 0 To m_listStructHumidityTreatment.Count - 1

            m_structHumidityTreatment = m_listStructHumidityTreatment.Item(i)

            ' Duration fills the delay column and _On fills the duration column; UpdateStruct
            ' reads back with the same mapping, so values round-trip unchanged.
            dg_table.AddData(m_structHumidityTreatment.Day, i, DAY_COL)
            dg_table.AddData(m_structHumidityTreatment.Target, i, HUMIDITY_COL)
            dg_table.AddData(m_structHumidityTreatment.Duration, i, DELAY_COL)
            dg_table.AddData(m_structHumidityTreatment._On, i, DURATION_COL)

        Next

        ' The table is filled first and then passed to the base, so help_array, which
        ' ValueValidation restores from, matches the shown values.
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer

        For i = 0 To m_listStructHumidityTreatment.Count - 1

            m_structHumidityTreatment = m_listStructHumidityTreatment.Item(i)

            ' Removing and reinserting at index i keeps count and order unchanged while the record
            ' object is updated.
            m_listStructHumidityTreatment.RemoveAt(i)

            m_structHumidityTreatment.Day = dg_table(i, DAY_COL)
            m_structHumidityTreatment.Target = dg_table(i, HUMIDITY_COL)
            m_structHumidityTreatment.Duration = dg_table(i, DELAY_COL)
            m_structHumidityTreatment._On = dg_table(i, DURATION_COL)

            m_listStructHumidityTreatment.Insert(i, m_structHumidityTreatment)

        Next

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0

        Dim grid_value As Object


        grid_value = dg_table(row_num, col_num)
        ' An emptied cell gets its last accepted value back from help_array.
        If grid_value.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Both branches apply the same test: CheckMinus must pass and the value must be numeric,
        ' or the cell is restored.
        If MemoryVersion >= 24 And col_num <> 0 Then
            If Not Utilities.CheckMinus(grid_value) Or Not IsNumeric(grid_value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Else
            If Not Utilities.CheckMinus(grid_value) Or Not IsNumeric(grid_value) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If


        ' Limits: day 0 to 999, or -7 to 999 when MemoryVersion is 24 or more; delay 0 to 999;
        ' duration 0 to 9999; humidity 0 to 100. For example, 1200 passes in the duration column,
        ' but in the delay column it shows the message and restores the old value.
        Select Case col_num

            Case DAY_COL
                If MemoryVersion < 24 Then min = 0 Else min = -7
                max = 999

            Case DELAY_COL
                min = 0
                max = 999

            Case DURATION_COL
                min = 0
                max = 9999

            Case HUMIDITY_COL
                min = 0
                max = 100

        End Select

        If Not Utilities.CheckMinMaxValue(grid_value, min, max) Then

            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)

            dg_table(row_num, col_num) = help_array(row_num, col_num)

        Else
            ' An accepted value becomes the fallback for later rejections.
            help_array(row_num, col_num) = grid_value
        End If

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean

        Me.m_objChart = Nothing

        Dim chartDt As New DataTable


        ' Counts the leading run of rows whose column 0 strictly rises. Days 1, 3, 5, 5 give 3,
        ' because row 3 is not above row 2 and ends the count. An empty table gives 0, and Val
        ' reads non-numeric text as 0.
        Dim X_Num As Integer = 0

        ' The chart gets a copy, so only ChangeChartValues keeps chart and grid in step.
        chartDt = dg_table.GetDataTable.Copy

        Dim i As Integer = chartDt.Rows.Count
        For r As Integer = 0 To i - 1

            If r = 0 Then
                X_Num += 1
            Else


                If Val(chartDt.Rows(r).Item(0)) > Val(chartDt.Rows(r - 1).Item(0)) Then
                    X_Num += 1
                Else
                    Exit For
                End If
            End If
        Next

        m_objChart = New ZalviNo.Chart(chartDt, form_title, X_Num, file_path, TableCaption, 3, 0)
        m_objChart.Language = LangCollection

        m_objChart.AllowUpdateChart = True
        m_objChart.MaxYAxis = 999
        m_objChart.AxisYInterval = 50
        m_objChart.InitializeChart()


        For i = 0 To m_objChart.NumberOfSeries - 1
            m_objChart.SeriesFormat(i) = "0"
        Next

        m_objDgTable = dg_table

        ' Each LoadChart call builds a new chart and attaches this handler to it.
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues

        m_objChart.ShowChart()

        Return True

    End Function
    ''' <summary>
    ''' Series i maps to grid column i + 1 and point j to row j, since column 0 holds the day. The
    ''' first enabled point whose formatted Y differs from its cell is written and validated, and
    ''' the search stops. Every point is then reset from the grid, so a rejected drag snaps back.
    ''' Dragging humidity to 104.6 writes "105", fails the 0 to 100 range, restores the cell, and
    ''' returns the point to that value.
    ''' </summary>
    Private Sub ChangeChartValues(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        Dim tmpChrt As Dundas.Charting.WinControl.Chart = sender
        Dim CHange As Boolean = False

        For i = 0 To tmpChrt.Series.Count - 1
            If tmpChrt.Series(i).Enabled = True Then
                Dim tmpDPcol As Dundas.Charting.WinControl.DataPointCollection = tmpChrt.Series(i).Points
                For j As Integer = 0 To tmpDPcol.Count - 1
                    Dim tmpdP As Dundas.Charting.WinControl.DataPoint = tmpDPcol(j)
                    Dim tmpArr() As Double = tmpdP.YValues

                    If m_objDgTable(j, (i + 1)) <> String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", tmpArr(0)) Then
                        m_objDgTable(j, (i + 1)) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", tmpArr(0))

                        ValueValidation(j, i + 1, m_objDgTable)


                        CHange = True
                        Exit For
                    End If

                Next
            End If
            If CHange Then Exit For
        Next

        For i = 0 To tmpChrt.Series.Count - 1
            For j = 0 To tmpChrt.Series(i).Points.Count - 1
                Dim tmpPoint As Dundas.Charting.WinControl.DataPoint = tmpChrt.Series(i).Points(j)
                tmpPoint.YValues(0) = m_objDgTable(j, (i + 1))
            Next
        Next
        ' The chart is redrawn only when a cell changed.
        If CHange Then tmpChrt.Invalidate()

    End Sub

End Class
