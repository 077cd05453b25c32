' Edits ON and OFF durations for numbered timers. CopyData transfers five elements, each as Off
' then Onn. The grid shows four rows mapped to elements 1 to 4, with the row number in read-only
' column 0, so element 0 is transferred but never shown or edited. ValueValidation accepts 0 to
' 999 in any cell and restores rejected input from help_array.
Imports DalnoMex

Public Class TimerSettings

    Inherits cPlatinumProTable
    Const ARRAY_SIZE As Short = 5
    ''' <summary>
    ''' Upper bound ARRAY_SIZE - 1 gives five elements, indexes 0 to 4.
    ''' </summary>
    Dim timer_set(ARRAY_SIZE - 1) As TimerSettings_Struct
    Dim my_dt As datagridTable

    ''' <summary>
    ''' Off comes before Onn here and in CopyData, the reverse of the grid's column order.
    ''' </summary>
    Structure TimerSettings_Struct
        Dim Off As Short
        Dim Onn As Short
    End Structure

    Public Sub New()
        m_intTableCommandID = 244
        _ShowColumnsHeader = True
        enable_send_to = True
    End Sub


    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim ofs As Integer = 0
        Dim elem_num As Integer = 1

        ' elem_num carries the running position across calls, so each element is sent Off first,
        ' then Onn.
        For i = 0 To ARRAY_SIZE - 1
            Utilities.ElementConverter(conv_buf, timer_set(i).Off, data_direction, elem_num, IsBigEndian)
            Utilities.ElementConverter(conv_buf, timer_set(i).Onn, data_direction, elem_num, IsBigEndian)
        Next

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = Me.language("PP_Timer")

        ' The ON and OFF headers carry a seconds suffix.
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Me.language("PP_ONN").ToString + " (" + Me.language("PP_Sec") + ")")
        dg_display.TheDataGrid.Columns(2).HeaderText = CStr(Me.language("PP_OFF").ToString + " (" + Me.language("PP_Sec") + ")")
        For i = 0 To m_intTableTotalColumns - 1
            dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
        Next

        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 3
        m_intTableTotalRows = 4
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Dim i As Integer


        For i = 0 To m_intTableTotalRows - 1
            ' Column 0 shows the timer number 1 to 4, matching element i + 1; the grid columns run
            ' ON then OFF.
            dg_table.AddData(i + 1, i, 0)
            dg_table.AddData(timer_set(i + 1).Onn, i, 1)
            dg_table.AddData(timer_set(i + 1).Off, i, 2)
        Next
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Dim i As Integer

        For i = 0 To m_intTableTotalRows - 1
            ' Timer numbers in column 0 are not read back, and element 0 keeps whatever was last
            ' received.
            timer_set(i + 1).Onn = dg_table(i, 1)
            timer_set(i + 1).Off = dg_table(i, 2)
        Next
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object
        Dim max_val As Object
        Dim val As Object

        min_val = 0
        max_val = 0
        val = dg_table(row_num, col_num)
        ' Emptied cells revert to the last accepted value without a message.
        If val.ToString() = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else

            If Not CheckMinus(val) Or Not IsNumeric(val) Then
                dg_table(row_num, col_num) = help_array(row_num, col_num)
                Exit Sub
            End If

            max_val = 999
            min_val = 0

            ' On range failure the limits are shown and the cell reverts; otherwise the value is
            ' stored in help_array as the new restore point.
            If Not CheckMinMaxValue(val, min_val, max_val) Then
                ShowMinMaxMsg(Me.language("PB_Message5"), min_val, max_val)
                dg_table(row_num, col_num) = help_array(row_num, col_num)
            Else
                help_array(row_num, col_num) = val
            End If

        End If
    End Sub

End Class
