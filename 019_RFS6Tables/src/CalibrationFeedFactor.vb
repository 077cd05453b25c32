Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Calibration of the feed scale: the one factor (a Single) that turns the scale's reading (see
''' TestFeedScale) into weight. Shown as a label and its value in one row, as SysVar shows its
''' parameters. Command 20 is the free command after the test tables 17 to 19.
''' </summary>
Public Class CalibrationFeedFactor
    Inherits cRFS6Table

    Private Feed_Factor As Single
    Private m_dgt As datagridTable

    Public Sub New()
        m_intTableCommandID = 20
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim index As Integer = 1
        ElementConverter(conv_buf, Feed_Factor, data_direction, index, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then Return DisplayDataGridVer1(dg_display)
        Return True
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 100
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.000}"
        dg_display.Item(0, 0) = Language("RFS_Calib_FeedFactor")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        dg_table.AddData(String.Format("{0:0.000}", Feed_Factor), 0, 1)
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then Feed_Factor = dg_table(0, 1, -1)
    End Sub

    ''' <summary>
    ''' Minus or non-numeric input goes back to the last accepted value.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim new_data As Object = dg_table(row_num, col_num, -1)

        If Table_Version <> 1 Then Return
        If Not CheckMinus(new_data) Or Not IsNumeric(new_data) Then
            dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_data
        End If
    End Sub

End Class
