' Shows the stir-fan program as a 48-row, two-column grid: column 0 holds localized labels and
' column 1 holds the values of the base class's stir_fan structure.
' ConvertDataFromStructureToDataTable fills the rows, and UpdateStructVer1 reads the same rows
' back, so the row-to-field mapping in the two methods must stay identical. Rows 0, 8, 18, 26 and
' 37 are empty section headers. DisplayDataGridVer1's format lists must match the rows that hold
' converted times and diffs.
Imports SolnoLio
Imports DalnoMex

Partial Public Class Sys_StirFanProgram
    Inherits StirFanProgram

    ''' <summary>
    ''' Column headers are hidden and the table name is cleared; the first column's labels identify
    ''' each row instead.
    ''' </summary>
    Sub New()
        MyBase.New()
        _ShowColumnsHeader = False
        m_strTableName = ""

    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' Lays out the grid: labels are left-aligned and locked, row 1 becomes an on/off combo, the
    ''' header rows are marked, and each value cell gets a format that matches how its row was
    ''' filled.
    ''' </summary>
    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        ' columns alignment
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        'set first column as readonly
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 1 is the only combo cell; UpdateStructVer1 reads it from dg_display rather than
        ' dg_table.
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell

        'set combo for on/off display
        dg_display.ComboCellList(1, 1) = Language("PPE_On_Off0")
        dg_display.ComboCellList(1, 1) = Language("PPE_On_Off1")

        ' These are the rows that UpdateDataGridVer1 sets to "".
        dg_display.SetRowAsHeader(0)
        dg_display.SetRowAsHeader(8)
        dg_display.SetRowAsHeader(18)
        dg_display.SetRowAsHeader(26)
        dg_display.SetRowAsHeader(37)


        ' Set format according to row (first column)
        'format definitions
        For i = 0 To m_intTableTotalRows - 1
            Select Case i
                ' Rows filled through DiffToView get one decimal place.
                Case 9, 19, 33, 34, 44, 45
                    dg_display.CellFormat(i, 1) = "{0:0.0}"
                ' Rows filled through FromNumToTime get the hours:minutes pattern.
                Case 6, 7, 16, 17, 24, 25, 31, 32, 42, 43
                    dg_display.CellFormat(i, 1) = "{0:00:00}"
                Case Else
                    dg_display.CellFormat(i, 1) = "{0:0}"
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' Version 1 has 48 rows, one per PPE_Set_Stir_Fan label, and 2 columns.
    ''' </summary>
    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 48
            Case Else
        End Select

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
            Case Else
        End Select


    End Sub

    ''' <summary>
    ''' Each row gets the label PPE_Set_Stir_Fan1 to PPE_Set_Stir_Fan48; row i uses number i+1.
    ''' Column 1 is then filled section by section, and the help_array snapshot is taken at the end.
    ''' </summary>
    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        Dim i As Integer

        'table name
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PPE_Set_Stir_Fan" & i + 1)
        Next

        dg_table(0, 1) = ""

        ' The first section has no Off_Time(0) row: after Delsy_Prog_A come On_Time(0), the level
        ' range and the time window.
        dg_table(1, 1) = Language("PPE_On_Off" & stir_fan.Operate)
        dg_table(2, 1) = stir_fan.Delsy_Prog_A
        dg_table(3, 1) = stir_fan.On_Time(0)
        dg_table(4, 1) = stir_fan.From_Level(0)
        dg_table(5, 1) = stir_fan.To_Level(0)
        ' Times are shown through FromNumToTime, and UpdateStructVer1 turns them back with
        ' FromTimeToNum.
        dg_table(6, 1) = FromNumToTime(stir_fan.From_Time(0))
        dg_table(7, 1) = FromNumToTime(stir_fan.To_Time(0))
        dg_table(8, 1) = ""
        ' Diff values pass through DiffToView here and DiffToTransmit on the way back.
        dg_table(9, 1) = DiffToView(stir_fan.Sensor_Diff)
        dg_table(10, 1) = stir_fan.Sensor(0)
        dg_table(11, 1) = stir_fan.Sensor(1)
        dg_table(12, 1) = stir_fan.On_Time(1)
        dg_table(13, 1) = stir_fan.Off_Time(1)
        dg_table(14, 1) = stir_fan.From_Level(1)
        dg_table(15, 1) = stir_fan.To_Level(1)
        dg_table(16, 1) = FromNumToTime(stir_fan.From_Time(1))
        dg_table(17, 1) = FromNumToTime(stir_fan.To_Time(1))
        dg_table(18, 1) = ""
        dg_table(19, 1) = DiffToView(stir_fan.Heat_Diff)
        dg_table(20, 1) = stir_fan.On_Time(2)
        dg_table(21, 1) = stir_fan.Off_Time(2)
        dg_table(22, 1) = stir_fan.From_Level(2)
        dg_table(23, 1) = stir_fan.To_Level(2)
        dg_table(24, 1) = FromNumToTime(stir_fan.From_Time(2))
        dg_table(25, 1) = FromNumToTime(stir_fan.To_Time(2))
        ' Sections 2 to 5 each use the same slot index for On_Time, Off_Time, From_Level,
        ' To_Level, From_Time and To_Time. The last two sections also carry Diff_On, Diff_Off,
        ' Hum_On and Hum_Off, at index 0 and index 1.
        dg_table(26, 1) = ""
        dg_table(27, 1) = stir_fan.On_Time(3)
        dg_table(28, 1) = stir_fan.Off_Time(3)
        dg_table(29, 1) = stir_fan.From_Level(3)
        dg_table(30, 1) = stir_fan.To_Level(3)
        dg_table(31, 1) = FromNumToTime(stir_fan.From_Time(3))
        dg_table(32, 1) = FromNumToTime(stir_fan.To_Time(3))
        dg_table(33, 1) = DiffToView(stir_fan.Diff_On(0))
        dg_table(34, 1) = DiffToView(stir_fan.Diff_Off(0))
        dg_table(35, 1) = stir_fan.Hum_On(0)
        dg_table(36, 1) = stir_fan.Hum_Off(0)
        dg_table(37, 1) = ""
        dg_table(38, 1) = stir_fan.On_Time(4)
        dg_table(39, 1) = stir_fan.Off_Time(4)
        dg_table(40, 1) = stir_fan.From_Level(4)
        dg_table(41, 1) = stir_fan.To_Level(4)
        dg_table(42, 1) = FromNumToTime(stir_fan.From_Time(4))
        dg_table(43, 1) = FromNumToTime(stir_fan.To_Time(4))
        dg_table(44, 1) = DiffToView(stir_fan.Diff_On(1))
        dg_table(45, 1) = DiffToView(stir_fan.Diff_Off(1))
        dg_table(46, 1) = stir_fan.Hum_On(1)
        dg_table(47, 1) = stir_fan.Hum_Off(1)

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
            Case Else

        End Select
    End Sub


    ''' <summary>
    ''' Reads the value column back into stir_fan in the same row order used for display, skipping
    ''' the empty header rows. Every cell is assigned without a numeric check here, so the values in
    ''' dg_table must already be valid.
    ''' </summary>
    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' The on/off row comes from dg_display, the combo-backed grid, rather than from dg_table.
        stir_fan.Operate = dg_display.Item(1, 1)
        stir_fan.Delsy_Prog_A = dg_table(2, 1)
        stir_fan.On_Time(0) = dg_table(3, 1)
        stir_fan.From_Level(0) = dg_table(4, 1)
        stir_fan.To_Level(0) = dg_table(5, 1)
        stir_fan.From_Time(0) = FromTimeToNum(dg_table(6, 1))
        stir_fan.To_Time(0) = FromTimeToNum(dg_table(7, 1))
        stir_fan.Sensor_Diff = DiffToTransmit(dg_table(9, 1))
        stir_fan.Sensor(0) = dg_table(10, 1)
        stir_fan.Sensor(1) = dg_table(11, 1)
        stir_fan.On_Time(1) = dg_table(12, 1)
        stir_fan.Off_Time(1) = dg_table(13, 1)
        stir_fan.From_Level(1) = dg_table(14, 1)
        stir_fan.To_Level(1) = dg_table(15, 1)
        stir_fan.From_Time(1) = FromTimeToNum(dg_table(16, 1))
        stir_fan.To_Time(1) = FromTimeToNum(dg_table(17, 1))
        stir_fan.Heat_Diff = DiffToTransmit(dg_table(19, 1))
        stir_fan.On_Time(2) = dg_table(20, 1)
        stir_fan.Off_Time(2) = dg_table(21, 1)
        stir_fan.From_Level(2) = dg_table(22, 1)
        stir_fan.To_Level(2) = dg_table(23, 1)
        stir_fan.From_Time(2) = FromTimeToNum(dg_table(24, 1))
        stir_fan.To_Time(2) = FromTimeToNum(dg_table(25, 1))
        stir_fan.On_Time(3) = dg_table(27, 1)
        stir_fan.Off_Time(3) = dg_table(28, 1)
        stir_fan.From_Level(3) = dg_table(29, 1)
        stir_fan.To_Level(3) = dg_table(30, 1)
        stir_fan.From_Time(3) = FromTimeToNum(dg_table(31, 1))
        stir_fan.To_Time(3) = FromTimeToNum(dg_table(32, 1))
        stir_fan.Diff_On(0) = DiffToTransmit(dg_table(33, 1))
        stir_fan.Diff_Off(0) = DiffToTransmit(dg_table(34, 1))
        stir_fan.Hum_On(0) = dg_table(35, 1)
        stir_fan.Hum_Off(0) = dg_table(36, 1)
        stir_fan.On_Time(4) = dg_table(38, 1)
        stir_fan.Off_Time(4) = dg_table(39, 1)
        stir_fan.From_Level(4) = dg_table(40, 1)
        stir_fan.To_Level(4) = dg_table(41, 1)
        stir_fan.From_Time(4) = FromTimeToNum(dg_table(42, 1))
        stir_fan.To_Time(4) = FromTimeToNum(dg_table(43, 1))
        stir_fan.Diff_On(1) = DiffToTransmit(dg_table(44, 1))
        stir_fan.Diff_Off(1) = DiffToTransmit(dg_table(45, 1))
        stir_fan.Hum_On(1) = dg_table(46, 1)
        stir_fan.Hum_Off(1) = dg_table(47, 1)
    End Sub

    ''' <summary>
    ''' Version 1 uses the ValueValidationVer1 inherited from the base class; other versions do no
    ''' checking.
    ''' </summary>
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                ValueValidationVer1(row_num, col_num, dg_table)
            Case Else

        End Select
    End Sub


End Class
