' Holds eleven time-keyed minimum/maximum level entries, converts them to and from a raw buffer,
' and shows ten of them in a three-column grid and an editable chart. CopyData fills or reads the
' entries through ElementConverter. ConvertDataFromStructureToDataTable pushes entries 1 to 10
' into the grid, and UpdateStruct writes grid edits back into those same entries. LoadChart plots
' the grid and keeps a reference to it, so that dragging chart points updates grid cells, runs
' validation, and then redraws the chart from the grid. Every version-dependent step acts only
' when Table_Version is 1.
Imports SolnoLio
Imports DalnoMex
Imports ZalviNo
Partial Public Class MinMaxLevelByTime
    Inherits cTable

    Const ARRAY_SIZE As Short = 11

    ''' <summary>
    ''' Eleven entries, index 0 to 10; the grid and chart use only 1 to 10, while CopyDataVer1
    ''' starts filling at index 0.
    ''' </summary>
    Dim Min_Max_Level(ARRAY_SIZE - 1) As MinMaxLevelByTime_Struct

    ''' <summary>
    ''' Grid table kept from the last LoadChart call so the chart mouse handler can read and write
    ''' its cells.
    ''' </summary>
    Private my_dt As datagridTable
    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 32
        Me._ShowColumnsHeader = True
        Me.enable_send_to = True
    End Sub
    ''' <summary>
    ''' Always reports CM_ByTime; assignments are ignored.
    ''' </summary>
    Public Property LevelControl As modConsts.LevelControl
        Get
            Return modConsts.LevelControl.CM_ByTime
        End Get
        Set(value As modConsts.LevelControl)
        End Set
    End Property

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        m_strUpperInfoLabelText = CStr(Language("PPE_Min_Max"))
        m_strTableCaption = m_strUpperInfoLabelText
    End Sub
    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
        ' The caption is refreshed from the language lookup after every copy, whatever the table
        ' version.
        m_strUpperInfoLabelText = CStr(Language("PPE_Min_Max"))
        m_strTableCaption = m_strUpperInfoLabelText
    End Sub

    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim i As Integer = 1
        Dim ArrayInx As Integer = 0
        Dim Data_Length As Integer = Me.m_intTotalTableDataSize
        ' Size of one entry as Len measures it; the loop steps by this amount, so a data size of
        ' eleven times this value fills entries 0 to 10.
        Dim ARRAY_ELEMENT_LENGTH As Integer = Len(Min_Max_Level(0))
        Dim loop_counter = 1
        Do While (loop_counter <= Data_Length)
            ' Fields are converted in the order From, Min, Max; i starts at 1 and is passed to
            ' every call, and this method never changes it itself.
            ElementConverter(conv_buf, Min_Max_Level(ArrayInx).From, data_direction, i, IsBigEndian)
            ElementConverter(conv_buf, Min_Max_Level(ArrayInx).Min, data_direction, i, IsBigEndian)
            ElementConverter(conv_buf, Min_Max_Level(ArrayInx).Max, data_direction, i, IsBigEndian)

            loop_counter += ARRAY_ELEMENT_LENGTH
            ArrayInx += 1
        Loop
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        PrepareGridForDisplay = False
        If Table_Version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        End If

    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        For i = 0 To m_intTableTotalColumns - 1
            ' Header text comes from the language keys PPE_Min_Max1_0 to PPE_Min_Max1_2, one per
            ' column.
            dg_display.TheDataGrid.Columns().Item(i).HeaderText = CStr(Language("PPE_Min_Max1_" & CStr(i)))
        Next i
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next i
        DisplayDataGridVer1 = True

    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            ' Ten rows with three columns: time, Min and Max.
            m_intTableTotalRows = 10
            m_intTableTotalColumns = 3
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Grid row i comes from entry i + 1, so row 0 shows entry 1 and entry 0 never appears;
            ' From is shown as time text.
            dg_table.AddData(FromNumToTime(Min_Max_Level(i + 1).From), i, 0)
            dg_table.AddData(Min_Max_Level(i + 1).Min, i, 1)
            dg_table.AddData(Min_Max_Level(i + 1).Max, i, 2)

        Next i
        UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table)
        End If

    End Sub
    Private Sub UpdateStructVer1(dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Reverse of UpdateDataGridVer1: row i goes back into entry i + 1, and entry 0 is left
            ' unchanged; CByte rounds to a whole number and fails on values outside 0 to 255.
            Min_Max_Level(i + 1).From = FromTimeToNum(CStr(dg_table(i, 0, -1)))
            Min_Max_Level(i + 1).Min = CByte(dg_table(i, 1, -1))
            Min_Max_Level(i + 1).Max = CByte(dg_table(i, 2, -1))

        Next i
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim temp_dt As DataTable
        Dim x_point As Integer
        m_objChart = Nothing
        temp_dt = New DataTable
        x_point = 0
        temp_dt = dg_table.GetDataTable.Copy
        Dim time As DateTime
        Dim oldtime As DateTime
        ' Counts the leading rows whose times strictly increase; for example, 06:00, 08:00, 07:00
        ' gives 2, because the loop stops at the first time that is not later than the one before
        ' it.
        For i = 0 To temp_dt.Rows.Count() - 1

            If i = 0 Then

                x_point = x_point + 1
            Else
                time = TimeValue(temp_dt.Rows(i)(0))
                oldtime = TimeValue(temp_dt.Rows(i - 1)(0))

                If time.ToOADate() > oldtime.ToOADate() Then
                    x_point = x_point + 1
                Else
                    Exit For
                End If
            End If

        Next

        m_objChart = New Chart(temp_dt, form_title, x_point, file_path, TableCaption, 5, 0)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        ' The Y axis is capped at 30, and the loop below formats every series as whole numbers.
        m_objChart.MaxYAxis = 30
        m_objChart.InitializeChart()
        For i As Integer = 0 To m_objChart.NumberOfSeries - 1
            m_objChart.SeriesFormat(i) = "0"
        Next
        ' Keeps the caller's grid so ChangeChartValues edits that same table.
        my_dt = dg_table
        AddHandler Me.m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues
        m_objChart.ShowChart()

        Return True
    End Function

    ''' <summary>
    ''' Runs on mouse-up over the chart. Series i maps to grid column i + 1, because column 0 holds
    ''' the time, and point j maps to row j. Only the first point whose rounded value differs from
    ''' its cell is written and validated; for example, a point dragged to 12.6 is written as "13".
    ''' </summary>
    Private Sub ChangeChartValues(sender As Object, e As MouseEventArgs)
        Dim thechart As Dundas.Charting.WinControl.Chart

        thechart = CType(sender, Dundas.Charting.WinControl.Chart)
        Dim Invalidate = False
        For i As Integer = 0 To thechart.Series.Count - 1
            If thechart.Series(i).Enabled Then
                Dim dp As Dundas.Charting.WinControl.DataPointCollection = thechart.Series(i).Points
                For j As Integer = 0 To dp.Count - 1
                    Dim p As Dundas.Charting.WinControl.DataPoint = dp(j)
                    Dim y As Double() = p.YValues


                    If my_dt(j, i + 1, -1) <> String.Format("{0:" + m_objChart.SeriesFormat(i) + "}", y(0)) Then
                        my_dt(j, i + 1, -1) = String.Format("{0:" + m_objChart.SeriesFormat(i) + "}", y(0))
                        ValueValidation(j, i + 1, my_dt)
                        Invalidate = True
                        Exit For
                    End If
                Next

            End If
            If Invalidate Then
                Exit For
            End If
        Next


        ' Every point is then reset from the grid, so the chart shows any value that validation
        ' changed.
        For j As Integer = 0 To thechart.Series.Count - 1
            For jj As Integer = 0 To thechart.Series(j).Points.Count - 1
                Dim point As Dundas.Charting.WinControl.DataPoint

                point = thechart.Series(j).Points(jj)
                point.YValues(0) = my_dt(jj, j + 1, -1)

            Next

        Next

        If Invalidate Then
            thechart.Invalidate()
        End If
    End Sub

End Class

''' <summary>
''' Holds Day, a two-element Single array (bounds 0 to 1 from VBFixedArray(1)) and two bytes;
''' Initialize must run before Cfm_Lb is used, because a new instance has no array.
''' </summary>
Friend Structure MinMaxLevelWeight_Struct
    Public Day As Short
    <VBFixedArray(1)> Public Cfm_Lb() As Single
    Public max As Byte
    Public dummy As Byte
    Sub Initialize()
        ReDim Cfm_Lb(1)
    End Sub
End Structure
