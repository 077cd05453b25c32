' Holds two rows of 14 signed analog sensor readings, fills them from the shared conversion
' buffer, and shows 11 readings of each row in a read-only three-column grid and in a live chart.
' InitializeTable must run first so that the PlugAndPlay object is found. UpdateDataGridVer5 asks
' that object, at indexes 1 and 2, whether each reading column is present, and shows "- - -" when
' it reports zero. Every data method acts only when Table_Version is 5. LoadChart creates the
' chart from the grid that ConvertDataFromStructureToDataTable filled, and RefreshChart later
' replaces the chart's data.
Imports DalnoMex
Imports System.Data
Imports System.Windows.Forms
Public Class AnalogSensorsTest
    Inherits SolnoLio.cTable

    Private Const ARRAY_SIZE As Short = 14
    ''' <summary>
    ''' The first index selects the reading column: 0 is shown in grid column 1 and 1 in grid column
    ''' 2. The second index is the reading, 0 to 13.
    ''' </summary>
    Private analog(1, ARRAY_SIZE - 1) As Short
    Private m_objPandP As PlugAndPlay

    Public Sub New()
        m_intTableCommandID = 123
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

        'find related object that need to be initialized
        For k As Integer = 0 To (_RelatedObjects.Count - 1) Step 1
            'depend upon the actual related object
            Select Case _RelatedObjects.Item(k).GetType.Name
                Case "PlugAndPlay"
                    m_objPandP = _RelatedObjects.Item(k)

            End Select
        Next k

    End Sub

    'this function copy the data between the structure and the internal conv_buf
    Public Overrides Sub CopyData(data_direction As DataDirection)

        ' For any other version analog is left as it was, which is all zeros before the first
        ' copy.
        If Table_Version = 5 Then
            CopyDataVer5(data_direction)
        End If

    End Sub

    Private Sub CopyDataVer5(data_direction As DataDirection)
        Dim buf_ptr As Integer = 1

        ' Row 0 entries 0 to 13 come first, then row 1 entries 0 to 13: 28 Short elements handed
        ' to the converter in that order, with buf_ptr starting at 1.
        For i As Integer = 0 To 1 Step 1
            For j As Integer = 0 To ARRAY_SIZE - 1 Step 1
                Utilities.ElementConverter(conv_buf, analog(i, j), data_direction, buf_ptr, IsBigEndian)
            Next
        Next
    End Sub
    'This Functions prepare the datagrid display form for the table display
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version = 5 Then
            PrepareGridForDisplay = DisplayDataGridVer5(dg_display)
        Else
            Return False
        End If
    End Function
    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).HeaderText = Language("PPE_Test_Analog_Sensors0")
        dg_display.TheDataGrid.Columns.Item(1).HeaderText = Language("PPE_Test_Analog_Sensors1")
        dg_display.TheDataGrid.Columns.Item(2).HeaderText = Language("PPE_Test_Analog_Sensors2")
        dg_display.TheDataGrid.ReadOnly = True

        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        'm_intTotalRows & m_intTotalCols has to be set before Grid Display is set
        If Table_Version = 5 Then
            ' Only 11 rows are shown, although each row of analog holds 14 values, so entries 11
            ' to 13 are copied but never displayed or charted. UpdateDataGridVer5 indexes analog
            ' by this count, so it must not exceed 14.
            m_intTableTotalRows = 7 + 4
            m_intTableTotalColumns = 3
        End If


    End Sub


    'This function coordinate the convertion between the structure to the datatable
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 5 Then
            UpdateDataGridVer5(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)

        ' Column 0 gets the 1-based reading number, so row 0 shows 1 and row 10 shows 11. These
        ' labels also keep the chart column names distinct.
        For k As Integer = 0 To m_intTableTotalRows - 1 Step 1
            dg_table.AddData(k + 1, k, 0)

            ' When PlugAndPlay returns zero at index 1, the whole column gets a placeholder
            ' string, and that string is carried into the chart by LoadChart and RefreshChart.
            If (m_objPandP(1) <> 0) Then
                dg_table.AddData(analog(0, k), k, 1)
            Else
                dg_table.AddData("- - -", k, 1)
            End If

            If (m_objPandP(2) <> 0) Then
                dg_table.AddData(analog(1, k), k, 2)
            Else
                dg_table.AddData("- - -", k, 2)
            End If

        Next
    End Sub


    'This function coordinate the convertion between the datatable to the structure
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

    End Sub

    ''' <summary>
    ''' Flattens the grid into a one-row table. The first N columns hold grid column 1 and the next
    ''' N hold grid column 2, where N is the grid's row count. Each name joins two column captions
    ''' and the row label.
    ''' </summary>
    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, file_path As String, form_title As String) As Boolean
        Dim new_dt As New DataTable
        Dim new_row As DataRow

        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Columns.Add(dg_table.GetDataTable.Columns.Item(1).Caption & " " & dg_table.GetDataTable.Columns.Item(0).Caption & " " & dg_table(k, 0).ToString)

        Next k

        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Columns.Add(dg_table.GetDataTable.Columns.Item(2).Caption & " " & dg_table.GetDataTable.Columns.Item(0).Caption & " " & dg_table(k, 0).ToString)
        Next
        new_row = new_dt.NewRow
        new_dt.Rows.Add(new_row)
        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Rows(0).Item(k) = dg_table(k, 1)
        Next
        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            ' The offset uses m_intTableTotalRows while the loop uses the grid's row count, so the
            ' two must be equal (11). For example, row 3 of grid column 2 lands in chart column
            ' 14.
            new_dt.Rows(0).Item(k + m_intTableTotalRows) = dg_table(k, 2)
        Next
        m_objChart = New ZalviNo.Chart(form_title, file_path, TableCaption, 19, 0)
        m_objChart.Language = LangCollection
        m_objChart.RealTimeData = True
        m_objChart.DataTable = new_dt
        m_objChart.AxisYInterval = 100
        m_objChart.ShowChart()
        ' The thread is given the total column count, 22 for 11 rows.
        m_objChart.StartRealTimeThread(new_dt.Columns.Count)

        Return True

    End Function

    ' This is a timer event , is called to refresh the chart
    Protected Overrides Sub RefreshChart(dg_table As datagridTable)

        Dim new_dt As New DataTable
        Dim new_row As DataRow

        'create new table as required in the chart
        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Columns.Add(dg_table.GetDataTable.Columns.Item(1).Caption & " " & dg_table.GetDataTable.Columns.Item(0).Caption & " " & dg_table(k, 0).ToString)

        Next k


        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Columns.Add(dg_table.GetDataTable.Columns.Item(2).Caption & " " & dg_table.GetDataTable.Columns.Item(0).Caption & " " & dg_table(k, 0).ToString)


        Next
        new_row = new_dt.NewRow
        new_dt.Rows.Add(new_row)
        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Rows(0).Item(k) = dg_table(k, 1)
        Next
        For k As Integer = 0 To dg_table.GetDataTable.Rows.Count - 1 Step 1
            new_dt.Rows(0).Item(k + m_intTableTotalRows) = dg_table(k, 2)
        Next
        m_objChart.DataTable = new_dt

    End Sub

End Class
