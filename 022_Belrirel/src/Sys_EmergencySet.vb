' Maps an emergency-settings record (fan delay, four MV day on/off values, and a high and a low
' backup difference) between conv_buf and a two-column, seven-row grid, and gives other code the
' two differences in display units. CopyData moves the record to or from the buffer.
' ConvertDataFromStructureToDataTable fills the grid and snapshots it into help_array.
' ValueValidation checks each edited cell against that snapshot, and UpdateStruct copies the grid
' back into the record. Every entry point acts only when Table_Version is 1, and the row loops
' rely on SetRowsAndColsNum having set seven rows.
Imports System.Windows.Forms

Public Class Sys_EmergencySet
    Inherits SolnoLio.cTable
    ''' <summary>
    ''' Record shared by serialization, grid filling and write-back, and read by the two properties
    ''' without being refreshed.
    ''' </summary>
    Dim emerg As Sys_EmergencySet_Struct

    Public Sub New()
        Me.m_intTableCommandID = 113
        Me._ShowColumnsHeader = False
        Me.m_strTableName = "PB_Menu_S_8_8"
    End Sub
    ''' <summary>
    ''' Reflects the record as of the last CopyData or UpdateStruct, converted by DiffToView the
    ''' same way the grid shows it.
    ''' </summary>
    Public ReadOnly Property LowDiff() As Single
        Get
            Return DiffToView(emerg.Backup_Low_Diff)
        End Get
    End Property
    Public ReadOnly Property HighDiff() As Single
        Get
            Return DiffToView(emerg.Back_High_Diff)
        End Get
    End Property
    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' The fields are passed in the structure's order (Fans_Delay first, Back_High_Diff last),
        ' which differs from the grid's row order.
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.Fans_Delay, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.Dummy, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.MV_Day_1_On, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.MV_Day_1_Off, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.MV_Day_50_On, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.MV_Day_50_Off, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.Backup_Low_Diff, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, emerg.Back_High_Diff, data_direction, 1, Me.IsBigEndian)
    End Sub
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        ' Rows 2 to 6 are shown without decimals, while rows 0 and 1 hold the two differences and
        ' get one decimal below.
        For i As Integer = 2 To Me.m_intTableTotalRows - 1
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0.0}"
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If MyBase.Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 7
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            ' Labels come from consecutive language keys, so row 0 uses PPE_Set_Point79 and row 6
            ' uses PPE_Set_Point85.
            dg_table(i, 0) = Me.Language.Item("PPE_Set_Point" & (i + 79).ToString)
        Next
        ' The high difference goes in row 0 and the low difference in row 1; UpdateStructVer1 and
        ' the validation ranges rely on this same row mapping.
        dg_table(0, 1) = DiffToView(emerg.Back_High_Diff)
        dg_table(1, 1) = DiffToView(emerg.Backup_Low_Diff)
        dg_table(2, 1) = emerg.MV_Day_1_On
        dg_table(3, 1) = emerg.MV_Day_1_Off
        dg_table(4, 1) = emerg.MV_Day_50_On
        dg_table(5, 1) = emerg.MV_Day_50_Off
        dg_table(6, 1) = emerg.Fans_Delay
        ' Snapshots the freshly loaded values so validation can restore a rejected edit.
        Me.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' DiffToTransmit reverses the DiffToView applied when the grid was filled; the other rows
        ' are copied back unchanged.
        emerg.Back_High_Diff = DiffToTransmit(dg_table(0, 1))
        emerg.Backup_Low_Diff = DiffToTransmit(dg_table(1, 1))
        emerg.MV_Day_1_On = dg_table(2, 1)
        emerg.MV_Day_1_Off = dg_table(3, 1)
        emerg.MV_Day_50_On = dg_table(4, 1)
        emerg.MV_Day_50_Off = dg_table(5, 1)
        emerg.Fans_Delay = dg_table(6, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub
    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim min_val As Object = 0
        Dim max_val As Object = 0
        Dim tmp_val As Object = dg_table(row_num, col_num)

        ' An emptied cell is not reported: the last accepted value is put back silently.
        If tmp_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A value that is not numeric or fails CheckMinus is also reverted without a message.
        If DalnoMex.Utilities.CheckMinus(tmp_val) = False Or IsNumeric(tmp_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                ' Bounds go through DiffToView so they are compared in the units the user types.
                ' Row 0 allows 0 to 25 before conversion and row 1 allows -25 to 0, so the high
                ' difference stays at or above zero and the low one at or below it.
                max_val = DiffToView(25)
                min_val = DiffToView(0)
            Case 1
                max_val = DiffToView(0)
                min_val = DiffToView(-25)
            Case 2 To 5
                max_val = 999
                min_val = 0
            Case 6
                max_val = 250
                min_val = 0
        End Select

        ' On failure a message shows the allowed range and the cell reverts; on success help_array
        ' keeps the value as the new fallback.
        If DalnoMex.Utilities.CheckMinMaxValue(tmp_val, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Me.Language.Item("PPE_Message3"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            help_array(row_num, col_num) = tmp_val
        End If
    End Sub
End Class
