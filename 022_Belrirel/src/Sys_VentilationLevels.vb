' Edits the ventilation-level table for version 1, mapping a ten-field structure between conv_buf
' and a nine-row, two-column grid of labels and values. Data comes in through CopyData and is
' shown by ConvertDataFromStructureToDataTable, which also snapshots the grid into help_array.
' Each edited cell is checked by ValueValidation, which reverts bad input to the snapshot and
' keeps the first natural level no higher than the last. UpdateStruct writes the grid back into
' the structure, and read-only properties expose four of the fields to other code.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex.Utilities

Public Class Sys_VentilationLevels
    Inherits cTable

    ''' <summary>
    ''' Holds values in stored form; the two exit-tunnel differences are converted with DiffToView
    ''' for the grid and DiffToTransmit back.
    ''' </summary>
    Friend SysVentLevels As Sys_VentLevels_Struct

    Public Sub New()

        m_intTableCommandID = 104
        _ShowColumnsHeader = False
        m_strTableName = "PP_Set_Points13"
    End Sub

    Public ReadOnly Property FirstNaturalLevel As Byte
        Get
            FirstNaturalLevel = SysVentLevels.First_Natural_Level
        End Get
    End Property

    Public ReadOnly Property LastNaturalLevel As Byte
        Get
            LastNaturalLevel = SysVentLevels.Last_Natural_Level
        End Get
    End Property

    Public ReadOnly Property FirstTunnelLevel As Byte
        Get
            FirstTunnelLevel = SysVentLevels.First_Tunnel_Level
        End Get
    End Property

    Public ReadOnly Property CycleTimeSec As Short
        Get
            CycleTimeSec = SysVentLevels.Cycle_Time_Sec
        End Get
    End Property

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    ''' <summary>
    ''' The buffer order differs from the grid order: Cycle_Time_Sec follows Dummy here but is grid
    ''' row 7, and the two difference fields come last here but are rows 5 and 6. Dummy is carried
    ''' through the buffer without ever being shown in the grid.
    ''' </summary>
    Private Sub CopyDataVer1(data_direction As DalnoMex.DataDirection)
        Dim size As Int32 = 1

        ElementConverter(conv_buf, SysVentLevels.Max_levels, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.First_Natural_Level, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.Last_Natural_Level, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.First_Tunnel_Level, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.Max_Fan_To_Tunnel, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.Dummy, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.Cycle_Time_Sec, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.Tunnel_Exit_Delay, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.Diff_To_Exit_Tunnel, data_direction, size, IsBigEndian)
        ElementConverter(conv_buf, SysVentLevels.T_Out_To_Exit_Tunnel, data_direction, size, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        If Table_Version = 1 Then
            PrepareGridForDisplay = DisplayDataGridVer1(dg_display)
        Else

        End If

    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim i As Int32


        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        'Set Format
        For i = 0 To 4
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next
        ' Rows 5 and 6 are the difference values, which are shown with one decimal; every other
        ' value row is shown as a whole number.
        dg_display.CellFormat(5, 1) = "{0:0.0}"
        dg_display.CellFormat(6, 1) = "{0:0.0}"
        dg_display.CellFormat(7, 1) = "{0:0}"
        dg_display.CellFormat(8, 1) = "{0:0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()

        If Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 9
        Else

        End If

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        Else

        End If

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim i As Int32

        'First colum
        With dg_table
            For i = 1 To m_intTableTotalRows
                ' With i from 1 to 9, i + 47 is evaluated before the concatenation, giving keys
                ' PPE_Set_Point48 through PPE_Set_Point56 for rows 0 to 8.
                .Data(i - 1, 0) = Language("PPE_Set_Point" & i + 47)
            Next

            .Data(0, 1) = SysVentLevels.Max_levels
            .Data(1, 1) = SysVentLevels.First_Natural_Level
            .Data(2, 1) = SysVentLevels.Last_Natural_Level
            .Data(3, 1) = SysVentLevels.First_Tunnel_Level
            .Data(4, 1) = SysVentLevels.Max_Fan_To_Tunnel
            .Data(5, 1) = DiffToView(SysVentLevels.Diff_To_Exit_Tunnel)
            .Data(6, 1) = DiffToView(SysVentLevels.T_Out_To_Exit_Tunnel)
            .Data(7, 1) = SysVentLevels.Cycle_Time_Sec
            .Data(8, 1) = SysVentLevels.Tunnel_Exit_Delay
        End With

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        With dg_table
            SysVentLevels.Max_levels = .Data(0, 1)
            SysVentLevels.First_Natural_Level = .Data(1, 1)
            SysVentLevels.Last_Natural_Level = .Data(2, 1)
            SysVentLevels.First_Tunnel_Level = .Data(3, 1)
            SysVentLevels.Max_Fan_To_Tunnel = .Data(4, 1)
            ' Rows 5 and 6 hold display values, so they must pass through DiffToTransmit,
            ' mirroring the DiffToView calls in UpdateDataGridVer1.
            SysVentLevels.Diff_To_Exit_Tunnel = DiffToTransmit(.Data(5, 1))
            SysVentLevels.T_Out_To_Exit_Tunnel = DiffToTransmit(.Data(6, 1))
            SysVentLevels.Cycle_Time_Sec = .Data(7, 1)
            SysVentLevels.Tunnel_Exit_Delay = .Data(8, 1)
        End With

    End Sub

    Public Overrides Sub ValueValidation(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)
        If Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(row_num As Int32, col_num As Int32, ByRef dg_table As DalnoMex.datagridTable)
        Dim minumum As Object = 0
        Dim maximum As Object = 0
        Dim wanted_value As Object

        wanted_value = dg_table.Data(row_num, col_num)

        ' Empty input restores the cell from help_array without showing a message.
        If (wanted_value.ToString = "") Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If (Not CheckMinus(wanted_value) Or Not IsNumeric(wanted_value)) Then
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Fixed limits are: row 0 from 1 to 30, rows 1 and 3 from 0 to 30, row 4 from 0 to 20, row
        ' 7 from 0 to 999, and row 8 from 1 to 300.
        Select Case row_num
            Case 0
                minumum = 1
                maximum = 30
            Case 3 'First tunnel level
                maximum = 30
                minumum = 0
            Case 1
                maximum = 30
                minumum = 0
                ' Accepting a first natural level above the current last natural level pushes row
                ' 2 up to match, in both the grid and help_array. For example, if row 2 is 4 and 7
                ' is entered in row 1, row 2 becomes 7.
                If (CheckMinMaxValue(wanted_value, minumum, maximum)) Then
                    If (Val(wanted_value) > Val(dg_table.Data(row_num + 1, col_num))) Then
                        dg_table.Data(row_num + 1, col_num) = wanted_value
                        help_array(row_num + 1, col_num) = wanted_value
                    End If
                    help_array(row_num, col_num) = wanted_value
                Else
                    ShowMinMaxMsg(Language("PPE_Message3"), minumum, maximum)
                    dg_table.Data(row_num, col_num) = help_array(row_num, col_num)
                End If
                ' Leaves before the shared range check below, which would otherwise test and store
                ' the same value a second time.
                Exit Sub
            Case 2
                maximum = 30
                ' The lower limit of the last natural level is the current first natural level. If
                ' row 1 holds 7, entering 6 here is rejected and reverted.
                minumum = dg_table.Data(row_num - 1, col_num)
            Case 4 'Max Fan Level
                maximum = 20

                minumum = 0
            Case 5
                ' The difference limits go through DiffToView so that they compare against the
                ' cell in the same display form as the grid values.
                minumum = DiffToView(0.5)
                maximum = DiffToView(20)
            Case 6
                minumum = DiffToView(-50.0)
                maximum = DiffToView(50.0)
            Case 7
                maximum = 999
                minumum = 0
            Case 8
                maximum = 300
                minumum = 1
        End Select
        If (Not CheckMinMaxValue(wanted_value, minumum, maximum)) Then
            ShowMinMaxMsg(Language("PPE_Message3"), minumum, maximum)
            dg_table.Data(row_num, col_num) = help_array(row_num, col_num)


        Else
            ' Only an accepted value becomes the new fallback for later rejected edits in this
            ' cell.
            help_array(row_num, col_num) = wanted_value
        End If
    End Sub

End Class
