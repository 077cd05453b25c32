' Moves 21 fogger records between the device buffer and a seven-column grid, acting only when
' Table_Version is 1. CopyData packs or unpacks each record at fixed offsets in conv_buf.
' ConvertDataFromStructureToDataTable shows records 1 to 20 as grid rows 0 to 19 and snapshots
' them into help_array. ValueValidation checks each edit through CheckTypedCell, and
' UpdateStructVer1 writes the rows back to records 1 to 20, so record 0 never comes from the grid.
' For other versions these methods do nothing, and PrepareGridForDisplay returns False.
Partial Public Class Foggers
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' ARRAY_SIZE is an ordinary field, so fogg gets 21 entries only because this initializer runs
    ''' first. If the two were swapped, ARRAY_SIZE would still be 0, fogg would be empty, and
    ''' Len(fogg(0)) in New would fail.
    ''' </summary>
    Private ARRAY_SIZE As Short = 21
    Private fogg(ARRAY_SIZE - 1) As Foggers_Struct
    Sub New()
        m_intTableCommandID = 37
        _ShowColumnsHeader = True
        m_strTableName = "Menu_2_5P"
        enable_send_to = True
        ' m_intRecordSize is the length of one Foggers_Struct as Len measures it, the same step
        ' CopyDataVer1 walks the buffer by.
        m_intRecordSize = Len(fogg(0))
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Me.Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim data_cnt As Integer
        Dim array_index As Integer = 0
        Dim rec_size As Integer = Len(fogg(1))

        ' data_cnt is the 1-based start of each record. With rec_size 14 and 294 bytes of data, it
        ' takes 1, 15, and so on up to 281, filling fogg(0) to fogg(20).
        For data_cnt = 1 To m_intTotalTableDataSize Step rec_size
            '******************************************************************************
            'fogg(array_index)
            '******************************************************************************
            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).Day, _
                            data_direction, data_cnt)
            ' Fields sit at fixed 2-byte offsets from the record start, 0 to 12, in the struct's
            ' order. From_Temp comes last even though the grid shows it in column 3.
            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).Start_Time, _
                            data_direction, data_cnt + 2)
            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).end_time, _
                            data_direction, data_cnt + 4)

            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).To_Hum, _
                            data_direction, data_cnt + 6)
            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).On_Sec, _
                            data_direction, data_cnt + 8)
            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).Off_Sec, _
                            data_direction, data_cnt + 10)
            DalnoMex.Utilities.ElementConverter(conv_buf, fogg(array_index).From_Temp, _
                            data_direction, data_cnt + 12)

            array_index += 1
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim col_idx As Integer

        ' The header keys run PPE_Foggers0 to PPE_Foggers6, one per column.
        For col_idx = 0 To m_intTableTotalColumns - 1
            dg_display.TheDataGrid.Columns(col_idx).HeaderText = Language("PPE_Foggers" & col_idx)
            dg_display.ColumnAlignment(col_idx) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.ColumnFormat(0) = "{0:0}"
        ' Columns 1 and 2 hold times and column 3 the temperature difference with one decimal; the
        ' others are whole numbers.
        dg_display.ColumnFormat(1) = "{0:00:00}"
        dg_display.ColumnFormat(2) = "{0:00:00}"
        dg_display.ColumnFormat(3) = "{0:0.0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Me.Table_Version = 1 Then
            ' There are 20 rows, not 21, because record 0 stays out of the grid.
            m_intTableTotalRows = 20
            m_intTableTotalColumns = 7
        Else
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Me.Table_Version = 1 Then UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim rows_index As Integer
        For rows_index = 0 To m_intTableTotalRows - 1
            ' Row r shows fogg(r + 1). The temperature difference goes through DiffToView here and
            ' back through DiffToTransmit in UpdateStructVer1.
            dg_table.AddData(fogg(rows_index + 1).Day, rows_index, 0)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(fogg(rows_index + 1).Start_Time), rows_index, 1)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(fogg(rows_index + 1).end_time), rows_index, 2)
            dg_table.AddData(DiffToView(fogg(rows_index + 1).From_Temp), rows_index, 3)
            dg_table.AddData(fogg(rows_index + 1).To_Hum, rows_index, 4)
            dg_table.AddData(fogg(rows_index + 1).On_Sec, rows_index, 5)
            dg_table.AddData(fogg(rows_index + 1).Off_Sec, rows_index, 6)
        Next
        ' help_array becomes the fallback that rejected edits are restored from.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Me.Table_Version = 1 Then UpdateStructVer1(dg_table)
    End Sub

    Public Sub UpdateStructVer1(dg_table As DalnoMex.datagridTable)
        Dim rows_index As Integer

        ' The loop runs over record indexes 1 to 20 directly and reads grid row rows_index - 1,
        ' the same mapping UpdateDataGridVer1 uses in the other direction.
        For rows_index = 1 To m_intTableTotalRows
            fogg(rows_index).Day = dg_table.Value(rows_index - 1, 0)
            fogg(rows_index).Start_Time = DalnoMex.Utilities.FromTimeToNum(dg_table.Value(rows_index - 1, 1))
            fogg(rows_index).end_time = DalnoMex.Utilities.FromTimeToNum(dg_table.Value(rows_index - 1, 2))

            ' The cell is turned into a Single before conversion, and CSng throws on text that is
            ' not a number.
            fogg(rows_index).From_Temp = DiffToTransmit(CSng(dg_table.Value(rows_index - 1, 3)))
            fogg(rows_index).To_Hum = dg_table.Value(rows_index - 1, 4)
            fogg(rows_index).On_Sec = dg_table.Value(rows_index - 1, 5)
            fogg(rows_index).Off_Sec = dg_table.Value(rows_index - 1, 6)
        Next
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer,
                                           col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        If Me.Table_Version = 1 Then ValueValidationVer1(row_num, col_num, dg_table)

    End Sub
    ''' <summary>
    ''' Columns as UpdateStructVer1 reads them. Nothing names their limits, so each takes what its
    ''' field's type holds: the start and end a time of day, the temperature any number, the day,
    ''' humidity and on/off seconds a Short.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case col_num
            Case 1, 2
                ' Every branch passes help_array and the same message key, so a failed edit is
                ' handled alike in every column.
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Nothing, Nothing, True)
            Case 3
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Single.MinValue, Single.MaxValue)
            Case Else
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Short.MinValue, Short.MaxValue)
        End Select
    End Sub

End Class
