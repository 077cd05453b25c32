' Keeps three extra-system entries, each with two times, a temperature range, two on/off values
' and a sensor byte, and moves them between a byte buffer, a grid table and the display grid.
' CopyData packs or unpacks the entries in conv_buf. ConvertDataFromStructureToDataTable fills
' grid rows from the entries, and UpdateStruct writes edited rows back. PrepareGridForDisplay sets
' headers and formats. Each public entry point acts only when Table_Version is 1.
Imports DalnoMex
Imports SolnoLio

Partial Public Class ControlExtraSystems
    Inherits cAC2000Table

    Public Structure EXTRA_SYS
        Dim time() As Short
        Dim from_temp As Single
        Dim until_temp As Single
        Dim on_off() As Short
        Dim sensor As Byte

        ''' <summary>
        ''' The time and on_off arrays stay Nothing until this runs, so every entry needs it before
        ''' its array elements are read or written, as New does for all three.
        ''' </summary>
        Public Sub initialize()
            ReDim time(1)
            ReDim on_off(1)
        End Sub
    End Structure

    ''' <summary>
    ''' The upper bound 2 gives three entries, indices 0 to 2, matching the three rows set in
    ''' SetRowsAndColsNum.
    ''' </summary>
    Private m_structExtra_sys(2) As EXTRA_SYS

    Public Sub New()
        m_intTableCommandID = Tablesi.Control_ExtraSystems
        For i As Integer = 0 To m_structExtra_sys.Length - 1
            m_structExtra_sys(i).initialize()
        Next
        m_strTableName = "Extra Systems"
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The order of the calls below fixes the buffer layout of each entry, and the same
        ' sequence serves both directions.
        Dim start_pos As Integer = 1
        For i As Integer = 0 To m_structExtra_sys.Length - 1
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).time(0), data_direction, start_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).time(1), data_direction, start_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).from_temp, data_direction, start_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).until_temp, data_direction, start_pos, IsBigEndian)
            ' on_off(1) is handled before on_off(0). The grid follows the same swap, with column 5
            ' holding on_off(1) and column 6 holding on_off(0).
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).on_off(1), data_direction, start_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).on_off(0), data_direction, start_pos, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structExtra_sys(i).sensor, data_direction, start_pos, IsBigEndian)
        Next
    End Sub

    ''' <summary>
    ''' For any other version this falls through and returns the default False.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.TheDataGrid.Columns(0).HeaderText = "###"
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter

        For i As Integer = 1 To m_intTableTotalColumns - 1
            ' Column i takes language key i - 1, so column 1 reads "Ac2_Extra_sys_Col0" and column
            ' 7 reads "Ac2_Extra_sys_Col6".
            dg_display.TheDataGrid.Columns(i).HeaderText = Language("Ac2_Extra_sys_Col" & (i - 1)).ToString
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Columns 1 and 2 are times, 3 and 4 are temperatures with one decimal, and 5 to 7 are
        ' whole numbers.
        dg_display.ColumnFormat(1) = "{00:00}"
        dg_display.ColumnFormat(2) = "{00:00}"
        dg_display.ColumnFormat(3) = "{0:0.0}"
        dg_display.ColumnFormat(4) = "{0:0.0}"
        dg_display.ColumnFormat(5) = "{0:0}"
        dg_display.ColumnFormat(6) = "{0:0}"
        dg_display.ColumnFormat(7) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' Eight columns are the row number plus the seven stored values per entry.
        m_intTableTotalColumns = 8
        m_intTableTotalRows = 3
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Column 0 shows a 1-based row number and is never read back.
            dg_table(i, 0) = i + 1
            dg_table(i, 1) = Utilities.FromNumToTime(m_structExtra_sys(i).time(0))
            dg_table(i, 2) = Utilities.FromNumToTime(m_structExtra_sys(i).time(1))
            ' Temperatures go out through TempToView and come back through TempToTransmit, so the
            ' two conversions must stay paired.
            dg_table(i, 3) = TempToView(m_structExtra_sys(i).from_temp, False)
            dg_table(i, 4) = TempToView(m_structExtra_sys(i).until_temp, False)
            dg_table(i, 5) = m_structExtra_sys(i).on_off(1)
            dg_table(i, 6) = m_structExtra_sys(i).on_off(0)
            dg_table(i, 7) = m_structExtra_sys(i).sensor
        Next
        ' Runs only after every row has been filled.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        For i As Integer = 0 To m_intTableTotalRows - 1
            m_structExtra_sys(i).time(0) = Utilities.FromTimeToNum(CStr(dg_table(i, 1)))
            m_structExtra_sys(i).time(1) = Utilities.FromTimeToNum(CStr(dg_table(i, 2)))
            m_structExtra_sys(i).from_temp = TempToTransmit(CSng(dg_table(i, 3)))
            m_structExtra_sys(i).until_temp = TempToTransmit(CSng(dg_table(i, 4)))
            ' Val yields 0 for non-numeric text, but CShort or CByte throw OverflowException when
            ' out of range, for example a sensor value of 300.
            m_structExtra_sys(i).on_off(1) = CShort(Val(dg_table(i, 5)))
            m_structExtra_sys(i).on_off(0) = CShort(Val(dg_table(i, 6)))
            m_structExtra_sys(i).sensor = CByte(Val(dg_table(i, 7)))
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
End Class
