' Edits a two-row grid holding a soft difference value and a temperature-source choice, both taken
' from the shared system parameters' Min_Max_Level structure. CopyData loads soft,
' ConvertDataFromStructureToDataTable fills the grid and calls UpdateHelpArray, ValueValidation
' checks each edit, and UpdateStruct writes the grid back into Min_Max_Level. Version-specific
' work runs only for Table_Version 5 and above.
Imports DalnoMex
Public Class Sys_SoftMinMaxLevel
	Inherits SystemParameters

	''' <summary>
	''' Working structure shared by the grid methods: loaded in CopyData and assigned back to
	''' Min_Max_Level in UpdateStructVer5.
	''' </summary>
	Dim soft As Sys_MinMaxLevel_Struct

	Public Sub New()
        m_intTableCommandID = TableCommandType.SystemParameters
		_ShowColumnsHeader = False 'No Columns Header
		m_strTableName = "" 'No Table Name
	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		MyBase.CopyData(data_direction)
        soft = m_objSystemParameters.Min_Max_Level
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		' Below version 5 no Return runs, so the function yields the Boolean default, False.
		If Table_Version < 5 Then
            'Stub
        Else
            Return DisplayDataGridVer5(dg_display)
        End If

	End Function

    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean

        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        dg_display.CellFormat(0, 1) = "{0:0.0}"

        ' Row 1 is a drop-down listing Out, Inside and, from version 6, attic.
        dg_display.CellPresentation(1, 1) = New DataGridViewComboBoxCell
        dg_display.ComboCellList(1, 1) = Language("PP_Out").ToString.ToUpper
        dg_display.ComboCellList(1, 1) = Language("PP_Inside").ToString.ToUpper
        If Table_Version >= 6 Then
            dg_display.ComboCellList(1, 1) = Language("PP_attic").ToString.ToUpper
        End If

        Return True

    End Function

	Public Overrides Sub SetRowsAndColsNum()

		If Table_Version < 5
            'Stub
        Else
            m_intTableTotalColumns = 2
            m_intTableTotalRows = 2
        End If

	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		If Table_Version < 5
            'Stub
        Else
            UpdateDataGridVer5(dg_table)
        End If
	End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)

        dg_table(0, 0) = Language("PP_Set_Points17")
        dg_table(1, 0) = Language("PP_Set_Points18")

        ' Row 0 shows Soft_Diff through DiffToView, and UpdateStructVer5 turns it back with
        ' DiffToTransmit.
        dg_table(0, 1) = DiffToView(soft.Soft_Diff)
        dg_table(1, 1) = m_listStrInOutAtticText(soft.Temp_Choice)
        UpdateHelpArray(dg_table)

    End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit as Boolean=false)

		If Table_Version < 5
            'Stub
        Else
            UpdateStructVer5(dg_table, dg_display)
        End If

		
	End Sub

    Private Sub UpdateStructVer5(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		
			' Row 0 holds the difference value and row 1 the choice, matching the labels in column
			' 0.
			soft.Soft_Diff = DiffToTransmit(CSng(dg_table(0, 1)))
			soft.Temp_Choice = CByte(dg_display(1,1))
        m_objSystemParameters.Min_Max_Level = soft

    End Sub

	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		If Table_Version < 5
            'Stub
        Else
            ValueValidationVer5(row_num, col_num, dg_table)
        End If
	End Sub
    'Sys_SoftMinMaxLevel
    Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        Dim min_diff As Object = 0
        Dim max_diff As Object = 0

        Dim val As Object = dg_table(row_num, col_num)

        'No val check for Col 1 Row 1
        If col_num = 1 And row_num = 1 Then
            Exit Sub
        End If


        ' An empty or non-numeric entry is replaced by the last accepted value kept in help_array.
        If val.ToString = "" Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        If CheckMinus(val) = False Or IsNumeric(val) = False Then
            dg_table(row_num, col_num) = help_array(row_num, col_num)
            Exit Sub
        End If

        ' Only the difference cell gets a real range, from DiffToView(0) to DiffToView(50); any
        ' other cell keeps both bounds at 0.
        If col_num = 1 And row_num = 0 Then
            max_diff = DiffToView(50)
            min_diff = DiffToView(0)
        End If

        If CheckMinMaxValue(val, min_diff, max_diff) = False Then
            ShowMinMaxMsg(Language("PP_Message5"), min_diff, max_diff)
            dg_table(row_num, col_num) = help_array(row_num, col_num)
        Else
            ' An accepted value becomes the fallback for later rejected edits.
            help_array(row_num, col_num) = val
        End If
    End Sub

End Class
