' Shows a soft difference value and a temperature source choice (outside, inside or attic) as a
' two-row grid and moves both to and from conv_buf. InitializeTable must run before the grid is
' prepared or loaded, because both steps index the translated choice list it builds. Soft_Diff
' goes through DiffToView for display and back through DiffToTransmit when saved. Temp_Choice is
' stored as the list position.
Imports DalnoMex

Public Class Sys_SoftMinMaxLevel
    Inherits cPlatinumProTable
    Public m_StructMinMaxLevel As Sys_MinMaxLevel_Struct
    ''' <summary>
    ''' A choice's position in this list is its stored Temp_Choice value: 0 outside, 1 inside, 2
    ''' attic.
    ''' </summary>
    Public m_listStrInOutAtticText As New List(Of String)
    
    Public Sub New()
        m_intTableCommandID = 109
        Me._ShowColumnsHeader = False
        m_strTableName = ""
        enable_send_to = True

    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        m_listStrInOutAtticText.AddRange(New String() {Language("PP_OutMinMax"), Language("PP_Inside"), Language("PP_Attic")})

    End Sub

    Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
        Dim index As Integer = 0
        ElementConverterA(conv_buf, m_StructMinMaxLevel.Temp_Choice, data_direction, index)
        ' dum is copied only to keep the buffer positions of the other fields, and it never
        ' appears in the grid.
        ElementConverterA(conv_buf, m_StructMinMaxLevel.dum, data_direction, index)
        ElementConverterA(conv_buf, m_StructMinMaxLevel.Soft_Diff, data_direction, index)
    End Sub

    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.0}"
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(1, 1) = m_listStrInOutAtticText(0)
        dg_display.ComboCellList(1, 1) = m_listStrInOutAtticText(1)
        dg_display.ComboCellList(1, 1) = m_listStrInOutAtticText(2)

        Return True
    End Function

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalColumns = 2
        m_intTableTotalRows = 2
    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
        dg_table.Item(0, 0) = Language("PP_Set_Points17")
        dg_table.Item(1, 0) = Language("PP_Set_Points18")
        ' Soft_Diff is shown in display units, and the "{0:0.0}" format gives it one decimal.
        dg_table.Item(0, 1) = DiffToView(m_StructMinMaxLevel.Soft_Diff)
        ' Temp_Choice is used directly as an index, so it must be 0, 1 or 2.
        dg_table.Item(1, 1) = m_listStrInOutAtticText(m_StructMinMaxLevel.Temp_Choice)
        UpdateHelpArray(dg_table)
    End Sub

    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        ' The edited value is converted back to transmit units, so the cell must hold something
        ' convertible to Single.
        m_StructMinMaxLevel.Soft_Diff = DiffToTransmit(CType(dg_table.Item(0, 1), Single))
        ' The choice is read from dg_display because the table cell holds the choice text.
        m_StructMinMaxLevel.Temp_Choice = dg_display.Item(1, 1)
    End Sub


    Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
        Dim MinVal As Object
        Dim MaxVal As Object
        Dim cell_value As Object
        MinVal = 0
        MaxVal = 0

        cell_value = dg_table.Item(row_num, col_num)


        If col_num = 1 And row_num = 1 Then
            Exit Sub
        End If
        If cell_value.ToString = "" Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Non-numeric input, or input that CheckMinus rejects, reverts without showing the range
        ' message.
        If CheckMinus(cell_value) = False Or IsNumeric(cell_value) = False Then
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' The raw limits 0 and 50 go through DiffToView so they are compared in the same units the
        ' cell displays.
        If col_num = 1 And row_num = 0 Then
            MaxVal = DiffToView(50)
            MinVal = DiffToView(0)
        End If

        If CheckMinMaxValue(cell_value, MinVal, MaxVal) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), MinVal, MaxVal)
            dg_table.Item(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If
        ' An accepted value becomes the fallback that later rejected edits restore.
        help_array(row_num, col_num) = cell_value
    End Sub

    Public Structure Sys_MinMaxLevel_Struct
        Public Temp_Choice As Byte
        Public dum As Byte
        Public Soft_Diff As Single
    End Structure

End Class
