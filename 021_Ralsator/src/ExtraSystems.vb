' Moves the settings of four extra systems between the device buffer and a grid. The grid's column
' 0 holds row labels, and columns 1 to 4 each hold one system. CopyData converts the four records
' in a fixed field order. ConvertDataFromStructureToDataTable turns them into display units and
' snapshots the grid into help_array. ValueValidation checks edits by row against that snapshot,
' and UpdateStruct converts the grid back. The buffer order (times, humidity, seconds,
' temperatures) differs from the grid row order, so each mapping must be kept in step with the
' struct on its own.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' The four extra systems, sent with command 40 (the Platinum Pro number; nothing in the 2.23 code
''' names one): for each, start and end time, temperature and humidity range and on/off seconds,
''' as ExtraSystems_Struct lays them out. Each system is a grid column, each field a row.
''' </summary>
Public Class ExtraSystems
    Inherits cTable

    Private Const TOTAL_EXT_SYS As Short = 4
    Private extra_systems(TOTAL_EXT_SYS - 1) As ExtraSystems_Struct

    Public Sub New()
        m_intTableCommandID = 40
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim converters_count As Integer = 1
        Dim i As Integer

        ' Unlike CoolPad, all four records are always converted, whatever m_intTotalTableDataSize
        ' holds.
        For i = 0 To TOTAL_EXT_SYS - 1
            ElementConverterA(conv_buf, extra_systems(i).Start_Time, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).End_time, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).From_Hum, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).To_Hum, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).On_Sec, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).Off_Sec, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).From_Temp, data_direction, converters_count)
            ElementConverterA(conv_buf, extra_systems(i).To_Temp, data_direction, converters_count)
        Next
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_EXTRA_SYSTEM_system")
        ' Column 0 carries the labels and is read-only. The loop heads columns 1 to 4 with the
        ' system number.
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            If i > 0 Then dg_display.TheDataGrid.Columns(i).HeaderText = i.ToString
        Next
        ' Formats are set per row because each row is one field. Rows 0 and 1 are times, rows 2
        ' and 3 are temperatures with one decimal, and rows 4 to 7 are whole numbers.
        dg_display.RowFormat(0) = "{0:00:00}"
        dg_display.RowFormat(1) = "{0:00:00}"
        dg_display.RowFormat(2) = "{0:0.0}"
        dg_display.RowFormat(3) = "{0:0.0}"
        For i = 4 To m_intTableTotalRows - 1
            dg_display.RowFormat(i) = "{0:0}"
        Next

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        ' One label column plus one column per system gives 5.
        m_intTableTotalColumns = TOTAL_EXT_SYS + 1
        m_intTableTotalRows = 8
    End Sub

    ''' <summary>
    ''' Rows: start, end, from and to temperature (0 stays 0), from and to humidity, on and off
    ''' seconds. Row labels are PP_EXTRA_SYSTEM1 to 8.
    ''' </summary>
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Language("PP_EXTRA_SYSTEM" & (i + 1)), i, 0)
        Next
        For i = 0 To TOTAL_EXT_SYS - 1
            dg_table.AddData(FromNumToTime(extra_systems(i).Start_Time), 0, i + 1)
            dg_table.AddData(FromNumToTime(extra_systems(i).End_time), 1, i + 1)
            ' IIf evaluates both branches, so TempToView runs even for a stored 0; its result is
            ' just discarded.
            dg_table.AddData(IIf(extra_systems(i).From_Temp = 0, 0.0, TempToView(extra_systems(i).From_Temp, False)), 2, i + 1)
            dg_table.AddData(IIf(extra_systems(i).To_Temp = 0, 0.0, TempToView(extra_systems(i).To_Temp, False)), 3, i + 1)
            dg_table.AddData(extra_systems(i).From_Hum, 4, i + 1)
            dg_table.AddData(extra_systems(i).To_Hum, 5, i + 1)
            dg_table.AddData(extra_systems(i).On_Sec, 6, i + 1)
            dg_table.AddData(extra_systems(i).Off_Sec, 7, i + 1)
        Next

        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        For i = 0 To TOTAL_EXT_SYS - 1
            ' Here every temperature goes through TempToTransmit, including a shown 0.0. The zero
            ' shortcut exists only on the way to the grid.
            extra_systems(i).Start_Time = FromTimeToNum(dg_table(0, i + 1))
            extra_systems(i).End_time = FromTimeToNum(dg_table(1, i + 1))
            extra_systems(i).From_Temp = TempToTransmit(dg_table(2, i + 1))
            extra_systems(i).To_Temp = TempToTransmit(dg_table(3, i + 1))
            extra_systems(i).From_Hum = dg_table(4, i + 1)
            extra_systems(i).To_Hum = dg_table(5, i + 1)
            extra_systems(i).On_Sec = dg_table(6, i + 1)
            extra_systems(i).Off_Sec = dg_table(7, i + 1)
        Next
    End Sub

    ''' <summary>
    ''' Times are HH:MM; temperatures -20 to 50 degrees in the user's unit, humidity 0 to 100 and
    ''' seconds 0 to 999.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 999
        Dim objData As Object = dg_table(row_num, col_num)

        ' Empty input is not reported; the cell just reverts to help_array.
        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Rows 0 and 1 are the start and end times. They only need to be a valid time of day and
        ' never reach the range check.
        If row_num <= 1 Then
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

        ' Limits start at 0 to 999, which rows 6 and 7 keep. For rows 2 and 3, both ends go
        ' through TempToView, so the range is in the unit the grid shows. Rows 4 and 5 only lower
        ' the maximum to 100.
        Select Case row_num
            Case 2, 3
                min = TempToView(-20.0F, False)
                max = TempToView(50.0F, False)
            Case 4, 5
                max = 100
        End Select

        ' Acceptance updates help_array, so the next rejected edit in this cell restores this
        ' value.
        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If
    End Sub

End Class
