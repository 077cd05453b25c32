''' <summary>
''' Holds a table of 20 humidity treatment records (day, target, duration, on), moves them between a
''' byte buffer and an editable grid, checks edited cells and can chart them. CopyData fills or
''' reads the records from conv_buf. ConvertDataFromStructureToDataTable and UpdateStruct copy them
''' to and from the grid. ValueValidation checks a cell and reverts it from help_array on bad input.
''' LoadChart draws the grid rows, and dragging a chart point writes the value back into the same
''' grid through ValueValidation.
''' </summary>
Public Class HumidityTreatment
    Inherits SolnoLio.cTable

    Private Const ARRAY_SIZE As Int16 = 20
    Private hum_treat(ARRAY_SIZE) As HumidityTreatment_Struct
    Private m_objInstall_setup As Setup
    Private my_dt As DalnoMex.datagridTable

    Public Sub New()
        m_intTableCommandID = 34
        _ShowColumnsHeader = True
        m_strTableName = "Menu_1_3P"
        enable_send_to = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        ' Now initialize the pointers to the relevant data
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' The last related object whose type name is "Setup" wins; if none matches,
        ' m_objInstall_setup stays Nothing.
        For i = 0 To _RelatedObjects.Count - 1
            Select Case _RelatedObjects(i).GetType.Name
                Case "Setup"
                    m_objInstall_setup = DirectCast(_RelatedObjects(i), Setup)
            End Select
        Next
    End Sub
