' Manages the second silo's inventory weight (command ID 47), kept as a Single in one editable
' grid row. CopyData moves it through conv_buf, and ConvertDataFromStructureToDataTable shows it
' truncated in view units. ValueValidation keeps each edit between 0 and the view equivalent of
' 100000 or reverts it, and UpdateStruct converts the kept value back with WeightToTransmit. Every
' step needs Table_Version 1 or higher.
Imports DalnoMex
Imports SolnoLio

Public Class ManagmentSilo2Inv
    Inherits cRSW2Table
    Private RSW_Silo2_Inv As Single

    Dim Update_Mode As Boolean
    Dim m_dgt As datagridTable

    Public Sub New()
        m_intTableCommandID = 47
        m_strTableName = "Menu_Item_9"
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Versions 1 and above share one layout; version 0 is skipped.
        If Table_Version >= 1 Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        ' The single weight element sits at position 1 of conv_buf.
        ElementConverter(conv_buf, RSW_Silo2_Inv, data_direction, 1, IsBigEndian)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        If Table_Version >= 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display(0, 0) = Language.Item("RSW2_Silo_Weight")
        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2 'The size include headers columns.
        m_intTableTotalRows = 1  'The size include header rows.
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version >= 1 Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        ' The converted view weight is cut toward zero, so 987.9 shows as 987 and -2.5 as -2;
        ' UpdateHelpArray runs after the cell is set.
        dg_table.AddData(Fix(WeightToViewNoFormat(RSW_Silo2_Inv)), 0, 1)
        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version >= 1 Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' dg_table holds only values that passed validation, since rejected edits are written back
        ' from help_array, so that is what is converted.
        RSW_Silo2_Inv = WeightToTransmit(dg_table(0, 1))
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version >= 1 Then
            ValueValidationVer1(row_num, col_num, dg_table)
        End If
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim min As Object = 0
        Dim max As Object = 0
        Dim o_value As Object = dg_table(row_num, col_num)

        ' Text that is not numeric, or that CheckMinus refuses, is put back to the help_array
        ' value without showing a message.
        If (CheckMinus(o_value) = False Or IsNumeric(o_value) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Row 0 is the only row; for other rows both bounds remain 0.
        Select Case row_num
            Case 0
                min = 0
                max = WeightToViewNoFormat(100000)

        End Select

        ' A value in range replaces the fallback in help_array; an out-of-range one triggers the
        ' range message and is reverted.
        If (CheckMinMaxValue(o_value, min, max)) Then
            'Update.
            help_array(row_num, col_num) = o_value
        Else
            ShowMinMaxMsg(Language.Item("RSW2_Msg0"), min, max)
            'Go back to originl value.
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        End If

    End Sub
End Class
