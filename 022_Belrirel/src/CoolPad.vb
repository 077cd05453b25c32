' Holds 21 fixed-size CoolPad_Struct records and moves them between the raw buffer conv_buf and a
' 20-row, 7-column grid for table version 1. CopyData fills or empties the array record by record
' through ElementConverter. ConvertDataFromStructureToDataTable copies array elements 1 to 20 into
' grid rows 0 to 19, and UpdateStruct writes edited rows back into the same elements. The grid
' loops read m_intTableTotalRows and m_intTableTotalColumns, which SetRowsAndColsNum sets to 20
' and 7. CopyData, UpdateStruct, SetRowsAndColsNum and the grid conversion do nothing unless
' Table_Version is 1, and PrepareGridForDisplay then returns False.
Partial Public Class CoolPad
    Inherits SolnoLio.cTable


    ''' <summary>
    ''' Field initializers run in order, so the array below gets upper bound 20, which is 21
    ''' elements.
    ''' </summary>
    Private ARRAY_SIZE As Short = 21
    ''' <summary>
    ''' Element 0 is filled by CopyData but never shown or edited, because grid row r always maps to
    ''' element r + 1.
    ''' </summary>
    Private Cool_Pad(ARRAY_SIZE - 1) As CoolPad_Struct


    Sub New()
        m_intTableCommandID = 43
        _ShowColumnsHeader = True
        m_strTableName = "Menu_2_4P"
        enable_send_to = True
        ' Len of a structure gives its size, so this is the length of one CoolPad_Struct, the same
        ' step CopyDataVer1 uses to walk the buffer.
        m_intRecordSize = Len(Cool_Pad(0))
    End Sub


    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        ' Any version other than 1 leaves both the array and conv_buf untouched.
        If Me.Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim data_cnt As Integer
        Dim array_index As Integer = 0
        Dim max_con_buf As Integer = 1
        Dim rec_size As Integer = Len(Cool_Pad(1))

        ' One pass per record: if the total size is exactly three records, data_cnt takes three
        ' values and elements 0, 1 and 2 are converted. Fields go in the buffer order Day, start,
        ' P_End, To_Hum, P_On, Off, From_Temp, which differs from the grid column order.
        For data_cnt = 1 To m_intTotalTableDataSize Step rec_size
            '******************************************************************************
            'Cool_Pad(array_index)
            '******************************************************************************

            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).Day, _
                           data_direction, max_con_buf, Me.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).start, _
                           data_direction, max_con_buf, Me.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).P_End, _
                           data_direction, max_con_buf, Me.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).To_Hum, _
                           data_direction, max_con_buf, Me.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).P_On, _
                           data_direction, max_con_buf, Me.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).Off, _
                           data_direction, max_con_buf, Me.IsBigEndian)
            DalnoMex.Utilities.ElementConverter(conv_buf, Cool_Pad(array_index).From_Temp, _
                           data_direction, max_con_buf, Me.IsBigEndian)

            ' array_index counts records separately, because data_cnt counts buffer size, not
            ' records.
            array_index += 1
    Next

    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Any other version falls through, so the function yields the Boolean default False.
        If Me.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim col_idx As Integer

        For col_idx = 0 To m_intTableTotalColumns - 1
            ' Header text comes from language keys built from the column number, PPE_Cool_Pad0 to
            ' PPE_Cool_Pad6.
            dg_display.TheDataGrid.Columns(col_idx).HeaderText = Language("PPE_Cool_Pad" & col_idx)
            dg_display.ColumnAlignment(col_idx) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.ColumnFormat(0) = "{0:0}"
        ' Columns 1 and 2 hold the start and end times, and for a numeric cell the 00:00 pattern
        ' turns 830 into 08:30.
        dg_display.ColumnFormat(1) = "{0:00:00}"
        dg_display.ColumnFormat(2) = "{0:00:00}"
        ' Column 3 is From_Temp after DiffToView, shown with one decimal, so 21.46 appears as
        ' 21.5.
        dg_display.ColumnFormat(3) = "{0:0.0}"
        dg_display.ColumnFormat(4) = "{0:0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If Me.Table_Version = 1 Then
            ' Twenty rows match array elements 1 to 20.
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
            ' Grid columns run Day, start, end, From_Temp, To_Hum, P_On, Off; the times pass
            ' through FromNumToTime and From_Temp through DiffToView before they reach the grid.
            dg_table.AddData(Cool_Pad(rows_index + 1).Day, rows_index, 0)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(Cool_Pad(rows_index + 1).start), rows_index, 1)
            dg_table.AddData(DalnoMex.Utilities.FromNumToTime(Cool_Pad(rows_index + 1).P_End), rows_index, 2)
            dg_table.AddData(DiffToView(Cool_Pad(rows_index + 1).From_Temp), rows_index, 3)
            dg_table.AddData(Cool_Pad(rows_index + 1).To_Hum, rows_index, 4)
            dg_table.AddData(Cool_Pad(rows_index + 1).P_On, rows_index, 5)
            dg_table.AddData(Cool_Pad(rows_index + 1).Off, rows_index, 6)
        Next
        ' Called only once every row is loaded, so it sees the complete table.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' dg_display and AbortTransmit are not used, and only the table contents are copied back.
        If Me.Table_Version = 1 Then UpdateStructVer1(dg_table)
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable)
        Dim rows_index As Integer

        For rows_index = 0 To m_intTableTotalRows - 1
            ' Grid row r writes element r + 1, the mapping UpdateDataGridVer1 reads from; times go
            ' back through FromTimeToNum and From_Temp through CSng and then DiffToTransmit.
            Cool_Pad(rows_index + 1).Day = dg_table.Value(rows_index, 0)
            Cool_Pad(rows_index + 1).start = DalnoMex.Utilities.FromTimeToNum(dg_table.Value(rows_index, 1))
            Cool_Pad(rows_index + 1).P_End = DalnoMex.Utilities.FromTimeToNum(dg_table.Value(rows_index, 2))

            Cool_Pad(rows_index + 1).From_Temp = DiffToTransmit(CSng(dg_table.Value(rows_index, 3)))
            Cool_Pad(rows_index + 1).To_Hum = dg_table.Value(rows_index, _
               4)
            Cool_Pad(rows_index + 1).P_On = dg_table.Value(rows_index, _
                5)
            Cool_Pad(rows_index + 1).Off = dg_table.Value(rows_index, _
                6)
        Next
    End Sub

    Public Overrides Sub ValueValidation(row_num As Integer,
                                            col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)

        ' Hands the edited cell straight to ValueValidationVer1, without the Table_Version test
        ' the other overrides make.
        ValueValidationVer1(row_num, col_num, dg_table)

    End Sub

End Class
