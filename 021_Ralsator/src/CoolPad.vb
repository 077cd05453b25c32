' Moves a fixed array of 21 cool pad records between the device buffer and a seven-column grid.
' CopyData packs or unpacks the records in conv_buf. ConvertDataFromStructureToDataTable fills the
' grid from the records and snapshots it into help_array. ValueValidation checks each edited cell
' and falls back to that snapshot, and UpdateStruct writes the grid back. No grid row ever writes
' record 0, so it keeps whatever CopyData last read and goes back out with that value.
Imports DalnoMex
Imports SolnoLio

''' <summary>
''' Cool pad program, sent with command 36 (the Platinum Pro number; nothing in the 2.23 code
''' names one): records of day, start and end time, temperature difference, humidity limit and
''' on/off seconds, as CoolPad_Struct lays them out. Record 0 is not shown: grid row 0 is record 1.
''' </summary>
Public Class CoolPad
    Inherits cTable

    ''' <summary>
    ''' Index 0 is included in the array, which is why SetRowsAndColsNum gives the grid ARRAY_SIZE -
    ''' 1 rows.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 21
    Private Cool_Pad(ARRAY_SIZE - 1) As CoolPad_Struct

    Public Sub New()
        m_intTableCommandID = 36
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub

    ''' <summary>
    ''' One record after the other, in the struct's order, as many as the table's size holds.
    ''' </summary>
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        ' converters_count is the 1-based position in conv_buf, and the converter calls move it
        ' past each field they handle; the loop condition depends on that.
        Dim converters_count As Integer = 1
        Dim j As Integer = 0

        ' A record is converted only while all of it fits in the table data. With a 14-byte record
        ' and 294 bytes, j = 20 starts at 281 and ends at 294, so 21 records are handled; with 280
        ' bytes, j = 20 would start at 281 and the loop stops after 20.
        Do While converters_count + Len(Cool_Pad(0)) - 1 <= m_intTotalTableDataSize And j < ARRAY_SIZE
            ElementConverterA(conv_buf, Cool_Pad(j).Day, data_direction, converters_count)
            ElementConverterA(conv_buf, Cool_Pad(j).start, data_direction, converters_count)
            ElementConverterA(conv_buf, Cool_Pad(j).P_End, data_direction, converters_count)
            ElementConverterA(conv_buf, Cool_Pad(j).To_Hum, data_direction, converters_count)
            ElementConverterA(conv_buf, Cool_Pad(j).P_On, data_direction, converters_count)
            ElementConverterA(conv_buf, Cool_Pad(j).Off, data_direction, converters_count)
            ' From_Temp is last in the buffer even though the grid shows it in column 3. The
            ' buffer order follows the struct, not the grid.
            ElementConverterA(conv_buf, Cool_Pad(j).From_Temp, data_direction, converters_count)
            j += 1
        Loop
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Day")
        dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_StartTime")
        dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_EndTime")
        dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_TunnelDiff")
        dg_display.TheDataGrid.Columns(4).HeaderText = Language("PP_ToHumidity")
        dg_display.TheDataGrid.Columns(5).HeaderText = Language("PP_OnSec")
        dg_display.TheDataGrid.Columns(6).HeaderText = Language("PP_OffSec")
        ' Every column first gets the integer format. The time and one-decimal formats below
        ' overwrite it, so they must stay after this loop.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
            dg_display.ColumnFormat(i) = "{0:0}"
        Next
        dg_display.ColumnFormat(1) = "{0:00:00}"
        dg_display.ColumnFormat(2) = "{0:00:00}"
        dg_display.ColumnFormat(3) = "{0:0.0}"

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 7
        m_intTableTotalRows = ARRAY_SIZE - 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            dg_table.AddData(Cool_Pad(i + 1).Day, i, 0)
            dg_table.AddData(FromNumToTime(Cool_Pad(i + 1).start), i, 1)
            dg_table.AddData(FromNumToTime(Cool_Pad(i + 1).P_End), i, 2)
            dg_table.AddData(DiffToView(Cool_Pad(i + 1).From_Temp), i, 3)
            dg_table.AddData(Cool_Pad(i + 1).To_Hum, i, 4)
            dg_table.AddData(Cool_Pad(i + 1).P_On, i, 5)
            dg_table.AddData(Cool_Pad(i + 1).Off, i, 6)
        Next

        ' ValueValidation restores a rejected cell from this snapshot, so it must be taken after
        ' all AddData calls.
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer
        For i = 0 To m_intTableTotalRows - 1
            Cool_Pad(i + 1).Day = dg_table(i, 0)
            ' Each cell goes back through the inverse of its display conversion: FromTimeToNum for
            ' columns 1 and 2, and DiffToTransmit for column 3.
            Cool_Pad(i + 1).start = FromTimeToNum(dg_table(i, 1))
            Cool_Pad(i + 1).P_End = FromTimeToNum(dg_table(i, 2))
            Cool_Pad(i + 1).From_Temp = DiffToTransmit(dg_table(i, 3))
            Cool_Pad(i + 1).To_Hum = dg_table(i, 4)
            Cool_Pad(i + 1).P_On = dg_table(i, 5)
            Cool_Pad(i + 1).Off = dg_table(i, 6)
        Next
    End Sub

    ''' <summary>
    ''' Times are HH:MM; the difference is 0 to 25 in the user's unit, the humidity 0 to 100 and
    ''' day and seconds 0 to 999.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min As Object = 0
        Dim max As Object = 999
        Dim objData As Object = dg_table(row_num, col_num)

        ' An empty cell raises no message; it simply reverts to the last accepted value.
        If objData.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Time columns only need a valid time of day and never reach the range check below.
        If col_num = 1 Or col_num = 2 Then
            If IsTimeOfDay(objData) Then
                help_array(row_num, col_num) = objData
            Else
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            End If
            Exit Sub
        End If
        ' Or evaluates both tests. Failing either one reverts the cell without a message.
        If CheckMinus(objData) = False Or IsNumeric(objData) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' min and max start at 0 and 999, and only columns 3 and 4 replace them. Column 3's limits
        ' pass through DiffToView, so they are in the unit the grid shows.
        Select Case col_num
            Case 3
                min = DiffToView(0)
                max = DiffToView(25)
            Case 4
                max = 100
        End Select

        ' An accepted value becomes the new help_array entry, so any later rejection in this cell
        ' falls back to it.
        If CheckMinMaxValue(objData, min, max) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min, max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = objData
        End If
    End Sub

End Class
