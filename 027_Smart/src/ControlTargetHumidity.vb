' Holds three settings (Target and Delay as bytes, and Duration as an Int16) and moves them
' between a byte buffer, a two-column grid and user edits. copy_data_VER1 packs or unpacks the
' structure, and Update_Data_Grid_VER1 fills the grid and snapshots it into help_array.
' ValueValidation_VER1 checks each edit against per-row limits and reverts failures from that
' snapshot, and UpdateStruct_VER1 reads the grid back. Each public override acts only when
' Table_Version is 1.
Imports System.Windows.Forms

Public Class ControlTargetHumidity
    Inherits cSmartTable
    Structure TargetHum_Struct
        Dim Duration As Int16
        Dim Target As Byte
        Dim Delay As Byte
    End Structure
    Private m_structTargetHum As TargetHum_Struct
    Private m_dgt As DalnoMex.datagridTable

    Sub New()
        Me.m_intTableCommandID = 19
        Me._ShowColumnsHeader = False
        Me.enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            copy_data_VER1(data_direction)
        End If
    End Sub
    ''' <summary>
    ''' Buffer order is Duration, Target, Delay, following the structure, while the grid shows
    ''' Target, Delay, Duration. The shared dataindex starting at 1 makes this call order the buffer
    ''' layout, so changing either order means keeping both mappings consistent.
    ''' </summary>
    Private Sub copy_data_VER1(data_direction As DalnoMex.DataDirection)
        Dim dataindex As Integer = 1
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structTargetHum.Duration, data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structTargetHum.Target, data_direction, dataindex, MyBase.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, Me.m_structTargetHum.Delay, data_direction, dataindex, MyBase.IsBigEndian)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGrid_VER1(dg_display)
        End If
        Return True
    End Function
    Private Function DisplayDataGrid_VER1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Labels follow the grid row order used by Update_Data_Grid_VER1, not the structure's
        ' field order.
        dg_display(0, 0) = Language("SM_Target_Hum0").ToString
        dg_display(1, 0) = Language("SM_Target_Hum1").ToString
        dg_display(2, 0) = Language("SM_Target_Hum2").ToString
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
        ' Rows are 0 Target, 1 Delay and 2 Duration, matching the labels in DisplayDataGrid_VER1
        ' and the reads in UpdateStruct_VER1.
        dg_table.AddData(Me.m_structTargetHum.Target, 0, 1)
        dg_table.AddData(Me.m_structTargetHum.Delay, 1, 1)
        dg_table.AddData(Me.m_structTargetHum.Duration, 2, 1)
        MyBase.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            Call UpdateStruct_VER1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStruct_VER1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' CByte and CShort fit because validation bounds Target to 0..100, Delay to 1..99 and
        ' Duration to 0..999.
        Me.m_structTargetHum.Target = CByte(dg_table(0, 1))
        Me.m_structTargetHum.Delay = CByte(dg_table(1, 1))
        Me.m_structTargetHum.Duration = CShort(dg_table(2, 1))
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
        ' A non-numeric or CheckMinus-rejected entry reverts to the last accepted value in
        ' help_array without a message.
        If Not DalnoMex.Utilities.CheckMinus(new_val) Or Not IsNumeric(new_val) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Each row has its own limits. For example, Target 101 fails 0..100 and reverts, Delay 0
        ' fails 1..99, and Duration 999 passes and is saved in help_array as the new fallback.
        Select Case row_num
            Case 0
                max_value = 100
                min_value = 0
            Case 1
                max_value = 99
                min_value = 1
            Case 2
                max_value = 999
                min_value = 0
        End Select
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
