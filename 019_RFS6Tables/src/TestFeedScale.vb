' Shows one feed-scale value from the controller in a single read-only cell. For table version 1,
' CopyData reads the value from conv_buf and ConvertDataFromStructureToDataTable places it in that
' cell; other versions leave both the value and the grid untouched.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports SolnoLio

Public Class TestFeedScale
    Inherits cRFS6Table

    Private Feed_Scale As UInt16
    Dim m_dgt As datagridTable

    Public Sub New()
        m_intTableCommandID = 18
        m_boolRefreshTable = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' Conversion starts at offset 1 of conv_buf, not 0.
        Dim index As Integer = 1
        ElementConverter(conv_buf, Feed_Scale, data_direction, index, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then Return DisplayDataGridVer1(dg_display)
        Return True
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language("RFS6_Test_FeedScale0").ToString
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.ReadOnly = True
        Return True
    End Function


    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 1
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then UpdateDataGridVer1(dg_table)
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        ' The value goes to row 0, column 0, the only cell SetRowsAndColsNum allows.
        dg_table.AddData(Feed_Scale, 0, 0)
    End Sub

End Class
