' Holds a three-value alarm setting (a high and a low temperature stored as Single, and a delay)
' and moves it between a byte buffer, a two-column grid and user edits. copy_data_VER1 packs or
' unpacks the structure through conv_buf. Update_Data_Grid_VER1 writes the values into the grid's
' value column and snapshots them with UpdateHelpArray. ValueValidation_VER1 checks each edited
' cell, falling back to help_array, and UpdateStruct_VER1 reads the grid back into the structure.
' Each public override acts only when Table_Version is 1, and temperatures cross between structure
' and grid through DiffToView and DiffToTransmit.
Imports System.Windows.Forms

Public Class ControlAlarm
    Inherits cSmartTable
    ''' <summary>
    ''' Field order here matches the conversion order in copy_data_VER1: Hi_Temp, then Lo_Temp, then
    ''' delay.
    ''' </summary>
    Structure Alarm_Struct
        Dim Hi_Temp As Single
        Dim Lo_Temp As Single
        Dim delay As Int16
    End Structure
    Private m_structAlarm As Alarm_Struct
    Private m_dgt As DalnoMex.datagridTable

    Sub New()
        Me.m_intTableCommandID = 20
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            copy_data_VER1(data_direction)
        End If
    End Sub
    ''' <summary>
    ''' Every conversion shares one dataindex starting at 1, so the sequence of calls fixes the
    ''' layout of conv_buf in both directions; reordering them would shift every later field.
    ''' </summary>
    Private Sub copy_data_VER1(data_direction As DalnoMex.DataDirection)
        Dim dataindex As Integer = 1
        Dim max_proportional As Int16
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structAlarm.Hi_Temp, data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structAlarm.Lo_Temp, data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structAlarm.delay, data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, max_proportional, data_direction, dataindex, MyBase.IsBigEndian)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGrid_VER1(dg_display)
        End If
        Return True
    End Function
    Private Function DisplayDataGrid_VER1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        ' Column 0 holds read-only labels and column 1 the editable values; rows are 0 delay, 1
        ' high temperature and 2 low temperature, matching Update_Data_Grid_VER1 and
        ' UpdateStruct_VER1.
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display(0, 0) = Language("SM_Alarm_Table2").ToString
        dg_display(1, 0) = Language("SM_Alarm_Table0").ToString
        dg_display(2, 0) = Language("SM_Alarm_Table1").ToString

        ' Only the two temperature rows get one-decimal formatting; the delay row keeps the grid's
        ' default format.
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        dg_display.CellFormat(2, 1) = "{0:0.0}"

        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        MyBase.m_intTableTotalColumns = 2
        MyBase.m_intTableTotalRows = 3
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            Call Update_Data_Grid_VER1(dg_table)
        End If
    End Sub
    Private Sub Update_Data_Grid_VER1(ByRef dg_table As DalnoMex.datagridTable)
        dg_table.AddData(Me.m_structAlarm.delay, 0, 1)
        dg_table.AddData(DiffToView(Me.m_structAlarm.Hi_Temp), 1, 1)
        dg_table.AddData(DiffToView(Me.m_structAlarm.Lo_Temp), 2, 1)
        ' The snapshot is taken after the grid is filled, so a rejected edit in
        ' ValueValidation_VER1 reverts to the value shown here.
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            Call UpdateStruct_VER1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStruct_VER1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Validation bounds row 0 to 10..999, so the implicit conversion to Int16 fits.
        Me.m_structAlarm.delay = dg_table(0, 1)
        Me.m_structAlarm.Hi_Temp = DiffToTransmit(CSng(dg_table(1, 1)))
        Me.m_structAlarm.Lo_Temp = DiffToTransmit(CSng(dg_table(2, 1)))
    End Sub
    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            Call ValueValidation_VER1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidation_VER1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_value As Object = 0
        Dim max_value As Object = 0
        Dim new_val As Object = dg_table(row_num, col_num)
        ' A non-numeric entry, or one CheckMinus rejects, is replaced by the last accepted value
        ' from help_array with no message shown.
        If Not DalnoMex.Utilities.CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The temperature bounds are passed through DiffToView, the same conversion
        ' Update_Data_Grid_VER1 applies before showing those values, so the check compares on the
        ' grid's scale: the high row uses DiffToView(1)..DiffToView(99), and the low row uses
        ' DiffToView(-99)..DiffToView(-1).
        Select Case row_num
            Case 1
                max_value = DiffToView(99)
                min_value = DiffToView(1)
            Case 2
                min_value = DiffToView(-99)
                max_value = DiffToView(-1)
            Case 0
                max_value = 999
                min_value = 10
        End Select

        ' A failing value shows the range message and restores the cell, while a passing one
        ' becomes the new fallback in help_array; for example, a delay of 5 is refused against
        ' 10..999 and 120 is stored.
        If DalnoMex.Utilities.CheckMinMaxValue(new_val, min_value, max_value) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Language("Smart_Msg0"), min_value, max_value)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = new_val
        End If
    End Sub
    Public Overrides Function LoadChart(ByRef dg_table As DalnoMex.datagridTable, file_path As String, form_title As String) As Boolean
        Return True
    End Function
    Private Sub ChangeChartValues(sender As Object, e As MouseEventArgs)

    End Sub

End Class
