' Holds a single signed pressure reading, copies it from the shared conversion buffer when
' Table_Version is 1, and shows it as a one-row grid with no column headers. A translated label
' sits beside the value. The Pressure property exposes the last copied value to other code.
' LoadChart builds a one-series live chart from that grid row, and RefreshChart swaps in new data.
Imports DalnoMex
Imports System.Data
Imports System.Windows.Forms
Public Class PressureTest
    Inherits SolnoLio.cTable

    Private press As Short
    Public Sub New()
        m_intTableCommandID = 125
        ' Headers are hidden because the label occupies the first cell instead.
        _ShowColumnsHeader = False
        m_boolRefreshTable = True
    End Sub

    Public ReadOnly Property Pressure() As Short
        Get
            ' Returns whatever the last CopyData stored, which is 0 until then.
            Return press
        End Get
    End Property


    'this function copy the data between the structure and the internal conv_buf
    Public Overrides Sub CopyData(data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim buf_ptr As Integer = 1
        ' The reading is the only element, taken with buf_ptr starting at 1.
        Utilities.ElementConverter(conv_buf, press, data_direction, buf_ptr, IsBigEndian)

    End Sub

    'This Functions prepare the datagrid display form for the table display
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        ' There is no Else branch, so for any other version the function result stays at its
        ' default, False.
        If Table_Version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        ' The label cell is left-aligned and the value cell is centred.
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        'm_intTotalRows & m_intTotalCols has to be set before Grid Display is set
        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 1
        End If

    End Sub

    'This function coordinate the convertion between the structure to the datatable
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If

    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
            ' Cell (0, 0) holds the translated label text, which LoadChart later uses as the chart
            ' column name.
            dg_table.AddData(Language("PPE_Test_Pressure"), 0, 0)
            dg_table.AddData(press, 0, 1)
    End Sub


    'This function coordinate the convertion between the datatable to the structure
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
    End Sub

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim new_dt As New DataTable
        Dim new_row As DataRow
        ' The column is named from the label text in cell (0, 0), and its value comes from cell
        ' (0, 1).
        new_dt.Columns.Add(dg_table(0, 0).ToString)
        new_row = new_dt.NewRow
        new_dt.Rows.Add(new_row)
        new_dt.Rows(0).Item(0) = dg_table(0, 1)
        m_objChart = New ZalviNo.Chart(form_title, file_path, TableCaption, 21, 0)
        m_objChart.Language = LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = new_dt
        ' Only the Y step is set, 10 units; no axis limits are given here.
        m_objChart.AxisYInterval = 10
        m_objChart.ShowChart()

        m_objChart.StartRealTimeThread(new_dt.Columns.Count)

        Return True

    End Function

    ' This is a timer event , is called to refresh the chart
    Protected Overrides Sub RefreshChart(dg_table As datagridTable)

        Dim new_dt As New DataTable
        Dim new_row As DataRow

        new_dt.Columns.Add(dg_table(0, 0).ToString)
        new_row = new_dt.NewRow
        new_dt.Rows.Add(new_row)
        new_dt.Rows(0).Item(0) = dg_table(0, 1)
        m_objChart.DataTable = new_dt
    End Sub

End Class
