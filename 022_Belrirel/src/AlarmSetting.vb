' Converts one alarm-settings record between a byte buffer, a settings structure and a two-column
' grid, and handles only table version 6. InitializeTable finds the related Sys_Alarm_Setting
' object, and its Advanced flag sets the row count (14 or 45). The same flag decides which rows
' are formatted as headers, filled and read back. CopyData moves the structure to or from
' conv_buf, ConvertDataFromStructureToDataTable fills the grid from it, and UpdateStruct writes
' edited cells back, restoring the earlier values if a conversion fails. InitializeTable must run
' before the row-count, display and update methods, because they read m_objSys_Alarm_Setting and
' would throw on Nothing.
Imports SolnoLio.cTable
Imports DalnoMex.Utilities
Imports System.Runtime.InteropServices

Partial Public Class AlarmSetting
	Inherits cTable
	''' <summary>
	''' Set by InitializeTable. Its SysAlarmSetting.Advanced value switches between the short 14-row
	''' table and the full 45-row table.
	''' </summary>
	Private m_objSys_Alarm_Setting As Sys_Alarm_Setting
	''' <summary>
	''' The working copy of the settings in transmitted form. CopyData, the grid fill and
	''' UpdateStruct all share it. Dry_Alarm_Relay uses indexes 0 to 3 and Scales_Fault uses indexes
	''' 0 and 1.
	''' </summary>
	Private alarm_set_comm As alarm_set_comm_Struct
	Public Sub New()
		m_intTableCommandID = 51
		_ShowColumnsHeader = False  'GNRC_SettingShowColumnsHeader
		m_strTableName = "Menu_3_5P"
		alarm_set_comm.Initialize()
		enable_send_to = True
	End Sub

	''' <summary>
	''' Loops over the related objects and keeps the one whose runtime type name is
	''' Sys_Alarm_Setting. If several match, the last one wins; if none match, the field stays
	''' Nothing.
	''' </summary>
	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		For i As Integer = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects(i).GetType().Name
				Case "Sys_Alarm_Setting"
					m_objSys_Alarm_Setting = _RelatedObjects(i)
			End Select
		Next
	End Sub

	''' <summary>
	''' Versions other than 6 leave both the buffer and the structure untouched.
	''' </summary>
	Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
		If (Table_Version = 6) Then
			CopyDataVer6(data_direction)
		End If
	End Sub

	Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
		' Every call receives this same cursor variable, so the order of the calls below fixes
		' where each field lies in conv_buf. Inserting or reordering a field shifts every later
		' field. The buffer order differs from the grid row order.
		Dim current_conv_byte As Integer = 1
		Try
			ElementConverter(conv_buf, alarm_set_comm.Alarm_Snooze, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Alarm_test_day, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Feed_OverFlow_Delay_min, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Feed_OverFlow_Relay, data_direction, current_conv_byte, IsBigEndian)

			ElementConverter(conv_buf, alarm_set_comm.OverFlow_Light, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.OverFlow_Delay, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.OverFlow_ExDelay, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Shortage_Light, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Shortage_Delay, data_direction, current_conv_byte, IsBigEndian)

			ElementConverter(conv_buf, alarm_set_comm.Dry_Alarm_Relay(0), data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Dry_Alarm_Relay(1), data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Dry_Alarm_Relay(2), data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Dry_Alarm_Relay(3), data_direction, current_conv_byte, IsBigEndian)
			' Dummy has no grid row. It is converted only so the fields after it stay in their
			' buffer positions.
			ElementConverter(conv_buf, alarm_set_comm.Dummy, data_direction, current_conv_byte, IsBigEndian)

			ElementConverter(conv_buf, alarm_set_comm.Alarm_Delay, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Alarm_Test_Begin, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Alarm_Test_Sec, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Dry_Alarm_Delay, data_direction, current_conv_byte, IsBigEndian)

			ElementConverter(conv_buf, alarm_set_comm.Low_Feed_Begin, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Low_Feed_End, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Day1_Curve, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Day2_Curve, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Shortage_Begin, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Shortage_End, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Scales_Fault(0), data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Scales_Fault(1), data_direction, current_conv_byte, IsBigEndian)

			ElementConverter(conv_buf, alarm_set_comm.OverFlow_At1, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.OverFlow_At2, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.OverFlow_At_Night, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Shortage, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Low_Feed_1, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Low_Feed_2, data_direction, current_conv_byte, IsBigEndian)

			ElementConverter(conv_buf, alarm_set_comm.Circuit_Temp, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Sens_Low_Alarm_Diff, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Sens_High_Alarm_Diff, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Sens_Low_Temp_Limit, data_direction, current_conv_byte, IsBigEndian)
			ElementConverter(conv_buf, alarm_set_comm.Sens_high_Temp_Limit, data_direction, current_conv_byte, IsBigEndian)

		Catch ex As Exception
			' The error is shown but not rethrown, so CopyData returns normally. Fields converted
			' before the failing one have already moved.
			MessageBox.Show(ex.Message, "BirdInventory::CopyDataVer1")
		End Try
	End Sub

	''' <summary>
	''' For any version other than 6 no Return runs, so the function yields the Boolean default,
	''' False.
	''' </summary>
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
		If (Table_Version = 6) Then
			Return DisplayDataGridVer6(dg_display)
		Else
		End If
	End Function

	Private Function DisplayDataGridVer6(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
		' Column 0 holds the row labels, so it is made read-only. Only column 1 can be edited.
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
		dg_display.TheDataGrid.Columns(0).ReadOnly = True

		' Rows 2, 7 and 11 are section headers. UpdateDataGridVer6 writes an empty string into
		' their value cells.
		dg_display.SetRowAsHeader(2, 0)
		dg_display.SetRowAsHeader(7, 0)
		dg_display.SetRowAsHeader(11, 0)

		' Row 9 becomes a combo with eight day entries, PPE_Day0 to PPE_Day7, one added per
		' assignment. It matches the grid fill, so a stored Alarm_test_day of 3 shows the PPE_Day3
		' text.
		dg_display.CellPresentation(9, 1) = New DataGridViewComboBoxCell
		For i = 0 To 7
			dg_display.ComboCellList(9, 1) = Language("PPE_Day" & i)
		Next
		dg_display.CellFormat(0, 1) = "{0:0}"
		dg_display.CellFormat(1, 1) = "{0:0}"
		' Rows 3 to 6 show temperature limits and differences with one decimal.
		dg_display.CellFormat(3, 1) = "{0:0.0}"
		dg_display.CellFormat(4, 1) = "{0:0.0}"
		dg_display.CellFormat(5, 1) = "{0:0.0}"
		dg_display.CellFormat(6, 1) = "{0:0.0}"
		dg_display.CellFormat(8, 1) = "{0:00:00}"
		dg_display.CellFormat(10, 1) = "{0:0}"
		dg_display.CellFormat(12, 1) = "{0:0}"


		' The three entries line up with Feed_OverFlow_Relay values 0 to 2, which the grid fill
		' turns into PPE_Feeder_Off_Combo0 to PPE_Feeder_Off_Combo2.
		dg_display.CellPresentation(13, 1) = New DataGridViewComboBoxCell
		dg_display.ComboCellList(13, 1) = Language("PPE_Feeder_Off_Combo0")
		dg_display.ComboCellList(13, 1) = Language("PPE_Feeder_Off_Combo1")
		dg_display.ComboCellList(13, 1) = Language("PPE_Feeder_Off_Combo2")

		' Rows 14 and up exist only in the 45-row layout, so they are configured only when
		' Advanced is 1. The header rows here are the ones the grid fill leaves empty.
		If (m_objSys_Alarm_Setting.SysAlarmSetting.Advanced = 1) Then
			dg_display.SetRowAsHeader(14, 0)
			dg_display.SetRowAsHeader(19, 0)
			dg_display.SetRowAsHeader(28, 0)
			dg_display.SetRowAsHeader(34, 0)
			dg_display.SetRowAsHeader(37, 0)
			dg_display.SetRowAsHeader(43, 0)


			' Yes/no combos for OverFlow_Light (row 20) and Shortage_Light (row 31). A stored 0 or
			' 1 selects PPE_Combo_Yes_No0 or PPE_Combo_Yes_No1.
			dg_display.CellPresentation(20, 1) = New DataGridViewComboBoxCell
			dg_display.ComboCellList(20, 1) = Language("PPE_Combo_Yes_No0")
			dg_display.ComboCellList(20, 1) = Language("PPE_Combo_Yes_No1")

			dg_display.CellPresentation(31, 1) = New DataGridViewComboBoxCell
			dg_display.ComboCellList(31, 1) = Language("PPE_Combo_Yes_No0")
			dg_display.ComboCellList(31, 1) = Language("PPE_Combo_Yes_No1")

			' These rows show values stored in tenths and divided by 10 for display, so one
			' decimal shows the full stored precision.
			dg_display.CellFormat(22, 1) = "{0:0.0}"
			dg_display.CellFormat(24, 1) = "{0:0.0}"
			dg_display.CellFormat(25, 1) = "{0:0.0}"
			dg_display.CellFormat(32, 1) = "{0:0.0}"

			dg_display.CellFormat(44, 1) = "{0:0.0}"

			dg_display.CellFormat(15, 1) = "{0:00:00}"
			dg_display.CellFormat(16, 1) = "{0:00:00}"
			dg_display.CellFormat(29, 1) = "{0:00:00}"
			dg_display.CellFormat(30, 1) = "{0:00:00}"
			dg_display.CellFormat(35, 1) = "{0:00:00}"
			dg_display.CellFormat(36, 1) = "{0:00:00}"
		End If

		Return True
	End Function

	''' <summary>
	''' With Advanced = 0 the table has rows 0 to 13. Otherwise it has rows 0 to 44, the highest
	''' being the circuit temperature row.
	''' </summary>
	Public Overrides Sub SetRowsAndColsNum()
		If (Table_Version = 6) Then
			m_intTableTotalColumns = 2
			If (m_objSys_Alarm_Setting.SysAlarmSetting.Advanced = 0) Then
				m_intTableTotalRows = 14
			Else
				m_intTableTotalRows = 45
			End If
		End If
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
		If (Table_Version = 6) Then
			UpdateDataGridVer6(dg_table)
		End If
	End Sub
	Private Sub UpdateDataGridVer6(ByRef dg_table As DalnoMex.datagridTable)
		Try
			Dim I As Integer
			' Labels come from PPE_AlarmSet0 upward, one per row. The loop bound follows
			' m_intTableTotalRows, so SetRowsAndColsNum must already have run for the current
			' Advanced value.
			For I = 0 To m_intTableTotalRows - 1
				dg_table(I, 0) = Language("PPE_AlarmSet" & I)
			Next
			'General Struct
			dg_table(0, 1) = alarm_set_comm.Alarm_Delay
			dg_table(1, 1) = alarm_set_comm.Alarm_Snooze
			dg_table(2, 1) = ""
			' TempToView and DiffToView turn stored values into display units. UpdateStructVer6
			' reverses them with TempToTransmit and DiffToTransmit.
			dg_table(3, 1) = TempToView(alarm_set_comm.Sens_Low_Temp_Limit, False)
			dg_table(4, 1) = TempToView(alarm_set_comm.Sens_high_Temp_Limit, False)
			dg_table(5, 1) = DiffToView(alarm_set_comm.Sens_Low_Alarm_Diff)
			dg_table(6, 1) = DiffToView(alarm_set_comm.Sens_High_Alarm_Diff)
			dg_table(7, 1) = ""
			dg_table(8, 1) = FromNumToTime(alarm_set_comm.Alarm_Test_Begin)
			dg_table(9, 1) = Language("PPE_Day" & alarm_set_comm.Alarm_test_day)
			dg_table(10, 1) = alarm_set_comm.Alarm_Test_Sec
			dg_table(11, 1) = ""
			dg_table(12, 1) = alarm_set_comm.Feed_OverFlow_Delay_min
			dg_table(13, 1) = Language("PPE_Feeder_Off_Combo" & alarm_set_comm.Feed_OverFlow_Relay)

			If m_objSys_Alarm_Setting.SysAlarmSetting.Advanced = 1 Then
				dg_table(14, 1) = ""
				dg_table(15, 1) = FromNumToTime(alarm_set_comm.Low_Feed_Begin)
				dg_table(16, 1) = FromNumToTime(alarm_set_comm.Low_Feed_End)
				dg_table(17, 1) = alarm_set_comm.Low_Feed_1
				dg_table(18, 1) = alarm_set_comm.Low_Feed_2

				dg_table(19, 1) = ""
				dg_table(20, 1) = Language("PPE_Combo_Yes_No" & alarm_set_comm.OverFlow_Light)
				dg_table(21, 1) = alarm_set_comm.Day1_Curve
				' OverFlow_At1, OverFlow_At2, OverFlow_At_Night and Shortage are kept in tenths. A
				' stored 125 shows as 12.5, and UpdateStructVer6 multiplies by 10 to store it
				' back.
				dg_table(22, 1) = alarm_set_comm.OverFlow_At1 / 10.0
				dg_table(23, 1) = alarm_set_comm.Day2_Curve
				dg_table(24, 1) = alarm_set_comm.OverFlow_At2 / 10.0
				dg_table(25, 1) = alarm_set_comm.OverFlow_At_Night / 10.0
				dg_table(26, 1) = alarm_set_comm.OverFlow_Delay
				dg_table(27, 1) = alarm_set_comm.OverFlow_ExDelay

				dg_table(28, 1) = ""
				dg_table(29, 1) = FromNumToTime(alarm_set_comm.Shortage_Begin)
				dg_table(30, 1) = FromNumToTime(alarm_set_comm.Shortage_End)
				dg_table(31, 1) = Language("PPE_Combo_Yes_No" & alarm_set_comm.Shortage_Light)
				dg_table(32, 1) = alarm_set_comm.Shortage / 10.0
				dg_table(33, 1) = alarm_set_comm.Shortage_Delay

				dg_table(34, 1) = ""
				dg_table(35, 1) = FromNumToTime(alarm_set_comm.Scales_Fault(0))
				dg_table(36, 1) = FromNumToTime(alarm_set_comm.Scales_Fault(1))

				dg_table(37, 1) = ""
				dg_table(38, 1) = alarm_set_comm.Dry_Alarm_Relay(0)
				dg_table(39, 1) = alarm_set_comm.Dry_Alarm_Relay(1)
				dg_table(40, 1) = alarm_set_comm.Dry_Alarm_Relay(2)
				dg_table(41, 1) = alarm_set_comm.Dry_Alarm_Relay(3)
				dg_table(42, 1) = alarm_set_comm.Dry_Alarm_Delay

				dg_table(43, 1) = ""
				dg_table(44, 1) = TempToView(alarm_set_comm.Circuit_Temp, False)
			End If
			' Runs only after every value cell is filled, so it sees the final contents of the
			' table.
			UpdateHelpArray(dg_table)
		Catch ex As Exception
			' Errors are shown and swallowed, so some rows may stay unfilled without the caller
			' knowing.
			MessageBox.Show(ex.Message, "BirdInventory::UpdateDataGridVer1")
		End Try
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		If (Table_Version = 6) Then
			' A snapshot taken before any cell is read back. The two arrays are cloned separately
			' because UpdateStructVer6 writes into their elements.
			Dim saved As alarm_set_comm_Struct = alarm_set_comm
			saved.Dry_Alarm_Relay = alarm_set_comm.Dry_Alarm_Relay.Clone()
			saved.Scales_Fault = alarm_set_comm.Scales_Fault.Clone()
			Try
				UpdateStructVer6(dg_table, dg_display)
			Catch
				' Restores the snapshot and sets AbortTransmit, so the caller knows the structure
				' holds the earlier values and not the edited ones.
				alarm_set_comm = saved
				AbortTransmit = True
			End Try
		Else
		End If
	End Sub
	''' <summary>
	''' Reads edited values from dg_display, not from dg_table, and skips the header rows.
	''' </summary>
	Private Sub UpdateStructVer6(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
		Try
			' If a cast throws (for example, a value over 255 going to a Byte), the fields
			' assigned before it keep their new values and the rest keep their old ones, until
			' UpdateStruct restores the earlier values.
			alarm_set_comm.Alarm_Delay = CShort(dg_display(0, 1))
			alarm_set_comm.Alarm_Snooze = CByte(dg_display(1, 1))
			alarm_set_comm.Sens_Low_Temp_Limit = TempToTransmit(CSng(dg_display(3, 1)))
			alarm_set_comm.Sens_high_Temp_Limit = TempToTransmit(CSng(dg_display(4, 1)))
			alarm_set_comm.Sens_Low_Alarm_Diff = DiffToTransmit(CSng(dg_display(5, 1)))
			alarm_set_comm.Sens_High_Alarm_Diff = DiffToTransmit(CSng(dg_display(6, 1)))
			alarm_set_comm.Alarm_Test_Begin = FromTimeToNum(CStr(dg_display(8, 1)))
			alarm_set_comm.Alarm_test_day = CByte(dg_display(9, 1))
			alarm_set_comm.Alarm_Test_Sec = CShort(dg_display(10, 1))
			alarm_set_comm.Feed_OverFlow_Delay_min = CByte(dg_display(12, 1))
			alarm_set_comm.Feed_OverFlow_Relay = CByte(dg_display(13, 1))
			If m_objSys_Alarm_Setting.SysAlarmSetting.Advanced = 1 Then
				alarm_set_comm.Low_Feed_Begin = FromTimeToNum(CStr(dg_display(15, 1)))
				alarm_set_comm.Low_Feed_End = FromTimeToNum(CStr(dg_display(16, 1)))
				alarm_set_comm.Low_Feed_1 = CUShort(dg_display(17, 1))
				alarm_set_comm.Low_Feed_2 = CUShort(dg_display(18, 1))

				alarm_set_comm.OverFlow_Light = CByte(dg_display(20, 1))
				alarm_set_comm.Day1_Curve = CShort(dg_display(21, 1))
				' Converts display tenths back to stored form: 12.5 becomes 125. CUShort rounds
				' any extra decimals, so 12.34 becomes 123, and a negative entry throws an
				' OverflowException.
				alarm_set_comm.OverFlow_At1 = CUShort(dg_display(22, 1) * 10)
				alarm_set_comm.Day2_Curve = CShort(dg_display(23, 1))
				alarm_set_comm.OverFlow_At2 = CUShort(dg_display(24, 1) * 10)

				alarm_set_comm.OverFlow_At_Night = CUShort(dg_display(25, 1) * 10)
				alarm_set_comm.OverFlow_Delay = CByte(dg_display(26, 1))
				alarm_set_comm.OverFlow_ExDelay = CByte(dg_display(27, 1))

				alarm_set_comm.Shortage_Begin = FromTimeToNum(CStr(dg_display(29, 1)))
				alarm_set_comm.Shortage_End = FromTimeToNum(CStr(dg_display(30, 1)))
				alarm_set_comm.Shortage_Light = CByte(dg_display(31, 1))
				alarm_set_comm.Shortage = CUShort(dg_display(32, 1) * 10)
				alarm_set_comm.Shortage_Delay = CByte(dg_display(33, 1))

				' Both scale-fault entries are times, converted the same way as the other time
				' rows.
				alarm_set_comm.Scales_Fault(0) = FromTimeToNum(CStr(dg_display(35, 1)))
				alarm_set_comm.Scales_Fault(1) = FromTimeToNum(CStr(dg_display(36, 1)))

				alarm_set_comm.Dry_Alarm_Relay(0) = CByte(dg_display(38, 1))
				alarm_set_comm.Dry_Alarm_Relay(1) = CByte(dg_display(39, 1))
				alarm_set_comm.Dry_Alarm_Relay(2) = CByte(dg_display(40, 1))
				alarm_set_comm.Dry_Alarm_Relay(3) = CByte(dg_display(41, 1))
				alarm_set_comm.Dry_Alarm_Delay = CShort(dg_display(42, 1))

				alarm_set_comm.Circuit_Temp = TempToTransmit(CSng(dg_display(44, 1)))

			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message, "AlarmSetting::UpdateStructVer2")
			' The rethrow, after the message, lets UpdateStruct's Catch restore the snapshot and
			' set AbortTransmit.
			Throw
		End Try
	End Sub

	''' <summary>
	''' Checks edited cells only for version 6; other versions accept any value.
	''' </summary>
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As DalnoMex.datagridTable)
		If (Table_Version = 6) Then
			ValueValidationVer6(row_num, col_num, dg_table)
		End If
	End Sub

End Class
