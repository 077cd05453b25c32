' Keeps four water calibration values, two water entries plus cooling and fogger, moves them to
' and from the conversion buffer, and shows them one per row in an editable two-column grid.
' CopyData and the grid members act only for table version 5. Edits are checked against 0–99.999
' and, when rejected, reverted to the last value in help_array, and UpdateStruct copies the grid
' back into the structure. The buffer order (Cool, Water, Water, Fogger) differs from the row
' order (Water, Water, Cool, Fogger).
Imports DalnoMex
Imports SolnoLio
Friend Structure WaterCalibration_Struct
	Dim Cool As Single
	''' <summary>
	''' Bound 1 gives two entries; Water is Nothing until Initialize allocates it.
	''' </summary>
	<VBFixedArray(1)> Dim Water() As Single
	Dim Fogger As Single

	Public Sub Initialize()
		ReDim Water(1)
	End Sub
End Structure
Public Class WaterCalibration
	Inherits cTable
	Private water_calib As WaterCalibration_Struct

	Public Sub New()
		MyBase.New()
		m_intTableCommandID = 48
		_ShowColumnsHeader = False
		' Allocates Water before any conversion or grid step touches it.
		water_calib.Initialize()
        ' Overrides the False set above, so headers end up shown, though DisplayDataGridVer5
        ' clears their text.
        _ShowColumnsHeader = True
    End Sub

#Region "****************************** Copy Data *******************************"
    'This section handles the copy data functions from the Conversion buffer to a table structure and back.
    '****************************************************************************
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
        ' Other versions leave both the structure and the buffer untouched.
        If Table_Version() = 5 Then CopyDataVer5(data_direction)
    End Sub

    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        ' Buffer positions start at 1, and this order sets the layout: Cool, Water(0), Water(1),
        ' Fogger.
        Dim StartIndex As Integer = 1
        Utilities.ElementConverterA(conv_buf, water_calib.Cool, data_direction, StartIndex)
        Utilities.ElementConverterA(conv_buf, water_calib.Water(0), data_direction, StartIndex)
        Utilities.ElementConverterA(conv_buf, water_calib.Water(1), data_direction, StartIndex)
        Utilities.ElementConverterA(conv_buf, water_calib.Fogger, data_direction, StartIndex)
    End Sub
#End Region

#Region "************************ Preparing Grid for Display *******************"
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.ReadOnly = False
        If Table_Version() = 5 Then
            PrepareGridForDisplay = DisplayDataGridVer5(dg_display)
        End If
    End Function

    Private Function DisplayDataGridVer5(ByRef dg_display As datagridDisplay) As Boolean
        dg_display.TheDataGrid.Columns(0).HeaderText = ""
        dg_display.TheDataGrid.Columns(1).HeaderText = ""
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        ' All four value cells show three decimals, the same precision the 99.999 limit allows.
        dg_display.CellFormat(0, 1) = "{0:0.000}"
        dg_display.CellFormat(1, 1) = "{0:0.000}"
        dg_display.CellFormat(2, 1) = "{0:0.000}"
        dg_display.CellFormat(3, 1) = "{0:0.000}"
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Return True
    End Function
#End Region

#Region "**************************** Convert Data From Structure To DataTable *****************"

    Public Overrides Sub SetRowsAndColsNum()
        If Table_Version() = 5 Then
            ' One row per value; other versions leave the counts unchanged.
            m_intTableTotalRows = 4
            m_intTableTotalColumns = 2
        End If
    End Sub
    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        If Table_Version() = 5 Then UpdateDataGridVer5(dg_table)
    End Sub

    Private Sub UpdateDataGridVer5(ByRef dg_table As datagridTable)
        Dim list_index As New Integer
        For list_index = 0 To m_intTableTotalRows - 1
            ' Labels come from keys built from the row index, PP_service_Water_Com0 through
            ' PP_service_Water_Com3.
            dg_table(list_index, 0) = Language("PP_service_Water_Com" & list_index)
        Next
        ' Rows follow the order Water(0), Water(1), Cool, Fogger, not the buffer order.
        dg_table(0, 1) = water_calib.Water(0)
        dg_table(1, 1) = water_calib.Water(1)
        dg_table(2, 1) = water_calib.Cool
        dg_table(3, 1) = water_calib.Fogger

        ' This snapshot is what ValueValidationVer5 uses to restore a rejected edit.
        UpdateHelpArray(dg_table)
    End Sub
#End Region

#Region "*********************** Updating Structure *******************************"
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
        If Table_Version() = 5 Then UpdateStructVer5(dg_table, dg_display)
    End Sub

    Private Sub UpdateStructVer5(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Cell values convert implicitly to Single, so each cell must hold a number by this point;
        ' validation reverts non-numeric edits.
        water_calib.Water(0) = dg_table(0, 1)
        water_calib.Water(1) = dg_table(1, 1)
        water_calib.Cool = dg_table(2, 1)
        water_calib.Fogger = dg_table(3, 1)
    End Sub
#End Region

#Region "*********************Value Validation************************"
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If Table_Version() = 5 Then ValueValidationVer5(row_num, col_num, dg_table)
    End Sub

	Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		Dim MinValue = 0
		' Declared as Double so the fractional limit 99.999 is kept; MinValue is inferred as
		' Integer.
		Dim MaxValue As Double = 0
		Dim value_to_check = dg_table(row_num, col_num)
		' An emptied cell gets back its last accepted value.
		If value_to_check.ToString = "" Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
			Exit Sub
		End If
		' Failing either the minus check or the numeric check reverts the cell, and And evaluates
		' both checks.
		If Not (Utilities.CheckMinus(value_to_check) And IsNumeric(value_to_check)) Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
		Else
            ' Every row uses the same range: 100 shows the min/max message and is reverted, while
            ' 12.345 is accepted and becomes the new fallback in help_array.
            MinValue = 0
            MaxValue = 99.999
			If Not Utilities.CheckMinMaxValue(value_to_check, MinValue, MaxValue) Then
                Utilities.ShowMinMaxMsg(Language("PB_Message5"), MinValue, MaxValue)
				dg_table(row_num, col_num) = help_array(row_num, col_num)
			Else
				help_array(row_num, col_num) = value_to_check
			End If
		End If
	End Sub
#End Region
End Class
