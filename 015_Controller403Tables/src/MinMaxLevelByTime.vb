' Holds a time-based table of minimum and maximum levels, where each row pairs a start time with a
' min and a max level, and moves it between the communication buffer, an array of records and an
' editing grid. CopyData fills or drains the array through conv_buf,
' ConvertDataFromStructureToDataTable pushes the array into the grid, and UpdateStruct pulls
' edited grid values back, with grid row r mapped to array element r + 1. Every overridden entry
' point acts only when Table_Version is 1. LoadChart plots the grid and keeps a reference to it,
' so points dragged on the chart with the mouse are written back into the grid and checked by
' validation.
Imports DalnoMex.Utilities
Imports System.Data.SqlClient
Imports System.Data
Imports DalnoMex
Imports ZalviNo
Imports Dundas.Charting.WinControl
Imports SolnoLio
Imports System.Linq
Imports System.Windows.Forms

Partial Public Class MinMaxLevelByTime
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' Eleven records are allocated, indices 0 to 10, and the grid code uses indices 1 to 10 for
    ''' its ten rows.
    ''' </summary>
    Const ARRAY_SIZE As Short = 11
    Dim Min_Max_Level(ARRAY_SIZE - 1) As MinMaxLevelByTime_Struct
    ''' <summary>
    ''' Late-bound reference to whichever set-point control SetTheSetPointButton finds, or Nothing
    ''' when neither form layout matches.
    ''' </summary>
    Private set_button
    ''' <summary>
    ''' The grid table that LoadChart remembers, so the chart mouse handler can write values back
    ''' into it.
    ''' </summary>
    Private my_dt As DalnoMex.datagridTable

    Sub New()

        m_intTableCommandID = 32
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Only version 1 has a layout, and any other version leaves the data untouched.
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        Else


        End If

    End Sub


    ''' <summary>
    ''' Walks conv_buf from position 1 in steps of one record's size and exchanges min, max and From
    ''' at the three consecutive positions k, k+1 and k+2 before moving to the next array element.
    ''' ElementConverter receives data_direction, which decides which way each value travels.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim i, k As Integer
        Dim item_size As Integer

        i = 0

        ' Len of a structure gives its size, so the loop makes one pass per record that fits in
        ' m_intTotalTableDataSize; for example, a total of 30 with a size of 3 gives passes at k =
        ' 1, 4, ..., 28, ten in all.
        item_size = Len(Min_Max_Level(1))
        For k = 1 To m_intTotalTableDataSize Step item_size
            ElementConverter(conv_buf, Min_Max_Level(i).min, data_direction, k)
            ElementConverter(conv_buf, Min_Max_Level(i).max, data_direction, k + 1)
            ElementConverter(conv_buf, Min_Max_Level(i).From, data_direction, k + 2)
            i += 1
        Next

    End Sub

    ''' <summary>
    ''' Other versions reach End Function without a Return, so the function yields the Boolean
    ''' default, False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function

    ''' <summary>
    ''' Disables the set-point button if one was found, labels the three columns From, MinLevel and
    ''' MaxLevel from the language table, and centres every column.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        SetTheSetPointButton(dg_display)
        If Not set_button Is Nothing Then set_button.Enabled = False

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_P_From").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("MinLevel").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("MaxLevel").ToString

        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next
        Return True
    End Function

    ''' <summary>
    ''' Version 1 is a fixed grid of 10 rows by 3 columns; other versions leave the counts as they
    ''' were.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            m_intTableTotalRows = 10
            m_intTableTotalColumns = 3

        Else

        End If


    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        ' Update the data table from the data structure in the table manager class
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else


        End If

    End Sub

    ''' <summary>
    ''' Grid row r is filled from array element r + 1, and FromNumToTime turns the numeric From
    ''' value into time text.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer    ' Row index

        ' Copy all the rows from once structure to the other
        For i = 1 To m_intTableTotalRows
            ' Place the table data into the data grid
            dg_table.AddData(FromNumToTime(Min_Max_Level(i).From), i - 1, 0)
            dg_table.AddData(Min_Max_Level(i).min, i - 1, 1)
            dg_table.AddData(Min_Max_Level(i).max, i - 1, 2)

        Next
        ' Copies the freshly loaded grid into the help array that validation falls back on.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        Else

        End If

    End Sub

    ''' <summary>
    ''' Reverses UpdateDataGridVer1: grid row r goes to array element r + 1, and FromTimeToNum turns
    ''' the time text in column 0 back into a number.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)
        Dim i As Integer    ' Row index

        ' Copy all the rows from the data grid to the data structure
        For i = 1 To m_intTableTotalRows

            Min_Max_Level(i).From = FromTimeToNum(CType(dg_table(i - 1, 0), String))
            Min_Max_Level(i).min = dg_table(i - 1, 1)
            Min_Max_Level(i).max = dg_table(i - 1, 2)

        Next i
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ' Call the Min Max Level Val validation 
            ValueValidationVer1(row_num, col_num, dg_table)
        Else

        End If

    End Sub



    ''' <summary>
    ''' Charts a copy of the grid with a fixed Y maximum of 30 and whole-number series formats, and
    ''' hooks the mouse handler for editing by dragging.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim time_1 As Date, time_2 As Date
        Dim i As Integer = 0

        m_objChart = Nothing
        Dim DT As New DataTable
        Dim rows_count As Integer = 0

        ' DataTable.Copy gives the chart its own table, separate from the grid's.
        DT = dg_table.GetDataTable().Copy()

        For i = 0 To DT.Rows.Count - 1

            ' The first row always counts, and each later row counts only while its time is later
            ' than the row before it. The first drop ends the scan, so times 06:00, 08:00, 12:00,
            ' 00:00 give a count of 3.
            If i = 0 Then
                rows_count += 1
            Else
                time_1 = TimeValue(DT.Rows(i).Item(0))
                time_2 = TimeValue(DT.Rows(i - 1).Item(0))

                If time_1.ToOADate > time_2.ToOADate Then
                    rows_count += 1
                Else
                    Exit For

                End If
            End If

        Next

        m_objChart = New ZalviNo.Chart(DT, form_title, rows_count, file_path, TableCaption, 5, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True

        m_objChart.MaxYAxis = 30

        m_objChart.InitializeChart()

        m_objChart.AxisXTitle = DT.Columns(0).Caption
        ' Update the charts series' formats
        For i = 0 To m_objChart.NumberOfSeries - 1
            ' Format "0" rounds each point to a whole number, and ChangeChartValues uses the same
            ' format to compare and write back.
            m_objChart.SeriesFormat(i) = "0"
        Next
        ' Kept so the mouse handler edits the live grid rather than the copy the chart draws.
        my_dt = dg_table
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues

        m_objChart.ShowChart()
        Return True
    End Function
    ''' <summary>
    ''' On mouse up, scans enabled series in order for the first point whose formatted value differs
    ''' from its grid cell, writes that value into the grid and runs ValueValidation on it. Series i
    ''' maps to grid column i + 1 because column 0 holds the times, and point j maps to row j. Under
    ''' the "0" format, a point dragged to 12.7 is written as "13".
    ''' </summary>
    Private Sub ChangeChartValues(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        Dim chart_series As DataPointCollection
        Dim DataConteiner As DataPoint
        Dim value As Double()
        Dim Chart_Status As Dundas.Charting.WinControl.Chart = sender
        Dim FLAG = False


        For i = 0 To Chart_Status.Series.Count - 1
            If Chart_Status.Series(i).Enabled Then
                chart_series = Chart_Status.Series(i).Points
                For j = 0 To chart_series.Count - 1
                    DataConteiner = chart_series(j)
                    value = DataConteiner.YValues
                    If my_dt(j, i + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", value(0)) Then

                        my_dt(j, i + 1) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", value(0))
                        ValueValidation(j, i + 1, my_dt)
                        FLAG = True
                        Exit For
                    End If
                Next
            End If
            If FLAG Then Exit For
        Next
        ' Every point is then reset from the grid, so a value that validation rejected or changed
        ' snaps back on the chart too.
        For k = 0 To Chart_Status.Series.Count - 1
            For j = 0 To Chart_Status.Series(k).Points.Count - 1
                DataConteiner = Chart_Status.Series(k).Points(j)
                DataConteiner.YValues(0) = my_dt(j, k + 1)
            Next
        Next

        ' The chart is redrawn only when a change was found.
        If FLAG Then
            Chart_Status.Invalidate()

        End If

    End Sub

    ''' <summary>
    ''' Looks first for a btnSet item on ToolStrip1 two parents above the grid, then for a
    ''' cmdSetPoint button on the grid's direct parent. Any exception from a missing parent or a
    ''' failed cast just leaves set_button as Nothing.
    ''' </summary>
    Private Sub SetTheSetPointButton(ByVal dg_display As DalnoMex.datagridDisplay)

        Try
            ' Try to find it on CMTCFORM
            set_button = CType(dg_display.TheDataGrid.Parent.Parent.Controls("ToolStrip1"), ToolStrip).Items("btnSet")

        Catch ex As Exception
            set_button = Nothing
        End Try
        If set_button Is Nothing Then
            Try
                '   Try to find it on GeneralTableForm
                set_button = CType(dg_display.TheDataGrid.Parent.Controls("cmdSetPoint"), Button)
            Catch ex As Exception
                set_button = Nothing

            End Try
        End If
    End Sub
End Class
