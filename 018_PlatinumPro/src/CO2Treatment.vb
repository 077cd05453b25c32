' Holds a 20-entry CO2 treatment schedule and moves it between a byte buffer, an editable 5-column
' grid and back. Each entry has a day, a start CO2 value, a stop CO2 value, a delay and a
' duration. CopyData converts the entries to or from conv_buf. ConvertDataFromStructureToDataTable
' fills the grid and snapshots it with UpdateHelpArray, ValueValidation checks each edited cell
' against that snapshot, and UpdateStruct writes the grid back into the entries. The snapshot in
' help_array is the shared state: rejected edits are restored from it and accepted ones are
' recorded into it, so it must be filled before cells are validated.
Imports DalnoMex

Public Class CO2Treatment
    Inherits SolnoLio.cTable

    ''' <summary>
    ''' Number of schedule entries; the array and the grid loops size from it, and the 20 rows set
    ''' in SetRowsAndColsNum have to agree with it.
    ''' </summary>
    Private Const ARRAY_SIZE As Short = 20

    Private m_structCO2Treatment(ARRAY_SIZE - 1) As CO2Treatment_Struct
    Structure CO2Treatment_Struct
        Dim Day As Short
        Dim StartCo2 As Short
        Dim StopCo2 As Short
        Dim Delay As Short
        Dim Duration As Short
    End Structure

    ''' <summary>
    ''' Grid column indexes, in the same order as the fields of CO2Treatment_Struct and the column
    ''' numbers tested in ValueValidation.
    ''' </summary>
    Const DAY_COL As Byte = 0
    Const START_VALUE_COL As Byte = 1
    Const STOP_VALUE_COL As Byte = 2
    Const DELAY_COL As Byte = 3
    Const DURATION_COL As Byte = 4

    Sub New()
        ' Settings read by the base cTable: command ID, table name, header visibility and the send
        ' option.
        m_intTableCommandID = 146
        _ShowColumnsHeader = True
        m_strTableName = "Menu_1_10P"
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer
        ' The converter's count argument starts at one more than the byte length of a single
        ' entry.
        Dim num_of_bytes As Integer = Len(m_structCO2Treatment(0)) + 1

        ' The same call sequence runs for both directions, so reading and writing pair each field
        ' of each entry with the same place in conv_buf; the bound 19 covers all ARRAY_SIZE
        ' entries.
        For i = 0 To 19
            Utilities.ElementConverter(conv_buf, m_structCO2Treatment(i).Day, data_direction, num_of_bytes, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structCO2Treatment(i).StartCo2, data_direction, num_of_bytes, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structCO2Treatment(i).StopCo2, data_direction, num_of_bytes, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structCO2Treatment(i).Delay, data_direction, num_of_bytes, IsBigEndian)
            Utilities.ElementConverter(conv_buf, m_structCO2Treatment(i).Duration, data_direction, num_of_bytes, IsBigEndian)
        Next i
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer

        dg_display.CaptionText = m_strTableCaption

        ' Relies on SetRowsAndColsNum having set five columns; every column is centered.
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next i

        dg_display.TheDataGrid.Columns(DAY_COL).HeaderText = Language("PP_Day").ToString
        dg_display.TheDataGrid.Columns(START_VALUE_COL).HeaderText = Language("StartValue").ToString
        dg_display.TheDataGrid.Columns(STOP_VALUE_COL).HeaderText = Language("StopValue").ToString
        ' Delay and duration headers get the localized seconds text appended in parentheses.
        dg_display.TheDataGrid.Columns(DELAY_COL).HeaderText = Language("PP_Delay").ToString + " (" + Language("PP_Sec") + ")"
        dg_display.TheDataGrid.Columns(DURATION_COL).HeaderText = Language("Duration").ToString + " (" + Language("PP_Sec") + ")"

        ' All five columns show whole numbers with no decimal places.
        dg_display.ColumnFormat(DAY_COL) = "{0:0}"
        dg_display.ColumnFormat(START_VALUE_COL) = "{0:0}"
        dg_display.ColumnFormat(STOP_VALUE_COL) = "{0:0}"
        dg_display.ColumnFormat(DELAY_COL) = "{0:0}"
        dg_display.ColumnFormat(DURATION_COL) = "{0:0}"
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = 20
        m_intTableTotalColumns = 5
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer

        ' Grid row i is entry i, and each field goes to its column constant.
        For i = 0 To CO2Treatment.ARRAY_SIZE - 1
            dg_table.AddData(Me.m_structCO2Treatment(i).Day, i, CO2Treatment.DAY_COL)
            dg_table.AddData(Me.m_structCO2Treatment(i).StartCo2, i, CO2Treatment.START_VALUE_COL)
            dg_table.AddData(Me.m_structCO2Treatment(i).StopCo2, i, CO2Treatment.STOP_VALUE_COL)
            dg_table.AddData(Me.m_structCO2Treatment(i).Delay, i, CO2Treatment.DELAY_COL)
            dg_table.AddData(Me.m_structCO2Treatment(i).Duration, i, CO2Treatment.DURATION_COL)
        Next i
        ' Snapshot of the freshly loaded grid that ValueValidation falls back to when an edit is
        ' rejected.
        Me.UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Dim i As Integer
        ' Start, stop, delay and duration pass through Single before landing in Short fields, so a
        ' fractional entry is rounded on assignment; Day is assigned directly.
        For i = 0 To CO2Treatment.ARRAY_SIZE - 1
            Me.m_structCO2Treatment(i).Day = dg_table.Value(i, CO2Treatment.DAY_COL)
            Me.m_structCO2Treatment(i).StartCo2 = CType(dg_table.Value(i, CO2Treatment.START_VALUE_COL), Single)
            Me.m_structCO2Treatment(i).StopCo2 = CType(dg_table.Value(i, CO2Treatment.STOP_VALUE_COL), Single)
            Me.m_structCO2Treatment(i).Delay = CType(dg_table.Value(i, CO2Treatment.DELAY_COL), Single)
            Me.m_structCO2Treatment(i).Duration = CType(dg_table.Value(i, CO2Treatment.DURATION_COL), Single)
        Next i

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_val = dg_table.Value(row_num, col_num)
        ' An emptied cell gets its last accepted value back, with no message.
        If new_val.ToString = "" Then
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Text that is not numeric or fails CheckMinus is silently replaced by the last accepted
        ' value.
        If MemoryVersion >= 24 And col_num = 0 Then
            If Not Utilities.CheckMinus(new_val) Or Not IsNumeric(new_val) Then
                dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        Else
            If Not Utilities.CheckMinus(new_val) Or Not IsNumeric(new_val) Then
                dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If
        End If

        Select Case col_num

            Case 0 'Day
                ' Memory version 24 and up allows days down to -7; older versions start at 0.
                If MemoryVersion >= 24 Then
                    min_value = -7
                Else
                    min_value = 0
                End If
                max_value = 999

            Case 1 'Start Co2 value
                min_value = 100
                max_value = 5000

            Case 2 'Co2 stop value
                min_value = 0
                ' Stop must stay at least 100 below this row's current start value; for example, a
                ' start of 1200 allows a stop from 0 to 1100.
                max_value = dg_table.Value(row_num, 1) - 100

            Case 3 'delay
                min_value = 0
                max_value = 9999

            Case 4 'duration
                min_value = 0
                max_value = 9999


        End Select

        ' An out-of-range value shows the allowed bounds and is reverted; an accepted value
        ' becomes the new fallback in help_array.
        If Not Utilities.CheckMinMaxValue(new_val, min_value, max_value) Then
            Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_value, max_value)
            dg_table.Value(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_val
        End If

    End Sub

End Class
