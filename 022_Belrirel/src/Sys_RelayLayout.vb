' Edits five relay bytes held in NC_Relays as a five-row numeric table. CopyData moves the bytes
' through conv_buf in index order, and UpdateDataGridVer1 shows each one next to a PPE_Set_Relays
' label. ValueValidationVer1 keeps each entry a number from 0 to 40, and UpdateStructVer1 copies
' the grid back into the array. Each override acts only when Table_Version is 1.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class Sys_RelayLayout
    Inherits cTable
    ''' <summary>
    ''' Declared with upper bound 4, so five bytes at indices 0 to 4, matching the five rows and
    ''' five converter calls.
    ''' </summary>
    Private NC_Relays(4) As Byte

    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 61
        _ShowColumnsHeader = False
        m_strTableName = ""

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim Length As Integer

        Length = 1

        Dim i As Integer
        For i = 0 To 4

            ElementConverter(conv_buf, NC_Relays(i), data_direction, Length, IsBigEndian)

        Next

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim row_num As Integer

        dg_display.set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        For row_num = 0 To m_intTableTotalRows - 1
            ' Every value cell gets a whole-number format, while column 0 holds read-only labels.
            dg_display.CellFormat(row_num, 1) = "{0:0}"
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 5

        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        'point names
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PPE_Set_Relays" & i)
            dg_table(i, 1) = NC_Relays(i)

        Next

        ' Runs after the cells are filled, since ValueValidationVer1 restores rejected entries
        ' from help_array.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
        End Select
    End Sub
    Private Sub UpdateStructVer1(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1

            ' Values are read from dg_table, the cells ValueValidationVer1 has already checked,
            ' and are converted to Byte on assignment.
            NC_Relays(i) = dg_table(i, 1)

        Next

    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
        End Select
    End Sub

    Private Sub ValueValidationVer1(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)

        Dim min, max
        Dim val As Object

        min = 0
        max = 0

        val = dg_table(row_num, col_num)
        If (val.ToString = "") Then   'No value in cell - enter old value
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If


        ' If CheckMinus or IsNumeric rejects the entry, the previous value comes back without a
        ' message.
        If ((CheckMinus(val) = False) Or (IsNumeric(val) = False)) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        min = 0
        max = 40

        ' Out-of-range entries show the allowed range and restore the old value. For example, 41
        ' is refused, while 40 is kept and becomes the new fallback in help_array.
        If (CheckMinMaxValue(val, min, max) = False) Then
            ShowMinMaxMsg(Language("PPE_Message3"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        help_array(row_num, col_num) = val
    End Sub

End Class
