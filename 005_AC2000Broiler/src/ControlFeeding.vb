' Holds ten feeding rows, each a from/to time pair and a quantity, and moves them between
' conv_buf, the grid table and the grid display. CopyData converts the thirty fields row by row.
' ConvertDataFromStructureToDataTable fills the grid and takes a validation snapshot, and
' UpdateStruct reads the edited times and quantities back. Only table version 1 is handled: for
' any other version the copy, fill, store and validation calls do nothing, and
' PrepareGridForDisplay returns False.
Imports SolnoLio.cTable
Imports SolnoLio.cAC2000Table
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Windows.Forms
Imports DalnoMex.Utilities
Imports DalnoMex.datagridDisplay
Imports System.Math
Imports DalnoMex.DataDirection
Imports DalnoMex.AC2000Type

Partial Public Class ControlFeeding
    Inherits cAC2000Table

    'feeding
    Structure Feed

        ''' <summary>
        ''' Start and end times, shown in grid columns 1 and 2 through FromNumToTime.
        ''' </summary>
        Dim time() As Short
        ''' <summary>
        ''' Shown in column 3 and formatted with three decimals.
        ''' </summary>
        Dim qty As Single

        Sub init()

            ReDim time(1)

        End Sub

    End Structure

    ''' <summary>
    ''' Ten rows, indexes 0 to 9. The loops below use this bound directly, and it matches
    ''' m_intTableTotalRows = 10.
    ''' </summary>
    Dim Feed_Struct(9) As Feed

    Public Sub New()

        Dim i As Integer

        m_intTableCommandID = Tablesi.Control_Feeding

        For i = 0 To 9
            ' Allocates each row's two-element time array; without it the time(0) and time(1)
            ' accesses find Nothing.
            Feed_Struct(i).init()
        Next i

        'define the table name
        m_strTableName = "Feeding"
        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 1 Then

            Call CopyDataVer1(data_direction)

        End If

    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)

        Dim j As Integer
        Dim i As Integer

        j = 1
        ' For each row the order is start time, end time, then quantity, with the shared index j
        ' starting at 1.
        For i = 0 To 9

            ElementConverter(conv_buf, Feed_Struct(i).time(0), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, Feed_Struct(i).time(1), data_direction, j, isBigEndian)
            ElementConverter(conv_buf, Feed_Struct(i).qty, data_direction, j, isBigEndian)

        Next i

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then

            Return DisplayDataGridVer1(dg_display)

        Else

            Return False

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
        dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display.TheDataGrid.Columns(0).HeaderText = "###"
        dg_display.TheDataGrid.Columns(1).HeaderText = (Language("Ac2_Feed_Col1")).ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = (Language("Ac2_Feed_Col2")).ToString

        ' On the PITCH controller type the quantity column is labelled as a quantity per animal;
        ' other types get the standard feed header.
        If ACType = AC2000Type.AC2000_PITCH Then

            dg_display.TheDataGrid.Columns(3).HeaderText = (Language("AC2_QtAnimal")).ToString

        Else

            dg_display.TheDataGrid.Columns(3).HeaderText = (Language("Ac2_Feed_Col3")).ToString

        End If


        Dim i As Integer

        ' Sets formats cell by cell for all ten rows: both time columns share one pattern, and
        ' quantities get three decimals.
        For i = 0 To 9

            dg_display.CellFormat(i, 1) = "{00:00:00}"
            dg_display.CellFormat(i, 2) = "{00:00:00}"
            dg_display.CellFormat(i, 3) = "{0:0.000}"

        Next i

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 4
        m_intTableTotalRows = 10

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then

            Call UpdateDataGridVer1(dg_table)

        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            ' Column 0 holds a 1-based row number and is read-only in the display.
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = FromNumToTime(Feed_Struct(i).time(0))

            dg_table(i, 2) = FromNumToTime(Feed_Struct(i).time(1))

            dg_table(i, 3) = Feed_Struct(i).qty

        Next i

        ' Snapshot of the filled grid, so validation can restore a rejected cell.
        Call UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then

            Call UpdateStructVer1(dg_table, dg_display)

        End If

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As datagridDisplay)

        Dim i As Integer

        For i = 0 To 9

            ' FromTimeToNum reverses the FromNumToTime conversion used when the grid is filled.
            Feed_Struct(i).time(0) = FromTimeToNum(dg_table(i, 1))
            Feed_Struct(i).time(1) = FromTimeToNum(dg_table(i, 2))
            Feed_Struct(i).qty = dg_display(i, 3)

        Next i

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then

            Call ValueValidationVer1(row_num, col_num, dg_table)

        End If

    End Sub

End Class
