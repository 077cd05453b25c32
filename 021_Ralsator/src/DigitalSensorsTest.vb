''' <summary>
''' Maps eight single-byte digital input states for table command 123 into a read-only grid of one
''' row and eight columns headed 1 to 8. CopyData moves each byte between the conversion buffer and
''' the digital array, then ConvertDataFromStructureToDataTable writes that array across the row;
''' only table version 1 is handled.
''' </summary>
Public Class DigitalSensorsTest
    Inherits SolnoLio.cPlatinumTable

    Const ARRAY_SIZE As Short = 8
    Dim digital(ARRAY_SIZE - 1) As Byte

    Public Sub New()
        m_intTableCommandID = 123
        _ShowColumnsHeader = True
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer

        ' Buffer offsets are 1-based, so digital(0) maps to offset 1 and digital(7) to offset 8.
        For i = 0 To ARRAY_SIZE - 1
            DalnoMex.Utilities.ElementConverter(conv_buf, digital(i), data_direction, i + 1)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            'ver 301 and above
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Integer

        ' The column count is ARRAY_SIZE as set by SetRowsAndColsNum, and each header is the
        ' 1-based input number.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(i).HeaderText = i + 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            m_intTableTotalRows = 1
            m_intTableTotalColumns = ARRAY_SIZE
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
        Dim i As Integer

        ' Each reading goes to row 0 in the column matching its index.
        For i = 0 To m_intTableTotalColumns - 1
            dg_table.AddData(digital(i), 0, i)
        Next

    End Sub

End Class
