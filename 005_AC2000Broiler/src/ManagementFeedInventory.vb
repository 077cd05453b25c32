' Keeps a feed inventory figure k and edits it through a two-row grid, where row 0 is a supply
' amount to add and row 1 is the running inventory. Every override does its work only for table
' version 1. For other versions the Sub overrides do nothing, and PrepareGridForDisplay ends
' without a Return, which yields False. An accepted supply entry is added into row 1, and
' UpdateStruct then stores row 1 back into k.
Imports DalnoMex
Imports SolnoLio
Public Class ManagementFeedInventory : Inherits cTable
    Public m_structFeed As FeedInventory

    Public Sub New()
        m_intTableCommandID = Tablesi.ManagementFeedInventory

        m_listStrColumnsCaptionsKeys = New List(Of String)({"Feed Supply", "Feed Inventory"})
        m_boolConvertDataForUpload = True
        m_intStartColumnIndexForConvertDataForUpload = 1
        m_intStartRowIndexForConvertDataForUpload = 0

    End Sub

    ''' <summary>
    ''' A single Single field that is exchanged with conv_buf as is.
    ''' </summary>
    Public Structure FeedInventory
        Public k As Single

    End Structure

    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        If Table_Version = 1 Then CopyDataVer1(data_direction)
    End Sub

    Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
        Utilities.ElementConverter(conv_buf, m_structFeed.k, data_direction)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        ' The Else branch is empty, so any version other than 1 returns the Boolean default,
        ' False.
        If Table_Version = 1 Then
            Return DisplayDataGridVer1(dg_display)
        Else

        End If
    End Function

    Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.ColumnAlignment(0) = Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' The inventory cell is locked, so it changes only through additions made on row 0.
        dg_display.TheDataGrid(1, 1).ReadOnly = True
        dg_display.ColumnAlignment(1) = Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.CellFormat(1, 1) = "{0:0}"
        dg_display.TheDataGrid.Columns(0).HeaderText = CStr(Language("Ac2_Config_Col1")).ToString
        dg_display.TheDataGrid.Columns(1).HeaderText = CStr(Language("Ac2_Config_Col2")).ToString

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        Me.m_intTableTotalColumns = 2
        Me.m_intTableTotalRows = 2

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version = 1 Then UpdateDataGridVer1(dg_table)
    End Sub

    Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("Ac2_Feed_Row10")
        ' Supply is reset to 0 on each refresh, so every entry counts as a fresh addition, not a
        ' stored value.
        dg_table(0, 1) = 0
        dg_table(1, 0) = Language("Ac2_Feed_Row11")
        dg_table(1, 1) = m_structFeed.k
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        If Table_Version = 1 Then UpdateStructVer1(dg_table, dg_display)

    End Sub

    Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' The grid value, text produced by Format during validation, is converted implicitly to
        ' Single here.
        m_structFeed.k = dg_table(1, 1)
    End Sub


    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version = 1 Then ValueValidationVer1(row_num, col_num, dg_table)
    End Sub

    Private Sub ValueValidationVer1(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

        Dim Min As Object = 0
        Dim Max As Object = 0
        Dim CellValue As Object = dg_table(row_num, col_num)
        ' Bad input restores the snapshot value and skips the addition.
        If ((Utilities.CheckMinus(CellValue)) = False) Or (IsNumeric(CellValue) = False) Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Return
        End If
        Select Case row_num
            ' Both rows share the range 0 to 99999.
            Case 0, 1
                Min = 0
                Max = 99999
        End Select

        If Utilities.CheckMinMaxValue(CellValue, Min, Max) = False Then
            Utilities.ShowMinMaxMsg(Language("Ac2_Msg0"), Min, Max)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            dg_table(row_num + 1, col_num) = help_array(row_num + 1, col_num)
            Return
        End If


        ' The supply cell is added to the inventory cell and rounded to a whole number. For
        ' example, with k at 250, entering 40 in row 0 makes row 1 show "290".
        dg_table(row_num + 1, col_num) = Format(Val(dg_table(row_num, col_num) + Val(dg_table(row_num + 1, col_num))), "0")
        help_array(row_num, col_num) = CellValue
        ' Both the entered supply and the new total become the revert points for the next edit.
        help_array(row_num + 1, col_num) = dg_table(row_num + 1, col_num)

        Return


    End Sub

End Class
