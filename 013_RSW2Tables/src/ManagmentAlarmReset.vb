' Manages a one-byte alarm-reset table (command ID 3) shown as a single grid row with a yes/no
' combo. CopyData moves Alarm_Reset through conv_buf, PrepareGridForDisplay and SetRowsAndColsNum
' lay out the grid, ConvertDataFromStructureToDataTable fills it, and UpdateStruct reads the
' user's choice back. Every step runs only when Table_Version is 0.
Imports SolnoLio
Imports DalnoMex
Public Class ManagmentAlarmReset
    Inherits cRSW2Table
    Private Alarm_Reset As Byte
    Dim m_dgt As datagridTable

    Public Sub New()
        m_intTableCommandID = 3
        m_strTableName = "Menu_Item_11"
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub


#Region " Copy Lab class to streem data for transmition. "
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Only version 0 has a layout; for any other version nothing is copied.
        If Table_Version = 0 Then
            CopyDataVer0(data_direction)
        End If
    End Sub

    Private Sub CopyDataVer0(ByVal data_direction As DataDirection)

        ' Alarm_Reset is the only element, at position 1, converted in the given direction with
        ' the table's endianness.
        ElementConverter(conv_buf, Alarm_Reset, data_direction, 1, IsBigEndian)

    End Sub
#End Region

#Region " Preparing grid for Display "

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        If Table_Version = 0 Then
            Return DisplayDataGridVer0(dg_display)
        Else
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer0(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter

        ' Cell (0,1) becomes a combo box so the value is picked from a list, while column 0 stays
        ' a read-only label.
        dg_display.CellPresentation(0, 1) = New DataGridViewComboBoxCell

        dg_display.TheDataGrid.Columns(0).ReadOnly = True

        dg_display(0, 0) = Language.Item("RSW2_AlarmReset")

        dg_display.ComboCellList(0, 1) = Language.Item("RSW2_NO_YES0")
        dg_display.ComboCellList(0, 1) = Language.Item("RSW2_NO_YES1")

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2 'The size include headers columns.
        m_intTableTotalRows = 1  'The size include header rows.
    End Sub

#End Region

#Region " Updating data again after commit or a command. "
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 0 Then
            UpdateDataGridVer0(dg_table)
        End If
    End Sub

    Private Sub UpdateDataGridVer0(ByRef dg_table As datagridTable)

        ' The value cell is always filled with the first yes/no text, whatever Alarm_Reset holds,
        ' and then UpdateHelpArray is called.
        dg_table.AddData(Language.Item("RSW2_NO_YES0"), 0, 1)
        UpdateHelpArray(dg_table)
    End Sub


#End Region

#Region " Updating new data from user. "
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 0 Then
            UpdateStructVer0(dg_table, dg_display)
        End If
    End Sub

    Private Sub UpdateStructVer0(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' The byte is taken from the display cell (0,1), not from dg_table.
        Alarm_Reset = dg_display(0, 1)
    End Sub
#End Region

End Class
