' Holds a 50-row lighting program, each row a day, a from/till time pair and an intensity byte,
' and moves it between conv_buf, the grid table and the display. Unlike the other tables, no
' method here checks Table_Version: copy, display, fill, store and validation all go straight to
' the version 1 routines. CopyData converts the rows in order. ConvertDataFromStructureToDataTable
' fills five columns and takes a snapshot with UpdateHelpArray, and UpdateStruct writes the grid
' back into all 50 rows.
Imports SolnoLio.cTable
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports DalnoMex.datagridDisplay
Imports System.Math
Imports DalnoMex.DataDirection

Partial Public Class ControlLighting
    Inherits cTable


    Structure Lighting

        ''' <summary>
        ''' Shown and edited in column 1 as a whole number.
        ''' </summary>
        Dim day As Short
        Dim Time() As Short ' from and till
        ''' <summary>
        ''' Column 4; the grid value is converted to Byte when it is written back, so it has to fit
        ''' 0 to 255.
        ''' </summary>
        Dim intensity As Byte

        Sub init()

            ReDim Time(1)

        End Sub

    End Structure

    ''' <summary>
    ''' Fifty rows, indexes 0 to 49, matching m_intTableTotalRows = 50 and the fixed loops below.
    ''' </summary>
    Dim m_structLighting(49) As Lighting

    Public Sub New()

        Dim i As Integer

        m_intTableCommandID = Tablesi.Control_Lighting
        'define the table name
        m_strTableName = "Lighting"
        enable_send_to = True
        'lighting init
        For i = 0 To 49
            ' Each row's Time array must be allocated before the record size is taken and before
            ' any copy or grid access.
            m_structLighting(i).init()
        Next i

        'set record size
        m_intRecordSize = Len(m_structLighting(0))

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        CopyDataVer1(data_direction)

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim i As Integer
        Dim j As Integer

        j = 1
        ' For each row the order is day, from time, till time, then intensity, with the shared
        ' index j starting at 1.
        For i = 0 To m_structLighting.Length - 1
            ElementConverter(conv_buf, m_structLighting(i).day, data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structLighting(i).Time(0), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structLighting(i).Time(1), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, m_structLighting(i).intensity, data_direction, j, isBigEndian)

        Next i

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Return DisplayDataGridVer1(dg_display)

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        Dim i As Integer

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(4) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).HeaderText = "###"
        dg_display.TheDataGrid.Columns(1).HeaderText = (Language("Ac2_Lighting_Col1")).ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = (Language("Ac2_Lighting_Col2")).ToString
        dg_display.TheDataGrid.Columns(3).HeaderText = (Language("Ac2_Lighting_Col3")).ToString
        dg_display.TheDataGrid.Columns(4).HeaderText = (Language("Ac2_Lighting_Col4")).ToString

        ' Formats are set per cell for all 50 rows: day as an integer, both times with one time
        ' pattern, and intensity as a plain value.
        For i = 0 To 49

            dg_display.CellFormat(i, 1) = "{0:0}"
            dg_display.CellFormat(i, 2) = "{00:00:00}"
            dg_display.CellFormat(i, 3) = "{00:00:00}"
            dg_display.CellFormat(i, 4) = "{0}"

        Next i

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 5
        m_intTableTotalRows = 50

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        Call UpdateDataGridVer1(dg_table)

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer

        For i = 0 To 49

            ' Column 0 holds a 1-based row number and is read-only in the display.
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = m_structLighting(i).day
            dg_table(i, 2) = FromNumToTime(m_structLighting(i).Time(0))
            dg_table(i, 3) = FromNumToTime(m_structLighting(i).Time(1))
            dg_table(i, 4) = m_structLighting(i).intensity

        Next i

        ' Snapshot of the filled grid, so validation can restore a rejected cell.
        Call UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Call UpdateStructVer1(dg_table, dg_display)

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)

        Dim i As Integer

        For i = 0 To 49

            m_structLighting(i).day = dg_table(i, 1)
            ' FromTimeToNum turns the shown time back into the number form that FromNumToTime read
            ' from.
            m_structLighting(i).Time(0) = FromTimeToNum(dg_display(i, 2))
            m_structLighting(i).Time(1) = FromTimeToNum(dg_display(i, 3))
            m_structLighting(i).intensity = dg_table(i, 4)

        Next i

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        ' Version 1 validation runs whatever the value of Table_Version.
        Call ValueValidationVer1(row_num, col_num, dg_table)

    End Sub

End Class
