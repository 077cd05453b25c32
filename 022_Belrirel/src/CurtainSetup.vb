' Keeps twelve curtain records, each holding an open and a close value, and moves them between the
' table's conversion buffer and an editable grid. All work happens only for table version 4.
' CopyData fills or drains the records through ElementConverter.
' ConvertDataFromStructureToDataTable then shows one numbered row per record, and ValueValidation
' accepts only 0 to 999 per cell. UpdateStruct writes columns 1 and 2 back into the records.
Imports DalnoMex.Utilities
Imports DalnoMex

Public Class CurtainSetup
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' Twelve records at indexes 0 to 11, matching the 12 rows set in SetRowsAndColsNum; grid row r
    ''' is record r.
    ''' </summary>
    Private curtain_setup(11) As CurtainSetup_Struct

    Public Sub New()

        MyBase.New()

        m_intTableCommandID = 66 'Table ID (Configuration tables number = 66)

        _ShowColumnsHeader = True

        enable_send_to = True

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        If Table_Version = 4 Then
            CopyDataVer4(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer4(ByVal data_direction As DataDirection)
        Dim conv_offset As Int32 = 1
        Dim j As Integer = 0
        Dim upper_data_limit As Int32 = m_intTotalTableDataSize
        ' The buffer size sets the number of passes. For example, if Len gives 4 and the data size
        ' is 48, i takes 1, 5, …, 45, which is twelve passes. j picks the record and conv_offset,
        ' starting at 1, is handed to each ElementConverter call. Open is converted before close.
        Dim element_size As Int32 = Len(curtain_setup(0))
        Dim i As Int32
        For i = 1 To upper_data_limit Step element_size
            ElementConverter(conv_buf, curtain_setup(j).Curtain_Open, data_direction, conv_offset, IsBigEndian)
            ElementConverter(conv_buf, curtain_setup(j).Curtain_Close, data_direction, conv_offset, IsBigEndian)
            j += 1
        Next
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 4 Then
            ' Any other version falls through and returns False, the Boolean default.
            Return DisplayDataGridVer4(dg_display)
        Else

        End If
    End Function
    Private Function DisplayDataGridVer4(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PPE_Curtain_Setup0").ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PPE_Curtain_Setup1").ToString
        dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PPE_Curtain_Setup2").ToString

        Dim col As Integer
        For col = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(col) = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Column 0 holds the 1-based row number written by UpdateDataGridVer4, so only open and
        ' close can be edited.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version = 4 Then
            ' One row per record; the columns are row number, open and close.
            m_intTableTotalRows = 12
            m_intTableTotalColumns = 3
        Else

        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

        If Table_Version = 4 Then
            UpdateDataGridVer4(dg_table)
        Else

        End If

    End Sub
    Private Sub UpdateDataGridVer4(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(curtain_setup(i).Curtain_Open, i, 1)
            dg_table.AddData(curtain_setup(i).Curtain_Close, i, 2)
        Next
        ' Called once every cell is filled; ValueValidation reverts rejected cells to help_array
        ' values.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 4 Then
            UpdateStructVer4(dg_table, dg_display)
        Else

        End If

    End Sub
    Private Sub UpdateStructVer4(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 is ignored; the cell objects are converted implicitly to the record field
            ' types.
            curtain_setup(i).Curtain_Open = dg_table(i, 1)
            curtain_setup(i).Curtain_Close = dg_table(i, 2)
        Next
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        If Table_Version = 4 Then
            ValueValidationVer4(row_num, col_num, dg_table)
        Else

        End If
    End Sub
    Private Sub ValueValidationVer4(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim intMin As Object = 0
        Dim intMax As Object = 0

        ' Validate Number
        Dim strTempCheckNum As Object = dg_table(row_num, col_num)
        ' An empty cell jumps straight to the revert branch without calling CheckMinus or
        ' IsNumeric.
        If strTempCheckNum.ToString = "" Then
            GoTo WrongValue
        End If
        ' Or does not short-circuit, so both checks run. Failing either one silently puts back the
        ' cell's last accepted value.
        If Not CheckMinus(strTempCheckNum) Or Not IsNumeric(strTempCheckNum) Then
WrongValue:
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        intMin = 0
        intMax = 999
        ' Validate change
        If Not CheckMinMaxValue(strTempCheckNum, intMin, intMax) Then
            ' For example, typing 1200 shows the message with bounds 0 and 999 and restores the
            ' previous value.
            ShowMinMaxMsg(Language.Item("PPE_Message3"), intMin, intMax)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Only an accepted value becomes the fallback for later reverts of this cell.
        help_array(row_num, col_num) = strTempCheckNum
        Exit Sub


    End Sub

End Class
