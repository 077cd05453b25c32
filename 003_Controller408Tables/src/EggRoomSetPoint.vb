' Maps one controller table of egg room alarm set points between a record structure, a two-column
' grid and user edits. The constructor fixes the command ID and record size, and CopyData moves
' the five fields to or from conv_buf in the direction given. ConvertDataFromStructureToDataTable
' fills labels and values, then snapshots the grid with UpdateHelpArray. ValueValidation checks
' each edit against that snapshot (help_array) and range limits, and UpdateStruct reads the
' accepted grid values back into the structure.
Imports Ralsator
Imports ZalviNo
Imports DalnoMex
Imports SolnoLio
Imports System.Math


Public Class EggRoomSetPoint
	Inherits SolnoLio.cPlatinumTable


	''' <summary>
	''' Field order and types here must match the order CopyData walks and the record size taken
	''' with Len.
	''' </summary>
	Private Structure StructEggRoomSetPoint
		Public LowTemperatureAlarm As Single
		Public HighTemperatureAlarm As Single
		Public LowHumidityAlarm As Short
		Public HighHumidityAlarm As Short
		Public AlarmDelay As Short
	End Structure
	Private m_objStruct As StructEggRoomSetPoint
	Public Sub New()
		MyBase.New()
		m_intTableCommandID = 98 ' This is the first byte of the table (Command ID)
		m_intRecordSize = Len(m_objStruct)
	End Sub
	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

		' Each field is converted in declaration order with a shared index.
		Dim index As Integer = 1
		ElementConverterA(conv_buf, m_objStruct.LowTemperatureAlarm, data_direction, index)
		ElementConverterA(conv_buf, m_objStruct.HighTemperatureAlarm, data_direction, index)
		ElementConverterA(conv_buf, m_objStruct.LowHumidityAlarm, data_direction, index)
		ElementConverterA(conv_buf, m_objStruct.HighHumidityAlarm, data_direction, index)
		ElementConverterA(conv_buf, m_objStruct.AlarmDelay, data_direction, index)
	End Sub
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		' Rows 0 and 1 hold the temperatures, so only they show one decimal.
		dg_display.CellFormat(0, 1) = "{0:0.0}"
		dg_display.CellFormat(1, 1) = "{0:0.0}"
		' update column titles
		dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Alarm")
		dg_display.TheDataGrid.Columns(1).HeaderText = ""


		' End updating column titles
		Return True
	End Function
	Public Overrides Sub SetRowsAndColsNum()
		' Sets the table physical size (rows and columns)
		m_intTableTotalColumns = 2
		m_intTableTotalRows = 5
	End Sub
	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		dg_table(0, 0, -1) = Language("PP_LowTemperature")
		dg_table(1, 0, -1) = Language("PP_HighTemperature")
		dg_table(2, 0, -1) = Language("PP_LowHumidity")
		dg_table(3, 0, -1) = Language("PP_HighHumidity")
		dg_table(4, 0, -1) = Language("PP_Delay") & "(" & Language("PP_Minute") & ")"

		' Temperatures pass through TempToView for display; UpdateStruct applies TempToTransmit to
		' turn edited values back.
		dg_table(0, 1, -1) = TempToView(m_objStruct.LowTemperatureAlarm, False)
		dg_table(1, 1, -1) = TempToView(m_objStruct.HighTemperatureAlarm, False)
		dg_table(2, 1, -1) = m_objStruct.LowHumidityAlarm
		dg_table(3, 1, -1) = m_objStruct.HighHumidityAlarm
		dg_table(4, 1, -1) = m_objStruct.AlarmDelay

		' Stores the displayed values so ValueValidation can restore a cell after rejected input.
		UpdateHelpArray(dg_table)

	End Sub
	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		With m_objStruct
			.LowTemperatureAlarm = TempToTransmit(CSng(dg_table(0, 1, -1)))
			.HighTemperatureAlarm = TempToTransmit(CSng(dg_table(1, 1, -1)))
			.LowHumidityAlarm = CShort(dg_table(2, 1, -1))
			.HighHumidityAlarm = CShort(dg_table(3, 1, -1))
			.AlarmDelay = CShort(dg_table(4, 1, -1))
		End With

	End Sub

	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

		Dim minval As Object = 0, maxval As Object = 0

		Dim change_val As Object = dg_table(row_num, col_num, -1)
		' A value that is not numeric or fails CheckMinus is reset to its last accepted value,
		' with no message.
		If Not CheckMinus(change_val) Or Not IsNumeric(change_val) Then

			dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
			Return
		Else

			Select Case row_num
				Case 0


					minval = TempToView(0.2F, False)
					maxval = TempToView(50.0F, False)


					If CheckMinMaxValue(change_val, minval, maxval) Then

						' Keeps low at or below high by raising the high alarm to match, e.g. low
						' 30.0 entered while high is 25.0 makes high 30.0.
						If Val(dg_table(row_num, col_num, -1)) > Val(dg_table(row_num + 1, col_num, -1)) Then
							dg_table(row_num + 1, col_num, -1) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num, -1)))
							' The raised neighbour's snapshot is updated too, so a later revert
							' restores 30.0, not 25.0.
							help_array(row_num + 1, col_num) = change_val
						End If

					End If


				Case 1

					minval = TempToView(0.2F, False)
					maxval = TempToView(50.0F, False)

					If CheckMinMaxValue(change_val, minval, maxval) Then

						' Mirror of row 0: a high below the low alarm pulls the low alarm down to
						' the same value.
						If Val(dg_table(row_num, col_num, -1)) < Val(dg_table(row_num - 1, col_num, -1)) Then
							dg_table(row_num - 1, col_num, -1) = String.Format("{0:0.0}", Val(dg_table(row_num, col_num, -1)))
							help_array(row_num - 1, col_num) = change_val
						End If

					End If


				Case 2

					minval = 0
					maxval = 100

					If CheckMinMaxValue(change_val, minval, maxval) Then

						' Same pairing as rows 0 and 1 for humidity, shown as whole numbers.
						If Val(dg_table(row_num, col_num, -1)) > Val(dg_table(row_num + 1, col_num, -1)) Then
							dg_table(row_num + 1, col_num, -1) = String.Format("{0:0}", Val(dg_table(row_num, col_num, -1)))
							help_array(row_num + 1, col_num) = change_val
						End If

					End If

				Case 3
					minval = 0
					maxval = 100

					If CheckMinMaxValue(change_val, minval, maxval) Then

						If Val(dg_table(row_num, col_num, -1)) < Val(dg_table(row_num - 1, col_num, -1)) Then
							dg_table(row_num - 1, col_num, -1) = String.Format("{0:0}", Val(dg_table(row_num, col_num, -1)))
							help_array(row_num - 1, col_num) = change_val
						End If

					End If

				' The delay has bounds only and no paired row.
				Case 4
					minval = 0
					maxval = 999

			End Select

			' Check the value is legal
			If CheckMinMaxValue(change_val, minval, maxval) = False Then

				' The range is checked again for every row; an out-of-range value shows the limits
				' and is reverted, and paired rows are only adjusted for in-range values.
				ShowMinMaxMsg(Language("PP_Message5"), minval, maxval)
				dg_table(row_num, col_num, -1) = help_array(row_num, col_num)
			Else

				help_array(row_num, col_num) = change_val

			End If

		End If

	End Sub

End Class
