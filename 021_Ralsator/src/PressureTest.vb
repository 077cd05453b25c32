''' <summary>
''' Holds a single signed 16-bit pressure reading for table command 124, shows it as one read-only
''' row of a label and its value, and can plot it as a live chart. CopyData exchanges the value with
''' buffer offset 1, ConvertDataFromStructureToDataTable places the language label and the value in
''' the grid, and LoadChart then RefreshChart turn that grid row into a one-column DataTable. The
''' Pressure property exposes the last copied value. Only table version 1 is handled.
''' </summary>
Public Class PressureTest
    Inherits SolnoLio.cPlatinumTable

    Dim press As Short

    Public Sub New()
        m_intTableCommandID = 124
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    ReadOnly Property Pressure() As Short
        Get
            Return press
        End Get
    End Property


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The whole table is one Short at 1-based offset 1.
        DalnoMex.Utilities.ElementConverter(conv_buf, press, data_direction, 1)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Other versions end without a Return and so yield False.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            'ver 301 and above
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 1
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else
            'version 3.01 and up
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        dg_table.AddData(Language("PP_Test_Pressure"), 0, 0)
        dg_table.AddData(press, 0, 1)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        Dim dt As New DataTable
        Dim dr As DataRow

        'add columns to new data table 
        dt.Columns.Add(dg_table(0, 0).ToString)

        ' The single column is named after the label text in cell (0, 0), and the one data row
        ' holds the reading from cell (0, 1).
        dr = dt.NewRow
        dt.Rows.Add(dr)

        'fill data
        dt.Rows(0)(0) = dg_table(0, 1)

        m_objChart = New ZalviNo.Chart(form_title, file_path, TableCaption, 21)
        m_objChart.Language = LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = dt
        m_objChart.AxisYInterval = 10
        m_objChart.ShowChart()
        m_objChart.StartRealTimeThread(dt.Columns.Count)
        Return True
    End Function

    ''' <summary>
    ''' Needs m_objChart created by LoadChart; it rebuilds the one-column table and swaps it into
    ''' the chart.
    ''' </summary>
    Protected Overrides Sub RefreshChart(ByVal dg_table As DalnoMex.datagridTable)
        Dim dt As New DataTable
        Dim dr As DataRow


        'add columns to new data table 
        dt.Columns.Add(dg_table(0, 0).ToString)

        dr = dt.NewRow
        dt.Rows.Add(dr)


        dt.Rows(0)(0) = dg_table(0, 1)

        m_objChart.DataTable = dt

    End Sub

End Class
