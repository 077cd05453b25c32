''' <summary>
''' Reads a block of signed 16-bit analog readings for table command 122, shows them as a read-only
''' grid of input number and value, and can plot them as a live chart. CopyData fills the analog
''' array from the conversion buffer, ConvertDataFromStructureToDataTable copies that array into
''' grid rows, and LoadChart and RefreshChart turn the grid into a one-row DataTable for the chart.
''' The array holds 11 readings, or 22 when InitializeTable finds m_boolPlatinumVersion301AndUp set,
''' and SetRowsAndColsNum uses that size only when two analog input cards are fitted. Only table
''' versions 1 and 2 are handled.
''' </summary>
Public Class AnalogSensorsTest
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Not a constant: InitializeTable adds 11 to it, and SetRowsAndColsNum reads the result as the
    ''' row count.
    ''' </summary>
    Dim ARRAY_SIZE As Short = 11
    Dim analog(ARRAY_SIZE - 1) As Short

    Public Sub New()
        m_intTableCommandID = 122
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, _
                                    Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' ReDim without Preserve clears the array, which CopyData refills later; the size grows by
        ' 11 on each call made with the flag set, so 11 becomes 22 after one call.
        If m_boolPlatinumVersion301AndUp Then
            ARRAY_SIZE += 11
            ReDim analog(ARRAY_SIZE - 1)
        End If

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' Other table versions leave the previous readings in place.
        If Table_Version = 1 Or Table_Version = 2 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer
        Dim j As Integer = 0
        Try
            ' Steps the 1-based buffer offset by two per reading while j counts readings; a data
            ' size of 22 gives offsets 1, 3, ..., 21 and fills analog(0) through analog(10). A
            ' data size beyond twice the array length runs j past the end, and the exception is
            ' written to the error file with the readings converted so far kept.
            For i = 1 To m_intTotalTableDataSize Step 2
                DalnoMex.Utilities.ElementConverter(conv_buf, analog(j), data_direction, i)
                j += 1
            Next
        Catch exc As Exception
            DalnoMex.Utilities.WriteErrorToFile("2.23-Test-AnalogSensorsTest", "CopyDataVer3", m_intControllerID, m_intTableCommandID, exc.ToString)
        End Try
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' For any other version the function ends without a Return and so yields False.
        If Table_Version = 1 Or Table_Version = 2 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            'ver 301 and above
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Analog_Input")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_Anlog_Value")
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 11
        m_intTableTotalColumns = 2
        ' With one card the grid has 11 rows; with two it has ARRAY_SIZE rows, which stays 11
        ' unless InitializeTable raised it to 22.
        If _NofAnalogInputCards = 2 Then
            m_intTableTotalRows = ARRAY_SIZE
        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Or Table_Version = 2 Then
            UpdateDataGridVer1(dg_table)
        Else
            'version 3.01 and up
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Integer

        ' The row count comes from SetRowsAndColsNum and must not exceed the analog array length;
        ' column 0 gets the 1-based input number and column 1 the raw reading.
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(analog(i), i, 1)
        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, _
                                      ByRef dg_Display As DalnoMex.datagridDisplay, _
                                      Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim i As Integer
        Dim dt As New DataTable
        Dim dr As DataRow

        'add columns to new data table 
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            ' Transposes the grid: each grid row becomes a DataTable column named by its input
            ' number, so 11 grid rows give 11 columns and the single data row holds all readings.
            dt.Columns.Add(dg_table(i, 0).ToString)
        Next i

        dr = dt.NewRow
        dt.Rows.Add(dr)

        'fill data
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Rows(0)(i) = dg_table(i, 1)
        Next i


        m_objChart = New ZalviNo.Chart(form_title, file_path, TableCaption, 19)
        m_objChart.Language = LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = dt
        m_objChart.AxisYInterval = 100
        m_objChart.ShowChart()
        ' The real-time thread is started with one series per column.
        m_objChart.StartRealTimeThread(dt.Columns.Count)

        Return True
    End Function

    ''' <summary>
    ''' Refresh chart
    ''' </summary>
    ''' <param name="dg_table">table to refresh</param>
    Protected Overrides Sub RefreshChart(ByVal dg_table As DalnoMex.datagridTable)
        ' Builds the same transposed shape as LoadChart and only swaps the chart's DataTable, so
        ' it needs m_objChart already created by LoadChart.
        Dim i As Integer
        Dim dt As New DataTable
        Dim dr As DataRow


        'add columns to new data table 
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Columns.Add(dg_table(i, 0).ToString)
        Next i

        dr = dt.NewRow
        dt.Rows.Add(dr)

        'fill data
        For i = 0 To dg_table.GetDataTable.Rows.Count - 1
            dt.Rows(0)(i) = dg_table(i, 1)
        Next i

        m_objChart.DataTable = dt
    End Sub

End Class
