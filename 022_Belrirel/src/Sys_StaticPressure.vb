' Edits pressure and tunnel settings held in the pressure structure through a ten-row, two-column
' grid. CopyData moves eleven fields between conv_buf and the structure in a fixed order.
' ConvertDataFromStructureToDataTable puts ten of them into the grid in a different row order and
' seeds help_array, and UpdateStruct reads them back, taking the two Yes/No rows from the display
' combos and the rest from the table. ValueValidation checks each edited cell against a per-row
' range and restores the last accepted value from help_array when a check fails. Every step acts
' only when Table_Version is 1.
Option Explicit On

Imports SolnoLio
Imports DalnoMex.Utilities

Public Class Sys_StaticPressure
    Inherits cTable

    Dim pressure As Sys_StaticPressure_Struct

    Public Sub New()
        m_intTableCommandID = 105
        _ShowColumnsHeader = False
    End Sub

    ''' <summary>
    ''' Gives other code the Tunnel_Press flag as currently held in the structure, without going
    ''' through the grid.
    ''' </summary>
    Public ReadOnly Property TunnelPress() As Byte
        Get
            Return (pressure.Tunnel_Press)
        End Get
    End Property

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 1

        ' Every field is handed the shared index i starting at 1, so this call order, not the grid
        ' row order, sets the buffer layout. P_Dummy is transferred but never shown or set by
        ' UpdateStructVer1, so it keeps whatever value was last copied in.
        ElementConverter(conv_buf, pressure.Wind_Gust, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Tunnel_Press, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Transition_Tunnel, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Emergency_Open, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Min_Level_Low_Press, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Tunnel_Low_Press, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Press_Produce_Time, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.P_Dummy, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Press_Emergency_Delay, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Pressure_Low_Temp, data_direction, i, IsBigEndian)
        ElementConverter(conv_buf, pressure.Pressure_High_Temp, data_direction, i, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If (Table_Version = 1) Then
            Return (DisplayDataGridVer1(dg_display))
        Else
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Only rows 1 and 2 (Tunnel_Press, Transition_Tunnel) are combos; their stored value
        ' selects the suffix of the PPE_Combo_Yes_No key shown in UpdateDataGridVer1.
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(1, 1) = Language.Item("PPE_Combo_Yes_No0")
        dg_display.ComboCellList(1, 1) = Language.Item("PPE_Combo_Yes_No1")
        dg_display.ComboCellList(2, 1) = Language.Item("PPE_Combo_Yes_No0")
        dg_display.ComboCellList(2, 1) = Language.Item("PPE_Combo_Yes_No1")
        ' Row 0 and rows 5 onward show whole numbers, while the temperature rows 3 and 4 show one
        ' decimal place.
        dg_display.CellFormat(0, 1) = "{0:0}"
        dg_display.CellFormat(3, 1) = "{0:0.0}"
        dg_display.CellFormat(4, 1) = "{0:0.0}"
        For i As Integer = 5 To m_intTableTotalRows - 1
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next i

        Return (True)
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If (Table_Version = 1) Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 10
        End If
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If (Table_Version = 1) Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        Dim row As Integer

        For row = 1 To m_intTableTotalRows
            ' Labels use keys PPE_Set_Point24 to PPE_Set_Point33.
            dg_table(row - 1, 0) = Language.Item("PPE_Set_Point" & CStr(row + 23))
        Next
        dg_table(0, 1) = pressure.Wind_Gust
        dg_table(1, 1) = Language.Item("PPE_Combo_Yes_No" & CStr(pressure.Tunnel_Press))
        dg_table(2, 1) = Language.Item("PPE_Combo_Yes_No" & CStr(pressure.Transition_Tunnel))
        ' Temperatures pass through TempToView here and TempToTransmit in UpdateStructVer1, so the
        ' grid holds the viewed form rather than the stored one.
        dg_table(3, 1) = TempToView(pressure.Pressure_Low_Temp, False)
        dg_table(4, 1) = TempToView(pressure.Pressure_High_Temp, False)
        dg_table(5, 1) = pressure.Press_Emergency_Delay
        dg_table(6, 1) = pressure.Emergency_Open
        dg_table(7, 1) = pressure.Min_Level_Low_Press
        dg_table(8, 1) = pressure.Tunnel_Low_Press
        dg_table(9, 1) = pressure.Press_Produce_Time

        ' Seeds help_array with the freshly loaded values, so ValueValidation has a fallback for
        ' every cell.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Table_Version = 1) Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, dg_display As DalnoMex.datagridDisplay)
        ' Each CByte or CShort conversion throws if the cell holds text or a value outside the
        ' target type, such as 300 into CByte. The ranges in ValueValidationVer1 keep edited cells
        ' inside these types.
        pressure.Wind_Gust = CByte(dg_table(0, 1))
        ' The two flags are read from dg_display, not from the label text that UpdateDataGridVer1
        ' wrote into dg_table.
        pressure.Tunnel_Press = CByte(dg_display(1, 1))
        pressure.Transition_Tunnel = CByte(dg_display(2, 1))
        pressure.Pressure_Low_Temp = TempToTransmit(CSng(dg_table(3, 1)))
        pressure.Pressure_High_Temp = TempToTransmit(CSng(dg_table(4, 1)))
        pressure.Press_Emergency_Delay = CShort(dg_table(5, 1))
        pressure.Emergency_Open = CByte(dg_table(6, 1))
        pressure.Min_Level_Low_Press = CByte(dg_table(7, 1))
        pressure.Tunnel_Low_Press = CByte(dg_table(8, 1))
        pressure.Press_Produce_Time = CByte(dg_table(9, 1))
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If (Table_Version = 1) Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim Min_Value, Max_Value As Object
        Dim current_value As Object
        Min_Value = 0
        Max_Value = 0
        current_value = dg_table(row_num, col_num)
        Select Case row_num
            Case 1, 2 'Tunnel Press, Transition Tunnel
                Return
        End Select
        ' An emptied cell reverts to the last accepted value instead of being range-checked.
        If (current_value.ToString() = "") Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        If CheckMinus(current_value) = False Or IsNumeric(current_value) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        Select Case row_num
            Case 0 'Wind Gust
                Min_Value = 0
                Max_Value = 60
            Case 3, 4 'Press Low Temp, Press High Temp
                ' Temperature bounds go through TempToView, so they are compared in the same form
                ' the grid shows.
                Min_Value = TempToView(-20.0F, False)
                Max_Value = TempToView(50.0F, False)
            Case 5 'Press Emergency Delay
                Min_Value = 10
                Max_Value = 600
            Case 6 'Emergency Open
                Min_Value = 0
                Max_Value = 100
            Case 7, 8 'Min Level Low Press, Tunnel Low Press
                Min_Value = 0
                Max_Value = 30
            Case 9 'Press Produce Time
                Min_Value = 6
                Max_Value = 20
        End Select

        ' For example, a Press Emergency Delay of 700 in row 5 fails the 10 to 600 check, shows
        ' PPE_Message3 with those bounds and reverts. A value of 300 passes and becomes the new
        ' fallback in help_array.
        If CheckMinMaxValue(current_value, Min_Value, Max_Value) = False Then
            ShowMinMaxMsg(Language.Item("PPE_Message3"), Min_Value, Max_Value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = current_value
        End If
    End Sub

End Class