#Region "data conversion functions"

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    ''' <summary>
    ''' i is the buffer position handed to every ElementConverter call and is never reset, so the
    ''' four fields of each record are read or written one after another. j counts records from
    ''' index 0.
    ''' </summary>
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i, j As Int32
        i = 1
        j = 0
        ' Allocate memory for communication
        If (data_direction = DalnoMex.DataDirection.FromClassToByteArray) Then
            ' Only the outgoing direction allocates the buffer; for the incoming direction
            ' conv_buf must already hold the received bytes.
            ReDim conv_buf(m_intTotalTableDataSize)
        End If
        ' Runs once per record length. For example, a total size of 160 with an 8-byte record
        ' gives 20 passes.
        For x As Int32 = 1 To m_intTotalTableDataSize Step Len(hum_treat(1))
            DalnoMex.Utilities.ElementConverter(conv_buf, hum_treat(j).Day, data_direction, i, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, hum_treat(j).Target, data_direction, i, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, hum_treat(j).Duration, data_direction, i, IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, hum_treat(j)._On, data_direction, i, IsBigEndian)
            j += 1
        Next
        j = 0
    End Sub

#End Region

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else

        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Int32
        dg_display.CaptionText = m_strTableCaption
        For i = 0 To m_intTableTotalColumns - 1
            ' Header keys are built from the column index, so four columns read
            ' "PPE_Humidity_Treat0" through "PPE_Humidity_Treat3".
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("PPE_Humidity_Treat" & i).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            ' "{0:0}" shows every column as a whole number.
            dg_display.ColumnFormat(i) = "{0:0}"
        Next
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                ' Four columns, one per record field, and ARRAY_SIZE rows. The array itself has 21
                ' slots (0 to 20).
                m_intTableTotalColumns = 4
                m_intTableTotalRows = ARRAY_SIZE
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        ' Record i goes to grid row i - 1, so hum_treat(1..20) fills rows 0..19.
        For i As Int32 = 1 To m_intTableTotalRows
            dg_table.AddData(hum_treat(i).Day, i - 1, 0)
            dg_table.AddData(hum_treat(i).Target, i - 1, 1)
            dg_table.AddData(hum_treat(i).Duration, i - 1, 2)
            dg_table.AddData(hum_treat(i)._On, i - 1, 3)
        Next
        ' Refreshes help_array after the grid is filled, because ValueValidation restores rejected
        ' cells from it.
        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table)
            Case Else

        End Select
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)
        ' Mirrors UpdateDataGridVer1: grid row i - 1 goes back into record i.
        For i As Int32 = 1 To m_intTableTotalRows
            hum_treat(i).Day = dg_table(i - 1, 0)
            hum_treat(i).Target = dg_table(i - 1, 1)
            hum_treat(i).Duration = dg_table(i - 1, 2)
            hum_treat(i)._On = dg_table(i - 1, 3)
        Next
    End Sub

    Public Overrides Sub ValueValidation(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub

    Private Sub ValueValidationVer1(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)
        Dim temp_val, min_val, max_val As Object
        min_val = 0
        max_val = 0
        temp_val = dg_table(row_num, col_num)
        ' An emptied cell is not an error; it just gets its last accepted value back.
        If (temp_val.ToString = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' And evaluates both checks. A value that fails either check is reverted without a
        ' message.
        If Not (DalnoMex.Utilities.CheckMinus(temp_val) And IsNumeric(temp_val)) Then 'if not minus and numeric
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            Select Case col_num
                ' Day, duration and on columns accept 0 to 999. Target (column 1) accepts 0 to
                ' 100, so entering 150 there shows the range message and restores the old value. A
                ' column outside 0 to 3 is left untouched.
                Case 0, 2, 3
                    min_val = 0
                    max_val = 999
                    If (Not DalnoMex.Utilities.CheckMinMaxValue(temp_val, min_val, max_val)) Then
                        DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language("PPE_Message3")), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Else
                        ' Storing the accepted value makes it the new restore point for this cell.
                        help_array(row_num, col_num) = temp_val
                    End If
                Case 1
                    min_val = 0
                    max_val = 100
                    If (Not DalnoMex.Utilities.CheckMinMaxValue(temp_val, min_val, max_val)) Then
                        DalnoMex.Utilities.ShowMinMaxMsg(CStr(Language("PPE_Message3")), min_val, max_val)
                        dg_table(row_num, col_num) = help_array(row_num, col_num)
                    Else
                        help_array(row_num, col_num) = temp_val
                    End If
            End Select
        End If
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim temp_dt As New DataTable
        Dim rows_count As Int32 = 0
        m_objChart = Nothing
        temp_dt = dg_table.GetDataTable.Copy
        ' Counts the leading rows whose day (column 0) strictly increases and stops at the first
        ' one that does not. For days 1, 5, 9, 0, 0 the result is 3. Val turns non-numeric text
        ' into 0.
        For i As Int32 = 0 To temp_dt.Rows.Count - 1
            If (i = 0) Then
                rows_count += 1
            Else
                If (Val(temp_dt.Rows(i)(0)) > Val(temp_dt.Rows(i - 1)(0))) Then
                    rows_count += 1
                Else
                    Exit For
                End If
            End If
        Next
        ' Each call builds a new chart and attaches a new MouseUp handler to it.
        m_objChart = New ZalviNo.Chart(temp_dt, form_title, rows_count, file_path, TableCaption)
        m_objChart.Language = LangCollection
        m_objChart.AllowUpdateChart = True
        m_objChart.MaxYAxis = 999
        m_objChart.AxisYInterval = 50
        m_objChart.InitializeChart()
        For i As Int32 = 0 To m_objChart.NumberOfSeries - 1
            m_objChart.SeriesFormat(i) = "0"
        Next
        ' The grid is kept so ChangeChartValues can write back to it after the chart is shown.
        my_dt = dg_table
        AddHandler m_objChart.ActiveChart.MouseUp, AddressOf ChangeChartValues
        m_objChart.ShowChart()
        Return True
    End Function


    ''' <summary>
    ''' Series i maps to grid column i + 1, because column 0 holds the day. The first point whose
    ''' formatted Y value differs from its grid cell is written and validated, and the scan stops
    ''' there, so one mouse-up applies at most one change.
    ''' </summary>
    Private Sub ChangeChartValues(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim ThisChart As Dundas.Charting.WinControl.Chart = DirectCast(sender, Dundas.Charting.WinControl.Chart)
        Dim temp_data_point As Dundas.Charting.WinControl.DataPoint
        Dim data_point_collection As Dundas.Charting.WinControl.DataPointCollection
        Dim yval As Double()
        Dim need_to_update_array As Boolean = False
        For i As Int32 = 0 To ThisChart.Series.Count - 1
            If (ThisChart.Series(i).Enabled = True) Then
                data_point_collection = ThisChart.Series(i).Points
                For j As Int32 = 0 To data_point_collection.Count - 1
                    temp_data_point = data_point_collection(j)
                    yval = temp_data_point.YValues
                    ' The Y value is formatted with the series format "0" before comparing. A
                    ' point dragged to 57.4 becomes "57".
                    If (my_dt(j, i + 1) <> String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", yval(0))) Then   'there is a change in the array
                        my_dt(j, i + 1) = String.Format("{0:" & m_objChart.SeriesFormat(i) & "}", yval(0))
                        ValueValidation(j, i + 1, my_dt)
                        need_to_update_array = True
                        Exit For
                    End If
                Next
            End If
            If (need_to_update_array) Then
                Exit For
            End If
        Next
        ' update the chart
        For i As Int32 = 0 To ThisChart.Series.Count - 1
            For j As Int32 = 0 To ThisChart.Series(i).Points.Count - 1
                temp_data_point = ThisChart.Series(i).Points(j)
                temp_data_point.YValues(0) = my_dt(j, i + 1)
            Next
        Next
        If (need_to_update_array) Then
            ThisChart.Invalidate()
        End If
    End Sub

End Class

''' <summary>
''' VBFixedArray(1) describes two-element arrays (indices 0 and 1). A structure starts with these
''' arrays as Nothing, so Initialize must run before any element is used.
''' </summary>
Friend Structure StaticPressure_Struct
    <VBFixedArray(1)> Dim Low_Temp() As Single
    <VBFixedArray(1)> Dim High_Temp() As Single
    <VBFixedArray(1)> Dim Low_Alarm() As Single
    <VBFixedArray(1)> Dim High_Alarm() As Single
    <VBFixedArray(1)> Dim Banb() As Single

    Sub Initialize()
        ReDim Low_Temp(1)
        ReDim High_Temp(1)
        ReDim Low_Alarm(1)
        ReDim High_Alarm(1)
        ReDim Banb(1)
    End Sub
End Structure
