' Holds one feed-cycle byte, moves it between conv_buf and the table, and shows its seven low bits
' as one grid row of seven check boxes. Every override acts only when Table_Version is 2 or more;
' otherwise each one returns without acting. CopyData loads RSW2_Feed_Cycle, and
' ConvertDataFromStructureToDataTable spreads it over the columns. UpdateStruct rebuilds the byte
' from the grid before CopyData writes it back, and bit 7 has no column.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio

Public Class ControlFeedCycle
    Inherits cRSW2Table
    Private RSW2_Feed_Cycle As Byte
    Dim m_dgt As datagridTable

    '===========================================================================
    Public Sub New()
        MyBase.m_intTableCommandID = 23
        MyBase.enable_send_to = True
    End Sub

    '===========================================================================
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If MyBase.Table_Version >= 2 Then
            CopyDataVer2(data_direction)
        End If
    End Sub

    '===========================================================================
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        ' The value sits at position 1 of conv_buf, and data_direction decides whether it is read
        ' or written.
        Utilities.ElementConverter(conv_buf, RSW2_Feed_Cycle, data_direction, 1, IsBigEndian)
    End Sub

    '===========================================================================
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If MyBase.Table_Version >= 2 Then
            Return DisplayDataGridVer2(dg_display)
        End If

        Return True

    End Function

    '===========================================================================
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean

        For Byte_cnt As Integer = 0 To (m_intTableTotalColumns - 1)
            ' Each column becomes a check box whose header comes from the language key
            ' RSW2_Feed_Cycle_Col plus the column number.
            dg_display.ColumnPresentation(Byte_cnt) = New DataGridViewCheckBoxCell
            dg_display.TheDataGrid.Columns(Byte_cnt).HeaderText = _
                Language("RSW2_Feed_Cycle_Col" & Byte_cnt).ToString
            dg_display.ColumnAlignment(Byte_cnt) = _
                DataGridViewContentAlignment.MiddleCenter
        Next

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 7 : m_intTableTotalRows = 1
    End Sub

    '===========================================================================
    Public Overrides Sub ConvertDataFromStructureToDataTable( _
                                    ByRef dg_table As datagridTable)
        If MyBase.Table_Version >= 2 Then
            UpdateDataGridVer2(dg_table)
        End If
    End Sub

    '===========================================================================
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)

        ' Each cell gets the masked value, so a set bit shows its weight rather than 1. For
        ' example, a byte of 5 puts 1 in column 0, 4 in column 2 and 0 in every other column.
        dg_table.AddData((RSW2_Feed_Cycle And 1), 0, 0)
        dg_table.AddData((RSW2_Feed_Cycle And 2), 0, 1)
        dg_table.AddData((RSW2_Feed_Cycle And 4), 0, 2)
        dg_table.AddData((RSW2_Feed_Cycle And 8), 0, 3)
        dg_table.AddData((RSW2_Feed_Cycle And 16), 0, 4)
        dg_table.AddData((RSW2_Feed_Cycle And 32), 0, 5)
        dg_table.AddData((RSW2_Feed_Cycle And 64), 0, 6)
        ' Update Value Help information
        MyBase.UpdateHelpArray(dg_table)

    End Sub

    '===========================================================================
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, _
                                   ByRef dg_display As datagridDisplay, _
                                   Optional ByRef AbortTransmit As Boolean = False)

        If MyBase.Table_Version >= 2 Then
            UpdateStructVer2(dg_table, dg_display)

        End If

    End Sub

    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, _
                                   ByVal dg_display As datagridDisplay)
        Dim column_bit As Short
        ' The byte is cleared first so that it is built only from the seven cells, which also
        ' drops any bit 7 read earlier.
        RSW2_Feed_Cycle = 0
        For Column As Integer = 0 To 6
            ' Any text other than "False" or "0" counts as set, so both "True" and a weight such
            ' as "4" round-trip. With columns 0 and 2 set, the byte becomes 1 + 4 = 5.
            If dg_table.Item(0, Column) <> "False" And dg_table.Item(0, Column) <> "0" Then
                ' 2 ^ Column is a Double converted to Short. The largest weight is 64, so the
                ' total is at most 127 and fits a Byte.
                column_bit = 2 ^ Column
                RSW2_Feed_Cycle = RSW2_Feed_Cycle + column_bit
            End If

        Next

    End Sub

End Class
