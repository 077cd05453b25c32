' Maps ventilation-level settings between the controller buffer and a nine-row label/value grid,
' but only when the table version is 2 or higher. Every overridden entry point first checks
' Table_Version and forwards to a Ver2 routine. Below version 2, CopyData,
' ConvertDataFromStructureToDataTable, UpdateStruct and ValueValidation do nothing,
' SetRowsAndColsNum leaves the counts unchanged, and PrepareGridForDisplay returns False. Rows 3
' and 4 hold temperature differences: they pass through DiffToView when displayed and through
' DiffToTransmit when stored. Edits are checked against the snapshot taken by UpdateHelpArray.
Imports Velvono.Tables
Imports SolnoLio
Imports DalnoMex
Public Class Sys_VentilationLevels
    Inherits cTable

    Public m_structSysVentLevels As Sys_VentLevels_Struct


    Sub New()
        m_intTableCommandID = 103
        _ShowColumnsHeader = False
    End Sub
    ''' <summary>
    ''' Read-only views of two struct fields, so other code can use them without touching the
    ''' struct.
    ''' </summary>
    Public ReadOnly Property FirstTunnelLevel As Byte
        Get
            Return m_structSysVentLevels.First_Tunnel_Level
        End Get
    End Property
    Public ReadOnly Property CycleTimeSec As Int16
        Get
            Return m_structSysVentLevels.Cycle_Time_Sec
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

        ' Older versions leave conv_buf and the struct untouched.
        If MyBase.Table_Version >= 2 Then
            CopyDataVer2(data_direction)
        End If

    End Sub
    Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
        ' Fields start at offset 1, and the order of the calls below defines the buffer layout.
        ' Buffer order differs from the grid row order used in UpdateDataGridVer2.
        Dim pos As Integer = 1

        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Max_levels, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.First_Tunnel_Level, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Max_Fan_To_Tunnel, data_direction, pos)
        ' Dummy occupies a buffer slot and is stored in the struct, so it round-trips unchanged,
        ' but it has no grid row.
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Dummy, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.High_Level_Delay, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Low_Level_Delay, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Cycle_Time_Sec, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Tunnel_Exit_Delay, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.Diff_To_Exit_Tunnel, data_direction, pos)
        Utilities.ElementConverterA(conv_buf, m_structSysVentLevels.T_Out_To_Exit_Tunnel, data_direction, pos)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If MyBase.Table_Version >= 2 Then
            Return DisplayDataGridVer2(dg_display)
        Else
            Return False
        End If

    End Function
    Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Only the two temperature-difference rows show one decimal.
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If MyBase.Table_Version >= 2 Then
            m_intTableTotalColumns = 2
            ' Nine rows: the ten buffered fields minus Dummy.
            m_intTableTotalRows = 9
        End If

    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If MyBase.Table_Version >= 2 Then
            UpdateDataGridVer2(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)

        Dim row_index As Integer
        For row_index = 0 To m_intTableTotalRows - 1
            ' Depends on SetRowsAndColsNum having set the row count to 9. Because "+" binds
            ' tighter than "&", the keys run from "PP_Set_Points33" for row 0 to "PP_Set_Points41"
            ' for row 8.
            dg_table.Item(row_index, 0) = Language("PP_Set_Points" & row_index + 33)
        Next
        ' Replaces the generic label for row 4 with its own key.
        dg_table.Item(4, 0) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_From_Tunnel")

        dg_table.Item(0, 1) = m_structSysVentLevels.Max_levels
        dg_table.Item(1, 1) = m_structSysVentLevels.First_Tunnel_Level
        dg_table.Item(2, 1) = m_structSysVentLevels.Max_Fan_To_Tunnel
        ' Struct values for rows 3 and 4 are converted for viewing, and UpdateStructVer2 applies
        ' the inverse DiffToTransmit.
        dg_table.Item(3, 1) = MyBase.DiffToView(m_structSysVentLevels.Diff_To_Exit_Tunnel)

        dg_table.Item(4, 1) = MyBase.DiffToView(m_structSysVentLevels.T_Out_To_Exit_Tunnel)
        dg_table.Item(5, 1) = m_structSysVentLevels.High_Level_Delay
        dg_table.Item(6, 1) = m_structSysVentLevels.Low_Level_Delay
        dg_table.Item(7, 1) = m_structSysVentLevels.Cycle_Time_Sec
        dg_table.Item(8, 1) = m_structSysVentLevels.Tunnel_Exit_Delay

        MyBase.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version >= 2 Then
            UpdateStructVer2(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer2(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

        m_structSysVentLevels.Max_levels = dg_table.Item(0, 1)
        m_structSysVentLevels.First_Tunnel_Level = dg_table.Item(1, 1)
        m_structSysVentLevels.Max_Fan_To_Tunnel = dg_table.Item(2, 1)
        ' Must stay the counterpart of the DiffToView used when filling the grid, or values drift
        ' on every round trip.
        m_structSysVentLevels.Diff_To_Exit_Tunnel = MyBase.DiffToTransmit(dg_table.Item(3, 1))

        m_structSysVentLevels.T_Out_To_Exit_Tunnel = MyBase.DiffToTransmit(dg_table.Item(4, 1))
        m_structSysVentLevels.High_Level_Delay = dg_table.Item(5, 1)
        m_structSysVentLevels.Low_Level_Delay = dg_table.Item(6, 1)
        m_structSysVentLevels.Cycle_Time_Sec = dg_table.Item(7, 1)
        m_structSysVentLevels.Tunnel_Exit_Delay = dg_table.Item(8, 1)

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If MyBase.Table_Version >= 2 Then
            ValueValidationVer2(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer2(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        ' With no matching Case, a row would keep the 0 to 0 range, but rows 0 to 8 all set their
        ' own.
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim text As Object = dg_table.Item(row_num, col_num)

        If text.ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If

        If Utilities.CheckMinus(text) = False Or IsNumeric(text) = False Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return

        End If

        Select Case row_num
            Case 0
                max_val = 30
                min_val = 1
            Case 1
                max_val = 30
                min_val = 0
            Case 2
                max_val = 20
                ' Only version 3 exactly raises the limit to 50. Versions 2 and 4 or higher keep
                ' 20.
                If MyBase.Table_Version = 3 Then
                    max_val = 50
                End If

                min_val = 0
            Case 3
                ' The Fahrenheit limits are the Celsius ones times 1.8: 0.5 becomes 0.9 and 20
                ' becomes 36.
                If temp_unit = TempUnits.Fahrenheit Then
                    max_val = 36
                    min_val = 0.9
                Else
                    max_val = 20
                    min_val = 0.5
                End If
            Case 4
                ' This row alone allows negative values, ±50 in Celsius and ±90 (50 × 1.8) in
                ' Fahrenheit.
                If temp_unit = TempUnits.Fahrenheit Then
                    max_val = 90
                    min_val = -90
                Else
                    max_val = 50
                    min_val = -50

                End If
            ' Rows 5 and 6 share a 10 to 300 range.
            Case 5, 6
                max_val = 300
                min_val = 10
            Case 7
                max_val = 9999
                min_val = 0
            Case 8
                max_val = 300
                min_val = 1
            Case Else
        End Select

        ' An out-of-range value shows the limits and reverts to the snapshot value.
        If Utilities.CheckMinMaxValue(text, min_val, max_val) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), min_val, max_val)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        ' Accepted values become the new baseline for later reverts.
        help_array(row_num, col_num) = text

    End Sub

End Class
