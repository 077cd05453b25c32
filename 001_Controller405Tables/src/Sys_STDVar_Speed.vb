' Table 163 holds variable speed fan settings: a Single MV_Off, a byte MV_Day and, when
' Table_Version is above 1, a yes/no byte for operation during tunnel. CopyData moves them through
' conv_buf from offset 1 in struct order. The grid shows MV_Off in row 0, MV_Day in row 1 and
' tunnel operation in row 2. ConvertDataFromStructureToDataTable fills the grid and snapshots it
' with UpdateHelpArray. ValueValidation restores rejected edits from that snapshot, and
' UpdateStruct writes the grid back.
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridViewContentAlignment
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class Sys_STDVar_Speed
    Inherits SolnoLio.cPlatinumTable
    Public m_objSetVarSpeedFan As SetVariableSpeedFans_Struct

    Public Sub New()
        Me.m_intTableCommandID = 163
        Me._ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim i As Integer = 1

        ' Buffer order is MV_Day, OperationDuringTunnel, MV_Off, which differs from the grid row
        ' order. A version 1 table still transfers all three fields.
        ElementConverterA(conv_buf, Me.m_objSetVarSpeedFan.MV_Day, data_direction, i)
        ElementConverterA(conv_buf, Me.m_objSetVarSpeedFan.OperationDuringTunnel, data_direction, i)
        ElementConverterA(conv_buf, Me.m_objSetVarSpeedFan.MV_Off, data_direction, i)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' MV_Off shows one decimal and MV_Day a whole number.
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellFormat(1, 1) = "{0:0}"

        If (Me.Table_Version > 1) Then
            dg_display.CellPresentation(2, 1) = New DataGridViewComboBoxCell()
            ' Each assignment adds one choice, so the two texts appear in this order.
            dg_display.ComboCellList(2, 1) = Language("PP_Yes_No0")
            dg_display.ComboCellList(2, 1) = Language("PP_Yes_No1")
        End If

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If (Me.Table_Version > 1) Then
            m_intTableTotalRows = 3
        Else
            m_intTableTotalRows = 2
        End If

        m_intTableTotalColumns = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        dg_table(0, 0) = Language("Sys_SpeedFan_struct.MV_Off")
        dg_table(1, 0) = Language("Sys_SpeedFan_struct.MV_Day")

        If (Me.Table_Version > 1) Then
            dg_table(2, 0) = Language("Sys_SpeedFan_struct.OperationDuringTunnel")
            ' The key is built from the byte: 0 gives PP_Yes_No0 and 1 gives PP_Yes_No1.
            dg_table(2, 1) = Language("PP_Yes_No" & Me.m_objSetVarSpeedFan.OperationDuringTunnel)
        End If

        ' MV_Off is shown through DiffToView, and UpdateStruct converts it back with
        ' DiffToTransmit.
        dg_table(0, 1) = Me.DiffToView(Me.m_objSetVarSpeedFan.MV_Off)
        dg_table(1, 1) = Me.m_objSetVarSpeedFan.MV_Day

        Me.UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Me.m_objSetVarSpeedFan.MV_Off = Me.DiffToTransmit(dg_display(0, 1))
        Me.m_objSetVarSpeedFan.MV_Day = dg_display(1, 1)

        If (Me.Table_Version > 1) Then
            Me.m_objSetVarSpeedFan.OperationDuringTunnel = dg_display(2, 1)
        End If

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim minimum_value As Object = 0
        Dim maximum_value As Object = 0
        Dim curr_val As Object = dg_table(row_num, col_num, -1)

        ' Row 2 is the combo, so it skips the numeric checks.
        If (row_num = 2) Then
            Exit Sub
        End If

        If (Not CheckMinus(curr_val) Or Not IsNumeric(curr_val)) Then
            dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
            Exit Sub
        End If

        Select Case row_num
            Case 0
                ' The limits are -20 to 0 in stored units, converted for display the same way as
                ' the value.
                minimum_value = Me.DiffToView(-20.0F)
                maximum_value = Me.DiffToView(0.0F)
            Case 1
                ' 0 to 255 is the full Byte range of MV_Day.
                minimum_value = 0
                maximum_value = 255

        End Select

        If (Not CheckMinMaxValue(curr_val, minimum_value, maximum_value)) Then
            ShowMinMaxMsg(Language("PP_Message5"), minimum_value, maximum_value)
            dg_table(row_num, col_num) = Me.help_array(row_num, col_num)
        Else
            ' An accepted value becomes the fallback for the next rejected edit.
            Me.help_array(row_num, col_num) = curr_val
        End If
    End Sub

    Public Structure SetVariableSpeedFans_Struct
        Dim MV_Day As Byte
        Dim OperationDuringTunnel As Byte
        Dim MV_Off As Single

    End Structure
End Class
