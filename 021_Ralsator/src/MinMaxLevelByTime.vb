' Keeps up to 11 records of minimum level, maximum level and start time and moves them between the
' controller buffer and the grid. CopyData fills or empties the records from conv_buf.
' ConvertDataFromStructureToDataTable shows records 1 to 10 and keeps the shown values in
' help_array, and ValueValidation checks each edit against them. UpdateStruct writes the grid
' back. MinMaxLevel forwards to this table when the control mode is CM_ByTime.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Minimum and maximum ventilation levels by time of day, sent with command 32: records of
''' minimum and maximum level and the time they start from, as MinMaxLevelByTime_Struct lays them
''' out. Record 0 is not shown: grid row 0 is record 1. Only table version 1 is handled.
''' </summary>
Public Class MinMaxLevelByTime
    Inherits cTable

    Const ARRAY_SIZE As Short = 11
    ''' <summary>
    ''' ARRAY_SIZE - 1 as the upper bound gives indexes 0 to 10, which is 11 records, while the grid
    ''' has ARRAY_SIZE - 1 = 10 rows for records 1 to 10.
    ''' </summary>
    Dim Min_Max_Level(ARRAY_SIZE - 1) As MinMaxLevelByTime_Struct

    Sub New()
        m_intTableCommandID = 32
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)
        End Select
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Dim converters_count As Integer = 1
        Dim j As Integer = 0

        ' j < ARRAY_SIZE stops after record 10. A record is copied only while its
        ' Len(Min_Max_Level(0)) bytes from converters_count end within m_intTotalTableDataSize.
        ' The buffer order is min, max, From, which differs from the grid order.
        Do While converters_count + Len(Min_Max_Level(0)) - 1 <= m_intTotalTableDataSize And j < ARRAY_SIZE
            ElementConverterA(conv_buf, Min_Max_Level(j).min, data_direction, converters_count)
            ElementConverterA(conv_buf, Min_Max_Level(j).max, data_direction, converters_count)
            ElementConverterA(conv_buf, Min_Max_Level(j).From, data_direction, converters_count)
            j += 1
        Loop
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Dim i As Integer
                dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_P_From")
                dg_display.TheDataGrid.Columns(1).HeaderText = Language("MinLevel")
                dg_display.TheDataGrid.Columns(2).HeaderText = Language("MaxLevel")
                For i = 0 To m_intTableTotalColumns - 1
                    dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
                Next
                Return True
        End Select
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 3
                m_intTableTotalRows = ARRAY_SIZE - 1
        End Select
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                Dim i As Integer
                For i = 1 To m_intTableTotalRows
                    ' The grid puts the time first: column 0 is From, converted by FromNumToTime,
                    ' then the minimum and the maximum. UpdateStruct reads the same columns back
                    ' with FromTimeToNum.
                    dg_table.AddData(FromNumToTime(Min_Max_Level(i).From), i - 1, 0)
                    dg_table.AddData(Min_Max_Level(i).min, i - 1, 1)
                    dg_table.AddData(Min_Max_Level(i).max, i - 1, 2)
                Next
                UpdateHelpArray(dg_table)
        End Select
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                Dim i As Integer
                For i = 1 To m_intTableTotalRows
                    Min_Max_Level(i).From = FromTimeToNum(CStr(dg_table(i - 1, 0)))
                    Min_Max_Level(i).min = dg_table(i - 1, 1)
                    Min_Max_Level(i).max = dg_table(i - 1, 2)
                Next
        End Select
    End Sub

    ''' <summary>
    ''' The time is HH:MM; each level 1 to 30, and the maximum not below the minimum: a minimum
    ''' raised above the maximum lifts it along.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version <> 1 Then Exit Sub
        Dim min As Object = 1
        Dim max As Object = 30
        Dim objData As Object = dg_table(row_num, col_num)

        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The time column has its own test, IsTimeOfDay, and a failing time is restored without a
        ' message.
        If col_num = 0 Then
            If IsTimeOfDay(objData) Then
                help_array(row_num, col_num) = objData
            Else
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
            Exit Sub
        End If
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The maximum's lower bound is the row's current minimum. With a minimum of 12, entering 8
        ' as the maximum shows the 12 to 30 message and restores the cell.
        If col_num = 2 Then min = dg_table(row_num, 1)

        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PB_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        help_array(row_num, col_num) = objData
        ' A minimum raised past the maximum is written into both the grid and help_array. A
        ' minimum of 20 over a maximum of 15 makes the maximum 20, so the row stays in order.
        If col_num = 1 And Val(dg_table(row_num, 2)) < Val(objData) Then
            dg_table(row_num, 2) = objData
            help_array(row_num, 2) = objData
        End If
    End Sub

End Class
