' Maps a one-row, two-column settings table onto SysAlarmSetting. CopyData moves the Advanced and
' Dummy fields through conv_buf, ConvertDataFromStructureToDataTable turns Advanced into a
' localized yes/no label, and UpdateStruct writes the grid's chosen value back into Advanced.
' Every override dispatches on Table_Version and acts only for version 1. For any other version
' the subs do nothing and PrepareGridForDisplay returns False, the Boolean default. Dummy is
' copied but never shown or edited.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex
Imports DalnoMex.Utilities

Public Class Sys_Alarm_Setting
    Inherits cTable
    Public SysAlarmSetting As Sys_Alarm_Setting_Struct


    Public Sub New()
        MyBase.New()
        m_intTableCommandID = 114
        _ShowColumnsHeader = False

    End Sub

    Public Overrides Sub CopyData(data_direction As DataDirection)
        Select Case Table_Version
            Case 1
                CopyDataVer1(data_direction)

        End Select
    End Sub

    Private Sub CopyDataVer1(data_direction As DataDirection)
        Dim length As Integer

        length = 1
        ' Field order fixes the buffer layout: Advanced first, then Dummy, each with a length of
        ' 1.
        ElementConverter(conv_buf, SysAlarmSetting.Advanced, data_direction, length, IsBigEndian)
        ElementConverter(conv_buf, SysAlarmSetting.Dummy, data_direction, length, IsBigEndian)

    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Select Case Table_Version
            Case 1
                Return DisplayDataGridVer1(dg_display)
        End Select
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        ' Only cell (0, 1) becomes a combo box. Its two entries use the same PPE_Combo_Yes_No keys
        ' that UpdateDataGridVer1 builds from Advanced, so suffixes 0 and 1 line up with the shown
        ' text.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

        dg_display.ComboCellList(0, 1) = Language("PPE_Combo_Yes_No0")
        dg_display.ComboCellList(0, 1) = Language("PPE_Combo_Yes_No1")
        Return True
    End Function
    Public Overrides Sub SetRowsAndColsNum()
        Select Case Table_Version
            Case 1
                m_intTableTotalColumns = 2
                m_intTableTotalRows = 1

        End Select
    End Sub


    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1
                UpdateDataGridVer1(dg_table)
        End Select
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        'point names
        dg_table(0, 0) = Language("PPE_Set_Point87")

        ' The key is built from Advanced as text, so a value of 1 looks up PPE_Combo_Yes_No1.
        ' Values other than 0 or 1 produce keys that are not among the combo's entries.
        dg_table(0, 1) = Language("PPE_Combo_Yes_No" & Trim(SysAlarmSetting.Advanced))

        UpdateHelpArray(dg_table)
    End Sub

    Public Overloads Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        Select Case Table_Version
            Case 1
                UpdateStructVer1(dg_table, dg_display)
        End Select
    End Sub

    Private Sub UpdateStructVer1(dg_table As datagridTable, dg_display As datagridDisplay)

        SysAlarmSetting.Advanced = dg_display(0, 1)

    End Sub

    Public Overrides Sub ValueValidation(col_num As Integer, row_num As Integer, ByRef dg_table As datagridTable)
        Select Case Table_Version
            Case 1


        End Select

    End Sub

End Class
