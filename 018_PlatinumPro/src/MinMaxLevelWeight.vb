' Reads, edits and writes back a table whose rows pair a day value with a minimum and maximum
' level and with cold, warm and, on newer tables, medium air-per-weight values. CopyDataForReceive
' unpacks the buffer into a list of row objects, and ConvertDataFromStructureToDataTable shows
' that list in the grid in display units. ValueValidation checks each edited cell against its
' neighbors and against help_array, and UpdateStruct copies the grid back so CopyDataForTransmit
' can pack the list in the same field order. The medium value is exchanged whenever Table_Version
' is above 1, but is shown and edited only when the curve point setting is also kp3Speed.
' InitializeTable must run before SetRowsAndColsNum, because it sets the row count.
Imports System.Windows.Forms
Imports DalnoMex
Imports ZalviNo

Public Class MinMaxLevelWeight
	Inherits cPlatinumProTable
	''' <summary>
	''' Row count: 10 by default, raised to 30 by InitializeTable on memory version 16 or later.
	''' </summary>
	Dim NUMBER_OF_TABLE_ROWS As Short = 10
	Private m_listObjMinMaxLevel As New List(Of MinMaxLevelWeight_Struct)
	Private set_button As Object
	''' <summary>
	''' Shared working row: each copy and display method points it at the row being processed, and
	''' CopyDataForTransmit also takes its size for the starting offset.
	''' </summary>
	Private m_objMinMaxLevel As MinMaxLevelWeight_Struct
	Private my_dt As datagridTable
	''' <summary>
	''' Upper bound for both level columns, set in InitializeTable.
	''' </summary>
	Private MAX_LEVEL As Byte
	''' <summary>
	''' Added to one row's size to give the first byte read: the buffer's index 1, past the first
	''' row the controller sends ahead of the table.
	''' </summary>
	Private m_int_extra_size As Integer = 1
	''' <summary>
	''' One table row. In the buffer the fields go min, max, Day, cold, [medium], warm, while the
	''' grid shows Day, min, cold, [medium], warm, max.
	''' </summary>
	Private Class MinMaxLevelWeight_Struct
		Public min, max As Byte
		Public Day As Short
		Public MinAirPerKgCold As Single
		Public MinAirPerKgWarm As Single
	End Class
	''' <summary>
	''' Row layout for Table_Version above 1, adding the medium value that sits between cold and
	''' warm in the buffer.
	''' </summary>
	Private Class MinMaxLevelWeight_Struct_Ver2
		Inherits MinMaxLevelWeight_Struct
		Public MinAirMid As Single
	End Class

	Public Sub New()
		m_intTableCommandID = 154
		_ShowColumnsHeader = True
		enable_send_to = True
	End Sub
	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		m_strTableCaption = Language("MinMaxLevelByWeightCaption")

		' The row count depends on the memory version and is fixed here, before SetRowsAndColsNum
		' and the copy loops read it.
		If m_intMemoryVersion >= 16 Then
			NUMBER_OF_TABLE_ROWS = 30
		End If
		MAX_LEVEL = 30
	End Sub

	Protected Overrides Sub CopyDataForReceive()
		Dim lng_buff_size As Integer
		For i As Integer = 0 To NUMBER_OF_TABLE_ROWS - 1
			' Ver2 is built by default so the cast at the medium field holds for any version above
			' 1; version 1 swaps in the shorter layout.
			m_objMinMaxLevel = New MinMaxLevelWeight_Struct_Ver2
			If Table_Version = 1 Then
				m_objMinMaxLevel = New MinMaxLevelWeight_Struct
			End If
			' The offset is set only on the first row; the same variable is then passed to every
			' later field and row and is never reset inside the loop.
			If i = 0 Then
				lng_buff_size = Utilities.sizeof(m_objMinMaxLevel) + m_int_extra_size
			End If
			ElementConverterA(conv_buf, m_objMinMaxLevel.min, m_enumDataDirection, lng_buff_size)
			ElementConverterA(conv_buf, m_objMinMaxLevel.max, m_enumDataDirection, lng_buff_size)
			ElementConverterA(conv_buf, m_objMinMaxLevel.Day, m_enumDataDirection, lng_buff_size)
			ElementConverterA(conv_buf, m_objMinMaxLevel.MinAirPerKgCold, m_enumDataDirection, lng_buff_size)

			' The medium value is read only for versions above 1, between cold and warm, matching
			' the transmit order.
			If Table_Version > 1 Then
				ElementConverterA(conv_buf, CType(m_objMinMaxLevel, MinMaxLevelWeight_Struct_Ver2).MinAirMid, m_enumDataDirection, lng_buff_size)
			End If

			ElementConverterA(conv_buf, m_objMinMaxLevel.MinAirPerKgWarm, m_enumDataDirection, lng_buff_size)
			' The list is not cleared here, so received rows are appended to any rows it already
			' holds.
			m_listObjMinMaxLevel.Add(m_objMinMaxLevel)
			DisposeObject(m_objMinMaxLevel)
		Next
	End Sub

	Protected Overrides Sub CopyDataForTransmit()
		Dim lng_buff_size As Integer
		' Fields are written in the same order as the receive loop so the buffer layout matches;
		' the direction argument is the literal 0 rather than m_enumDataDirection.
		For i As Integer = 0 To m_listObjMinMaxLevel.Count - 1
			If i = 0 Then
				' The offset is taken before the first row is loaded below, so it uses the size of
				' whatever object m_objMinMaxLevel holds at that moment.
				lng_buff_size = Utilities.sizeof(m_objMinMaxLevel) + m_int_extra_size
			End If
			m_objMinMaxLevel = m_listObjMinMaxLevel(i)
			ElementConverterA(conv_buf, m_objMinMaxLevel.min, 0, lng_buff_size)
			ElementConverterA(conv_buf, m_objMinMaxLevel.max, 0, lng_buff_size)
			ElementConverterA(conv_buf, m_objMinMaxLevel.Day, 0, lng_buff_size)
			ElementConverterA(conv_buf, m_objMinMaxLevel.MinAirPerKgCold, 0, lng_buff_size)

			If Table_Version > 1 Then
				ElementConverterA(conv_buf, CType(m_objMinMaxLevel, MinMaxLevelWeight_Struct_Ver2).MinAirMid, 0, lng_buff_size)
			End If

			ElementConverterA(conv_buf, m_objMinMaxLevel.MinAirPerKgWarm, 0, lng_buff_size)
		Next
	End Sub
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Dim i, j As Integer
		j = 0
		' This header order must match the fixed column indices used by UpdateStruct and
		' ValueValidation.
		dg_display.TheDataGrid.Columns(increase(j)).HeaderText = Language("PP_Day")
		dg_display.TheDataGrid.Columns(increase(j)).HeaderText = Language("MinLevel")
		dg_display.TheDataGrid.Columns(increase(j)).HeaderText = Language("MinMaxLevelAirPerCold") & " " & Language("PP_Weight_Unit" & Val(weight_unit))
		If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
			dg_display.TheDataGrid.Columns(increase(j)).HeaderText = "<-- -->"
		End If
		dg_display.TheDataGrid.Columns(increase(j)).HeaderText = Language("MinMaxLevelAirPerWarm") & " " & Language("PP_Weight_Unit" & Val(weight_unit))
		dg_display.TheDataGrid.Columns(increase(j)).HeaderText = Language("MaxLevel")
		' Columns 2 and 3 are cold and medium with kp3, or cold and warm without it; the kp3 case
		' adds column 4 so that warm also gets one decimal.
		dg_display.ColumnFormat(2) = "{0:0.0}"
		dg_display.ColumnFormat(3) = "{0:0.0}"
		If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
			dg_display.ColumnFormat(4) = "{0:0.0}"
		End If
		' Relies on SetRowsAndColsNum having set the column count first.
		For i = 0 To m_intTableTotalColumns - 1
			dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
		Next
		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		' Day, min level, cold, warm and max level; medium adds a sixth. With Table_Version 2 and
		' another curve point there are 5 columns, and MinAirMid keeps its received value because
		' no cell writes it.
		m_intTableTotalColumns = 5
		If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
			m_intTableTotalColumns += 1
		End If
		m_intTableTotalRows = NUMBER_OF_TABLE_ROWS
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Dim i As Integer
		Dim k As Integer = 0
		For i = 0 To m_listObjMinMaxLevel.Count - 1
			k = 0
			m_objMinMaxLevel = m_listObjMinMaxLevel(i)
			dg_table.AddData(m_objMinMaxLevel.Day, i, increase(k))
			dg_table.AddData(m_objMinMaxLevel.min, i, increase(k))
			' Air values are converted to display units and formatted to two decimals.
			dg_table.AddData(AirWeightConvertor(m_objMinMaxLevel.MinAirPerKgCold, DataDirection.ToDisplay, "{0:0.00}"), i, increase(k))
			If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
				dg_table.AddData(AirWeightConvertor(CType(m_objMinMaxLevel, MinMaxLevelWeight_Struct_Ver2).MinAirMid, DataDirection.ToDisplay, "{0:0.00}"), i, increase(k))
			End If
			dg_table.AddData(AirWeightConvertor(m_objMinMaxLevel.MinAirPerKgWarm, DataDirection.ToDisplay, "{0:0.00}"), i, increase(k))
			dg_table.AddData(m_objMinMaxLevel.max, i, k)
		Next
		' Called after every row is filled, because ValueValidation restores rejected cells from
		' help_array.
		UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		Dim i As Integer
		For i = 0 To m_listObjMinMaxLevel.Count - 1
			' Cells are read by fixed index: max level sits at column 5 with the medium column and
			' at 4 without, matching SetRowsAndColsNum.
			m_listObjMinMaxLevel(i).Day = dg_table(i, 0)
			m_listObjMinMaxLevel(i).min = dg_table(i, 1)
			' Converted back from display units to memory units.
			m_listObjMinMaxLevel(i).MinAirPerKgCold = AirWeightConvertor(dg_table(i, 2), DataDirection.ToMemory)
			If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
				CType(m_listObjMinMaxLevel(i), MinMaxLevelWeight_Struct_Ver2).MinAirMid = AirWeightConvertor(dg_table(i, 3), DataDirection.ToMemory)
				m_listObjMinMaxLevel(i).MinAirPerKgWarm = AirWeightConvertor(dg_table(i, 4), DataDirection.ToMemory)
				m_listObjMinMaxLevel(i).max = dg_table(i, 5)
			Else
				m_listObjMinMaxLevel(i).MinAirPerKgWarm = AirWeightConvertor(dg_table(i, 3), DataDirection.ToMemory)
				m_listObjMinMaxLevel(i).max = dg_table(i, 4)
			End If
		Next

	End Sub
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		'***********************************************
		'**General Variables for value validation
		'***********************************************
		Dim min, max, cellValue As Object
		Dim i As Integer = 0
		cellValue = dg_table(row_num, col_num)
		min = 0
		max = 0
		' An empty cell gets its last accepted value back instead of storing a blank.
		If cellValue.ToString = "" Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
		Else
			' A cell that fails either check is restored and the method stops, with no message.
			If (Utilities.CheckMinus(cellValue) = False) Or (IsNumeric(cellValue) = False) Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
				Exit Sub
			End If
			Select Case col_num

				Case 0
					'***********************************************************
					'**Will update according to fit table
					'***********************************************************
					Select Case MemoryVersion
						' The day's lower bound is 0 for memory versions 1 to 21 and -7 on later
						' ones; the upper bound is 999.
						Case 1 To 21
							min = 0
						Case Else
							min = -7

					End Select
					max = 999
					If CheckMinMaxValue(cellValue, min, max) Then

						' A day of 0 clears the row: every other column is zeroed in both the grid
						' and help_array.
						If Val(dg_table(row_num, col_num)) = 0 Then 'delete row

							For i = 1 To m_intTableTotalColumns - 1
								dg_table(row_num, i) = 0
								help_array(row_num, i) = 0
							Next i
						Else
							' A nonzero day on any row after the first copies the previous row's
							' other columns over this row's; row 0 keeps its own values.
							If row_num > 0 Then
								For i = 1 To m_intTableTotalColumns - 1
									dg_table(row_num, i) = dg_table(row_num - 1, i)
									help_array(row_num, i) = dg_table(row_num, i)
								Next i
							End If
						End If
					Else
						Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
						dg_table(row_num, col_num) = help_array(row_num, col_num)
					End If
				Case 1
					min = 1
					max = MAX_LEVEL
					' Index of the max level column, which shifts right when the medium column is
					' shown.
					Dim maxLevelCol As Integer = 4
					If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
						maxLevelCol = 5
					End If
					If CheckMinMaxValue(cellValue, min, max) Then
						' Keeps min at or below max. Example: entering min 12 while max is 8 sets
						' max to 12 in both the grid and help_array.
						If Val(cellValue) > Val(dg_table(row_num, maxLevelCol)) Then
							dg_table(row_num, maxLevelCol) = dg_table(row_num, col_num)
							help_array(row_num, maxLevelCol) = dg_table(row_num, col_num)
							help_array(row_num, col_num) = dg_table(row_num, col_num)
						Else
							help_array(row_num, col_num) = dg_table(row_num, col_num)
						End If
					Else
						Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
						dg_table(row_num, col_num) = help_array(row_num, col_num)
					End If

				Case 2

					' The fixed bounds 0.4 and 99.9 are converted to display units so they compare
					' with the values shown.
					min = AirWeightConvertor(0.4, DataDirection.ToDisplay, "{0:0.0}")
					max = AirWeightConvertor(99.9, DataDirection.ToDisplay, "{0:0.0}")
					If CheckMinMaxValue(cellValue, min, max) = False Then
						Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
						dg_table(row_num, col_num) = help_array(row_num, col_num)
					Else
						' If cold exceeds the next column (medium with kp3, warm otherwise), that
						' column is raised to it, so cold 5.0 over 3.0 makes the next column 5.0.
						' Only that one column changes; nothing further right is adjusted.
						If cellValue > Val(dg_table(row_num, col_num + 1)) Then
							dg_table(row_num, col_num + 1) = cellValue
							help_array(row_num, col_num + 1) = cellValue
						End If

						help_array(row_num, col_num) = cellValue
					End If
				Case Else
					' With the medium column shown, warm and max level each sit one index later.
					If (Table_Version > 1) And (m_objProgramSetup.CurvePoint = CurvePoint.kp3Speed) Then 'extra column for medium speed ('KP3)
						Select Case col_num 'one column later than in V1
							Case 3
								' Medium is bounded by cold on its left and warm on its right.
								min = dg_table(row_num, col_num - 1)
								max = dg_table(row_num, col_num + 1)
								If CheckMinMaxValue(cellValue, min, max) = False Then
									Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
									dg_table(row_num, col_num) = help_array(row_num, col_num)
								Else
									help_array(row_num, col_num) = cellValue
								End If
							Case 4 'Warm speed
								' Warm must be at least medium, with the converted 99.9 as its
								' ceiling.
								min = dg_table(row_num, col_num - 1)
								max = AirWeightConvertor(99.9, DataDirection.ToDisplay, "{0:0.0}")
								If CheckMinMaxValue(cellValue, min, max) = False Then
									Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
									dg_table(row_num, col_num) = help_array(row_num, col_num)
								Else
									help_array(row_num, col_num) = cellValue
								End If
							Case 5
								' Max level runs from the row's min level up to MAX_LEVEL; a value
								' below min is reset to min.
								min = dg_table(row_num, 1)
								max = MAX_LEVEL
								If CheckMinMaxValue(cellValue, min, max) Then
									If cellValue < Val(dg_table(row_num, 1)) Then
										dg_table(row_num, col_num) = dg_table(row_num, 1)
										help_array(row_num, col_num) = dg_table(row_num, col_num)
									Else
										help_array(row_num, col_num) = dg_table(row_num, col_num)
									End If
								Else
									Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
									dg_table(row_num, col_num) = help_array(row_num, col_num)

								End If
						End Select
					Else
						Select Case col_num
							Case 3
								' Without the medium column, warm is bounded below by cold.
								min = dg_table(row_num, col_num - 1)
								max = AirWeightConvertor(99.9, DataDirection.ToDisplay, "{0:0.0}")
								If CheckMinMaxValue(cellValue, min, max) = False Then
									Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
									dg_table(row_num, col_num) = help_array(row_num, col_num)
								Else
									help_array(row_num, col_num) = cellValue
								End If
							Case 4
								' Max level runs from the row's min level up to MAX_LEVEL, as in
								' the kp3 branch.
								min = dg_table(row_num, 1)
								max = MAX_LEVEL
								If CheckMinMaxValue(cellValue, min, max) Then
									If cellValue < Val(dg_table(row_num, 1)) Then
										dg_table(row_num, col_num) = dg_table(row_num, 1)
										help_array(row_num, col_num) = dg_table(row_num, col_num)
									Else
										help_array(row_num, col_num) = dg_table(row_num, col_num)
									End If
								Else
									Utilities.ShowMinMaxMsg(Language("PB_Message5"), min, max)
									dg_table(row_num, col_num) = help_array(row_num, col_num)

								End If
						End Select
					End If
			End Select


		End If
	End Sub
	''' <summary>
	''' Finds the set button. It first tries item "btnSet" in "ToolStrip1" two parent levels above
	''' the grid, then falls back to control "cmdSetPoint" on the grid's direct parent. An exception
	''' from a missing parent or a failed cast counts as not found, and set_button stays Nothing if
	''' both lookups fail.
	''' </summary>
	Private Sub SetTheSetPointButton(ByVal dg_display As datagridDisplay)

		Try
			set_button = CType(dg_display.TheDataGrid.Parent.Parent.Controls("ToolStrip1"), ToolStrip).Items("btnSet")
		Catch ex As Exception
			set_button = Nothing
		End Try
		' Also reached when the first lookup raises no exception but returns Nothing.
		If set_button Is Nothing Then
			Try
				set_button = CType(dg_display.TheDataGrid.Parent.Controls("cmdSetPoint"), Button)
			Catch ex As Exception
				set_button = Nothing
			End Try
		End If
	End Sub
End Class
