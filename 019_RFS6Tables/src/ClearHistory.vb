' Holds one Clear byte as a one-row, two-column table for command 16, and sends it only when that
' byte is 1. The grid shows a fixed read-only label and a No/Yes combo. UpdateStruct copies the
' chosen cell value into Clear, and TransmitData then tests it, so UpdateStruct must run before
' TransmitData. CopyData moves Clear through conv_buf. Each version-dependent member acts only
' when Table_Version is 1.
Option Explicit On
Imports System.Runtime.InteropServices
Imports DalnoMex.datagridDisplay
Imports DalnoMex.datagridTable
Imports DalnoMex.Utilities
Imports SolnoLio.cRFS6Table
Public Class ClearHistory
	Inherits SolnoLio.cRFS6Table

    ''' <summary>
    ''' Set from the grid by UpdateStruct; only the value 1 lets TransmitData send.
    ''' </summary>
    Dim Clear As Byte

    Dim m_dgt As DalnoMex.datagridTable

    Sub New()
        m_intTableCommandID = 16
        _ShowColumnsHeader = False
        enable_send_to = True
    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DalnoMex.DataDirection)
        Dim Index As Integer = 1
        ' Index starts at 1, so Clear sits at position 1 of conv_buf, with byte order taken from
        ' IsBigEndian.
        ElementConverter(conv_buf, Clear, data_direction, Index, IsBigEndian)
    End Sub


    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else
            ' Other versions skip grid setup but still report success.
            Return True
        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean

        dg_display.ColumnWidth(0) = 150
        dg_display.ColumnWidth(1) = 130

        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter

        dg_display.TheDataGrid.Columns(0).ReadOnly = True ' first column is a discription. not editable

        dg_display.ColumnPresentation(1) = New DataGridViewComboBoxCell

        dg_display.Item(0, 0) = Language.Item("RFS_Clear_History")

        dg_display.ComboCellList(0, 1) = Language.Item("RFS6_NO_YES0")
        dg_display.ComboCellList(0, 1) = Language.Item("RFS6_NO_YES1")

        Return True

    End Function

    Public Overrides Sub SetRowsAndColsNum()

        m_intTableTotalColumns = 2
        m_intTableTotalRows = 1
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)

        If Table_Version = 1 Then UpdateDataGridVer1(dg_table)

    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As DalnoMex.datagridTable)

        ' The value cell is filled with the No text, whatever Clear holds.
        dg_table.AddData(Language.Item("RFS6_NO_YES0"), 0, 1)

        UpdateHelpArray(dg_table)

    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version = 1 Then UpdateStructVer1(dg_table, dg_display)
    End Sub


    Private Sub UpdateStructVer1(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)

        ' VB converts the cell value implicitly to Byte here.
        Clear = dg_display.Item(0, 1)

    End Sub

    Public Overrides Function TransmitData(ByVal Primery As Byte, ByVal offset As UShort) As Boolean

        If Clear = 1 Then
            Return MyBase.TransmitData(Primery, offset)
        End If

        ' Returns True without sending when Clear is not 1, so the caller sees success.
        Return True
    End Function

End Class
