' Maps a two-value lighting record, Sunrise and Sunset, between conv_buf and a two-row grid.
' CopyData serializes the two fields. ConvertDataFromStructureToDataTable fills labels and values
' and snapshots them into help_array. ValueValidation accepts numeric edits from 0 to 99 and
' reverts the rest, and UpdateStruct writes the grid back. Each step acts only when Table_Version
' is 1, and the grid loops depend on SetRowsAndColsNum having set two rows.
Imports System.Windows.Forms

Public Class Sys_Light
    Inherits SolnoLio.cTable
    Dim light As Sys_Light_Struct

    Public Sub New()
        Me.m_intTableCommandID = 111
        Me._ShowColumnsHeader = False
        Me.m_strTableName = ""
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If MyBase.Table_Version = 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub
    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        ' Sunrise is passed before Sunset, matching grid rows 0 and 1.
        DalnoMex.Utilities.ElementConverter(conv_buf, light.Sunrise, data_direction, 1, Me.IsBigEndian)
        DalnoMex.Utilities.ElementConverter(conv_buf, light.Sunset, data_direction, 1, Me.IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If MyBase.Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        End If
    End Function
    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
        ' Every row gets a whole-number format, since neither value has a decimal part on screen.
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            dg_display.CellFormat(i, 1) = "{0:0}"
        Next
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        If MyBase.Table_Version = 1 Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 2
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If MyBase.Table_Version = 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub
    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)
        For i As Integer = 0 To Me.m_intTableTotalRows - 1
            ' Labels are written through AddData rather than the indexer, using the keys
            ' PPE_Set_Point72 and PPE_Set_Point73.
            dg_table.AddData(Me.Language.Item("PPE_Set_Point" & (i + 72).ToString), i, 0)
        Next
        dg_table(0, 1) = light.Sunrise
        dg_table(1, 1) = light.Sunset
        ' The snapshot becomes the fallback that validation restores after a rejected edit.
        Me.UpdateHelpArray(dg_table)
    End Sub
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If MyBase.Table_Version = 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub
    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        ' Values are copied back without conversion, because neither row passes through DiffToView
        ' when loaded.
        light.Sunrise = dg_table(0, 1)
        light.Sunset = dg_table(1, 1)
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

        ' An emptied cell is not reported: the last accepted value is restored silently.
        If tmp_val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' A value that is not numeric or fails CheckMinus is reverted without a message.
        If DalnoMex.Utilities.CheckMinus(tmp_val) = False Or IsNumeric(tmp_val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            ' Both times share the range 0 to 99. For example, entering 120 shows a message with 0
            ' and 99, and the cell returns to its last accepted value.
            Case 0, 1
                max_val = 99
                min_val = 0
        End Select

        If DalnoMex.Utilities.CheckMinMaxValue(tmp_val, min_val, max_val) = False Then
            DalnoMex.Utilities.ShowMinMaxMsg(Me.Language.Item("PPE_Message3"), min_val, max_val)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' The accepted value becomes the new fallback in help_array.
            help_array(row_num, col_num) = tmp_val
        End If
    End Sub
End Class
