' Holds eight byte-sized digital sensor values, copies them from the shared conversion buffer, and
' shows them as one read-only row of eight columns headed 1 to 8. It also drives a live chart
' whose Y axis is fixed from 0 to 1. Everything acts only when Table_Version is 1.
' ConvertDataFromStructureToDataTable fills the grid that LoadChart and RefreshChart read back,
' and RefreshChart replaces the data of the chart LoadChart created.
Imports DalnoMex
Imports System.Data
Imports System.Windows.Forms
Public Class DigitalSensorsTest
    Inherits SolnoLio.cTable

    Private Const ARRAY_SIZE As Short = 8
    Private digital(ARRAY_SIZE - 1) As Byte

    'Digital Sensor has the right to set the _ShowColumnsHeader parameter
    Public Sub New()
        m_intTableCommandID = 124
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
    End Sub

    'this function copy the data between the structure and the internal conv_buf
    Public Overrides Sub CopyData(data_direction As DataDirection)

        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(data_direction As DataDirection)
        ' Each of the eight bytes is handed to the converter in index order, with buf_ptr starting
        ' at 1.
        Dim buf_ptr As Integer = 1
        For i As Integer = 0 To ARRAY_SIZE - 1 Step 1
            Utilities.ElementConverter(conv_buf, digital(i), data_direction, buf_ptr, IsBigEndian)
        Next


    End Sub
    'This Functions prepare the datagrid display form for the table display
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        Else
            Return False
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        ' The integer k + 1 becomes the header text, so headers read 1 to 8. This relies on
        ' SetRowsAndColsNum having set the column count first.
        For k As Integer = 0 To m_intTableTotalColumns - 1 Step 1
            dg_display.TheDataGrid.Columns.Item(k).HeaderText = (k + 1)

            dg_display.ColumnAlignment(k) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Next
        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()

        'm_intTotalRows & m_intTotalCols has to be set before Grid Display is set
        If Table_Version = 1 Then
            m_intTableTotalRows = 1
            ' Eight columns match ARRAY_SIZE. UpdateDataGridVer1 indexes digital by column, so a
            ' larger count would run past the array.
            m_intTableTotalColumns = 8
        End If
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If


    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)


        ' Cell (0, i) gets digital(i): sensor 0 goes in column 0 and sensor 7 in column 7.
        For i As Integer = 0 To m_intTableTotalColumns - 1 Step 1
            dg_table.AddData(digital(i), 0, i)

        Next
    End Sub

    'This function coordinate the convertion between the datatable to the structure
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    ''' <summary>
    ''' Makes one chart column per grid column, named from the data table's column captions, and
    ''' copies the single grid row into the single chart row.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim new_dt As New DataTable
        Dim new_row As DataRow
        For k As Integer = 0 To dg_table.GetDataTable.Columns.Count - 1 Step 1
            new_dt.Columns.Add(dg_table.GetDataTable.Columns.Item(k).Caption)
        Next
        new_row = new_dt.NewRow
        new_dt.Rows.Add(new_row)
        For k As Integer = 0 To dg_table.GetDataTable.Columns.Count - 1 Step 1
            new_dt.Rows(0).Item(k) = dg_table.Item(0, k)
        Next
        m_objChart = New ZalviNo.Chart(form_title, file_path, TableCaption, 20, 0)

        m_objChart.Language = LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = new_dt

        ' The Y axis is pinned to 0 to 1 with a step of 1, whereas the analog and pressure charts
        ' set only the step.
        m_objChart.AxisYInterval = 1
        m_objChart.MinYAxis = 0
        m_objChart.MaxYAxis = 1
        m_objChart.ShowChart()

        m_objChart.StartRealTimeThread(new_dt.Columns.Count)

        Return True
    End Function

    ' This is a timer event , is called to refresh the chart
    Protected Overrides Sub RefreshChart(dg_table As datagridTable)
        Dim new_dt As New DataTable
        Dim new_row As DataRow
        For k As Integer = 0 To dg_table.GetDataTable.Columns.Count - 1 Step 1
            new_dt.Columns.Add(dg_table.GetDataTable.Columns.Item(k).Caption)
        Next
        new_row = new_dt.NewRow
        new_dt.Rows.Add(new_row)
        For k As Integer = 0 To dg_table.GetDataTable.Columns.Count - 1 Step 1
            new_dt.Rows(0).Item(k) = dg_table.Item(0, k)
        Next
        m_objChart.DataTable = new_dt
    End Sub

End Class
