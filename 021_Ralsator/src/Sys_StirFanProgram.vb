Imports System.Windows.Forms
Imports Ralsator
Imports DalnoMex.Utilities

Partial Public Class Sys_StirFanProgram
    Inherits StirFanProgram

    ''' <summary>
    ''' C'tor
    ''' </summary>
    Public Sub New()
        m_intTableCommandID = 61
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    ''' <summary>
    ''' Display the table's data on the grid
    ''' </summary>
    ''' <param name="dg_display">Holds the data that is currently been displayed</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Only table version 1 has a layout. For any other version nothing is set up, and the
        ' function returns False, the Boolean default.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
        End If
    End Function

    ''' <summary>
    ''' Display the table's data
    ''' </summary>
    ''' <param name="dg_display">Holds the data that is currently been displayed</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        ' Column 0 holds the row labels and is read-only. Column 1 holds the values.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Row 1 edits Operate through a combo. The entries are listed as PP_On_Off0 then
        ' PP_On_Off1, the same suffixes UpdateDataGridVer1 uses to show Operate.
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(1, 1) = Language("PP_On_Off0")
        dg_display.ComboCellList(1, 1) = Language("PP_On_Off1")


        ' Rows 0, 8, 18, 26 and 33 are section titles. Their value cell is set to "" on load, and
        ' UpdateStructVer1 never reads them.
        dg_display.SetRowAsHeader(0, 0)
        dg_display.SetRowAsHeader(8, 0)
        dg_display.SetRowAsHeader(18, 0)
        dg_display.SetRowAsHeader(26, 0)
        dg_display.SetRowAsHeader(33, 0)

        For i = 0 To m_intTableTotalRows - 1
            Select Case i
                ' Rows 9 and 19 hold Sensor_Diff and Heat_Diff, shown with one decimal after
                ' DiffToView.
                Case 9, 19
                    dg_display.CellFormat(i, 1) = "{0:0.0}"
                ' These rows are shown in 00:00 form, which covers the From/To time rows filled
                ' through FromNumToTime.
                Case 6, 7, 16, 17, 24, 25, 31, 32, 38, 39
                    dg_display.CellFormat(i, 1) = "{0:00:00}"
                Case Else
                    dg_display.CellFormat(i, 1) = "{0:0}"
            End Select
        Next

        Return True
    End Function

    ''' <summary>
    ''' Set The Rows And Columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub SetRowsAndColsNum()
        If Table_Version = 1 Then
            ' 40 rows are 5 section titles plus 35 value rows. Every row number used below relies
            ' on this count.
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 40
        End If
    End Sub

    ''' <summary>
    ''' Convert the data from Structure to Datatable
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Places the data in the table
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        ' Labels come from the keys PP_Set_StirFan0 to PP_Set_StirFan39, one per row. Changing the
        ' row count needs matching language keys.
        For i = 0 To m_intTableTotalRows - 1
            dg_table(i, 0) = Language("PP_Set_StirFan" & i)
        Next

        ' Step 0 (rows 3-7) has no Off_Time row. Steps 1 to 4 each have On, Off, From/To level and
        ' From/To time.
        dg_table(0, 1) = ""
        ' Operate picks its localized text by value. For example, Operate = 1 shows PP_On_Off1.
        dg_table(1, 1) = Language("PP_On_Off" & m_structStirFan.Operate)
        dg_table(2, 1) = m_structStirFan.Delsy_Prog_A
        dg_table(3, 1) = m_structStirFan.On_Time(0)
        dg_table(4, 1) = m_structStirFan.From_Level(0)
        dg_table(5, 1) = m_structStirFan.To_Level(0)
        dg_table(6, 1) = FromNumToTime(m_structStirFan.From_Time(0))
        dg_table(7, 1) = FromNumToTime(m_structStirFan.To_Time(0))
        dg_table(8, 1) = ""
        ' Each diff is converted with DiffToView here and with DiffToTransmit in UpdateStructVer1.
        ' The two conversions must stay paired.
        dg_table(9, 1) = DiffToView(m_structStirFan.Sensor_Diff)
        dg_table(10, 1) = m_structStirFan.Sensor(0)
        dg_table(11, 1) = m_structStirFan.Sensor(1)
        dg_table(12, 1) = m_structStirFan.On_Time(1)
        dg_table(13, 1) = m_structStirFan.Off_Time(1)
        dg_table(14, 1) = m_structStirFan.From_Level(1)
        dg_table(15, 1) = m_structStirFan.To_Level(1)
        dg_table(16, 1) = FromNumToTime(m_structStirFan.From_Time(1))
        dg_table(17, 1) = FromNumToTime(m_structStirFan.To_Time(1))
        dg_table(18, 1) = ""
        dg_table(19, 1) = m_structStirFan.Heat_Diff
        dg_table(19, 1) = DiffToView(m_structStirFan.Heat_Diff)
        dg_table(20, 1) = m_structStirFan.On_Time(2)
        dg_table(21, 1) = m_structStirFan.Off_Time(2)
        dg_table(22, 1) = m_structStirFan.From_Level(2)
        dg_table(23, 1) = m_structStirFan.To_Level(2)
        dg_table(24, 1) = FromNumToTime(m_structStirFan.From_Time(2))
        dg_table(25, 1) = FromNumToTime(m_structStirFan.To_Time(2))
        dg_table(26, 1) = ""
        dg_table(27, 1) = m_structStirFan.On_Time(3)
        dg_table(28, 1) = m_structStirFan.Off_Time(3)
        dg_table(29, 1) = m_structStirFan.From_Level(3)
        dg_table(30, 1) = m_structStirFan.To_Level(3)
        dg_table(31, 1) = FromNumToTime(m_structStirFan.From_Time(3))
        dg_table(32, 1) = FromNumToTime(m_structStirFan.To_Time(3))
        dg_table(33, 1) = ""
        dg_table(34, 1) = m_structStirFan.On_Time(4)
        dg_table(35, 1) = m_structStirFan.Off_Time(4)
        dg_table(36, 1) = m_structStirFan.From_Level(4)
        dg_table(37, 1) = m_structStirFan.To_Level(4)
        dg_table(38, 1) = FromNumToTime(m_structStirFan.From_Time(4))
        dg_table(39, 1) = FromNumToTime(m_structStirFan.To_Time(4))

        ' This runs after every cell is filled, so the help array holds the final displayed
        ' values.
        UpdateHelpArray(dg_table)

    End Sub

    ''' <summary>
    ''' Places the data in the table
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    ''' <summary>
    ''' Places the data in the table
    ''' </summary>
    ''' <param name="dg_table">Holds the data to be displayed in a datatable format</param>
    ''' <remarks></remarks>
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        ' Operate is read from the display grid, where row 1 is the combo cell. dg_table holds
        ' only its localized text there.
        m_structStirFan.Operate = dg_display(1, 1)
        m_structStirFan.Delsy_Prog_A = dg_table(2, 1)
        ' The row numbers mirror UpdateDataGridVer1 exactly. Moving a row in one method without
        ' the other puts values into the wrong fields.
        m_structStirFan.On_Time(0) = dg_table(3, 1)
        m_structStirFan.From_Level(0) = dg_table(4, 1)
        m_structStirFan.To_Level(0) = dg_table(5, 1)
        ' FromTimeToNum reverses the FromNumToTime conversion used for display.
        m_structStirFan.From_Time(0) = FromTimeToNum(dg_table(6, 1))
        m_structStirFan.To_Time(0) = FromTimeToNum(dg_table(7, 1))
        m_structStirFan.Sensor_Diff = DiffToTransmit(dg_table(9, 1))
        m_structStirFan.Sensor(0) = dg_table(10, 1)
        m_structStirFan.Sensor(1) = dg_table(11, 1)
        m_structStirFan.On_Time(1) = dg_table(12, 1)
        m_structStirFan.Off_Time(1) = dg_table(13, 1)
        m_structStirFan.From_Level(1) = dg_table(14, 1)
        m_structStirFan.To_Level(1) = dg_table(15, 1)
        m_structStirFan.From_Time(1) = FromTimeToNum(dg_table(16, 1))
        m_structStirFan.To_Time(1) = FromTimeToNum(dg_table(17, 1))
        m_structStirFan.Heat_Diff = dg_table(19, 1)
        m_structStirFan.Heat_Diff = DiffToTransmit(dg_table(19, 1))
        m_structStirFan.On_Time(2) = dg_table(20, 1)
        m_structStirFan.Off_Time(2) = dg_table(21, 1)
        m_structStirFan.From_Level(2) = dg_table(22, 1)
        m_structStirFan.To_Level(2) = dg_table(23, 1)
        m_structStirFan.From_Time(2) = FromTimeToNum(dg_table(24, 1))
        m_structStirFan.To_Time(2) = FromTimeToNum(dg_table(25, 1))
        m_structStirFan.On_Time(3) = dg_table(27, 1)
        m_structStirFan.Off_Time(3) = dg_table(28, 1)
        m_structStirFan.From_Level(3) = dg_table(29, 1)
        m_structStirFan.To_Level(3) = dg_table(30, 1)
        m_structStirFan.From_Time(3) = FromTimeToNum(dg_table(31, 1))
        m_structStirFan.To_Time(3) = FromTimeToNum(dg_table(32, 1))
        m_structStirFan.On_Time(4) = dg_table(34, 1)
        m_structStirFan.Off_Time(4) = dg_table(35, 1)
        m_structStirFan.From_Level(4) = dg_table(36, 1)
        m_structStirFan.To_Level(4) = dg_table(37, 1)
        m_structStirFan.From_Time(4) = FromTimeToNum(dg_table(38, 1))
        m_structStirFan.To_Time(4) = FromTimeToNum(dg_table(39, 1))

    End Sub

    ''' <summary>
    ''' Validates the value inserted
    ''' </summary>
    ''' <param name="row_num">The selected cell's row</param>
    ''' <param name="col_num">The selected cell's column</param>
    ''' <remarks></remarks>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ' Only version 1 is validated. Other versions accept any entry.
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    ''' <summary>
    ''' Rows as UpdateStructVer1 reads them. Nothing names their limits, so each takes what its
    ''' field's type holds: the from/to times a time of day, the diffs any number, the levels and
    ''' sensors a byte, the on/off times and program delay a Short; the header and combo rows take
    ''' what they are given.
    ''' </summary>
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Select Case row_num
            Case 6, 7, 16, 17, 24, 25, 31, 32, 38, 39
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Nothing, Nothing, True)
            Case 9, 19
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Single.MinValue, Single.MaxValue)
            Case 4, 5, 10, 11, 14, 15, 22, 23, 29, 30, 36, 37
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, 0, Byte.MaxValue)
            Case 2, 3, 12, 13, 20, 21, 27, 28, 34, 35
                CheckTypedCell(dg_table, help_array, Language("PP_Message5"), row_num, col_num, Short.MinValue, Short.MaxValue)
            Case Else
                help_array(row_num, col_num) = dg_table(row_num, col_num)
        End Select
    End Sub

End Class
