' Edits twelve on/off flags packed into the single Curtain value of nat_curt. CopyData moves that
' value between conv_buf and the structure. ConvertDataFromStructureToDataTable spreads its low 12
' bits over twelve Yes/No rows, and UpdateStruct rebuilds the value from the grid's combo
' selections. Every step acts only when Table_Version is 1.
Option Explicit On

Imports SolnoLio
Imports DalnoMex.Utilities

Public Class Sys_NaturalCurtain
    Inherits cTable

    Dim nat_curt As Sys_NaturalCurtain_Struct

    Public Sub New()
        m_intTableCommandID = 115
        _ShowColumnsHeader = False
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If (Table_Version = 1) Then
            CopyDataVer1(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim i As Integer = 1

        ' The index starts at 1, so Curtain is read from or written to conv_buf beginning at its
        ' second position.
        ElementConverter(conv_buf, nat_curt.Curtain, data_direction, i, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If (Table_Version = 1) Then
            Return (DisplayDataGridVer1(dg_display))
        Else
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' Relies on SetRowsAndColsNum having set m_intTableTotalRows; with 0 rows no combo cells
        ' are created.
        For i As Integer = 0 To m_intTableTotalRows - 1
            dg_display.CellPresentation(i, 1) = New DataGridViewComboBoxCell
            dg_display.ComboCellList(i, 1) = Language.Item("PPE_Combo_Yes_No0")
            dg_display.ComboCellList(i, 1) = Language.Item("PPE_Combo_Yes_No1")
        Next

        Return (True)
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        If (Table_Version = 1) Then
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 12
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        If (Table_Version = 1) Then
            UpdateDataGridVer1(dg_table)
        End If
    End Sub


    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)


        For row As Integer = 1 To m_intTableTotalRows
            ' Labels use keys PPE_Set_Point35 to PPE_Set_Point46, and each value is bit row-1 of
            ' Curtain. For example, Curtain = 5 gives keys PPE_Combo_Yes_No1, PPE_Combo_Yes_No0
            ' and PPE_Combo_Yes_No1 for rows 1 to 3.
            dg_table(row - 1, 0) = Language.Item("PPE_Set_Point" & CStr(row + 34))
            dg_table(row - 1, 1) = Language.Item("PPE_Combo_Yes_No" & CStr((nat_curt.Curtain >> (row - 1)) And 1))
        Next

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If (Table_Version = 1) Then
            UpdateStructVer1(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, dg_display As DalnoMex.datagridDisplay)
        Dim cmb_combo As UShort
        For i As Integer = 0 To m_intTableTotalRows - 1
            ' Row i adds its combo value times 2^i, which reverses the bit reads in
            ' UpdateDataGridVer1. For example, selections 1, 0, 1 in rows 0 to 2 rebuild 5.
            cmb_combo += dg_display(i, 1) * 2 ^ i
        Next i
        nat_curt.Curtain = cmb_combo

    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        If (Table_Version = 1) Then
            Return
        End If

    End Sub

End Class
