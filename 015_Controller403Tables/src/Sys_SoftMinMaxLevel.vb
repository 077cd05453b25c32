' Binds a two-row settings table to a small structure holding a temperature-source choice and a
' soft difference value. CopyData moves the structure to and from conv_buf.
' ConvertDataFromStructureToDataTable fills the grid, ValueValidation checks edits against
' help_array, and UpdateStruct writes the grid back into the structure. The choice is stored as an
' index into m_listStrInOutAtticText, so that list must be filled by InitializeTable before the
' grid is shown.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class Sys_SoftMinMaxLevel
    Inherits cTable
    Public m_StructMinMaxLevel As Sys_MinMaxLevel_Struct
    Public m_listStrInOutAtticText As New List(Of String)
    Public Structure Sys_MinMaxLevel_Struct
        Dim Temp_Choice As Byte
        Dim dum As Byte
        Dim Soft_Diff As Single
    End Structure

    Public Sub New()
        m_intTableCommandID = 109
        _ShowColumnsHeader = False
        m_strTableName = ""
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' Entries are added in the order outside, inside, attic, so their positions 0, 1 and 2 are
        ' the values Temp_Choice stores.
        m_listStrInOutAtticText.AddRange(New String() {Language("PP_Out").ToString.ToUpper, Language("PP_Inside").ToString.ToUpper, Language("PP_Attic").ToString.ToUpper})
    End Sub
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        Dim ElementSize As Integer = 1

        ' The order Temp_Choice, dum, Soft_Diff sets the buffer layout, so reordering these calls
        ' shifts every field.
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.Temp_Choice, data_direction, ElementSize)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.dum, data_direction, ElementSize)
        Utilities.ElementConverterA(conv_buf, m_StructMinMaxLevel.Soft_Diff, data_direction, ElementSize)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

        'col1
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell

        ' The combo items are added in the same order as the list, so each item's position matches
        ' a stored Temp_Choice value.
        dg_display.ComboCellList(1, 1) = m_listStrInOutAtticText(0)
        dg_display.ComboCellList(1, 1) = m_listStrInOutAtticText(1)
        dg_display.ComboCellList(1, 1) = m_listStrInOutAtticText(2)

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Me.Table_Version >= 2 Then
            dg_table(0, 0) = Language("MinMaxLevelByWeightSetPointWarm")
            dg_table(1, 0) = Language("MinMaxLevelByWeightSetPointCold")
        Else
            dg_table(0, 0) = Language("PP_Set_Points17")
            dg_table(1, 0) = Language("PP_Set_Points18")
        End If
        dg_table(0, 1) = DiffToView(m_StructMinMaxLevel.Soft_Diff)
        ' Temp_Choice is used directly as a list index, so it is expected to be 0, 1 or 2.
        dg_table(1, 1) = m_listStrInOutAtticText(m_StructMinMaxLevel.Temp_Choice)
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        m_StructMinMaxLevel.Soft_Diff = DiffToTransmit(dg_table(0, 1))
        m_StructMinMaxLevel.Temp_Choice = dg_display.Item(1, 1)
    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim MinValue As Object = 0
        Dim MaxValue As Object = 0, Temp
        Temp = dg_table(row_num, col_num)
        ' Cell (1,1) is the combo cell and is not range-checked.
        If col_num = 1 And row_num = 1 Then
            Exit Sub
        End If
        ' Blank or non-numeric input is reverted to the last accepted value held in help_array.
        If Temp.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        If Utilities.CheckMinus(Temp) = False Or IsNumeric(Temp) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' The limits are the displayed forms of 0 and 50, so they use the same conversion as the
        ' shown value. Any other cell keeps both limits at 0.
        If col_num = 1 And row_num = 0 Then
            MaxValue = DiffToView(50)
            MinValue = DiffToView(0)
        End If

        If Utilities.CheckMinMaxValue(Temp, MinValue, MaxValue) = False Then
            Utilities.ShowMinMaxMsg(Language("PP_Message5"), MinValue, MaxValue)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' Only a value that passes every check becomes the new fallback.
        help_array(row_num, col_num) = Temp
    End Sub

End Class
