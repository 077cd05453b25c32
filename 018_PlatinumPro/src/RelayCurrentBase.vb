' Maps a fixed-layout table of relay current records between the controller's byte buffer and a
' seven-column editing grid. CopyDataForReceive decodes the buffer into a list keyed by relay
' number. ConvertDataFromStructureToDataTable fills the grid from that list, and ValueValidation
' checks each edit. UpdateStruct writes grid values back into the records, and CopyDataForTransmit
' encodes them into the buffer. Every method walks the same relay-sorted list by index, and they
' share the scratch record m_objRelayCurrentData.
Imports DalnoMex

Public Class RelayCurrentBase
	Inherits cPlatinumProTable
#Region "Members"
	''' <summary>
	''' Field order here is the wire order: both copy methods read and write these fields in exactly
	''' this sequence.
	''' </summary>
	Protected Structure RelayCurrent_Struct
		Dim Cal_off As Single
		Dim Cal_on As Single
		Dim Nominal As Single
		Dim Min As Single
		Dim Max As Single
		Dim DeviceId As Integer
		Dim Relay As Byte
		Dim Alarm As Byte
		Dim Voltage As Byte
		Dim Calibrated As Byte
	End Structure
	''' <summary>
	''' IsAuger is never sent to the controller; it is worked out on receive and only widens the
	''' old-firmware Min range.
	''' </summary>
	Protected Structure CompleteRelayCurrentRecord
		Dim ControllerData As RelayCurrent_Struct
		Dim IsAuger As Boolean
	End Structure

	''' <summary>
	''' Keyed by Relay, so the list stays in ascending relay order and every row index maps to
	''' Keys(index).
	''' </summary>
	Protected m_objListRelayCurrent As New SortedList(Of Integer, CompleteRelayCurrentRecord)
	''' <summary>
	''' A single scratch record reused by every method; it holds nothing meaningful between calls.
	''' </summary>
	Protected m_objRelayCurrentData As CompleteRelayCurrentRecord
	Private m_listStrVoltCombo As New List(Of String)(New String() {"110", "220"})
	''' <summary>
	''' Filled in InitializeTable with the No, Yes and no-alarm-at-zero texts, so an Alarm byte of
	''' 0, 1 or 2 indexes it directly.
	''' </summary>
	Private m_listStrAlarmCombo As New List(Of String)
	Private Const MIN_COLUMN As Byte = 2
	Private Const NOMINAL_COLUMN As Byte = 3
	Private Const MAX_COLUMN As Byte = 4
	Private Const ALARM_COLUMN As Byte = 5
	Private Const VOLT_COLUMN As Byte = 6
	''' <summary>
	''' Set on receive when any row has a device assigned; while False the whole grid is read-only.
	''' </summary>
	Private m_boolDeviceConnectedInCard As Boolean = False
#End Region
#Region "Functions"
	Public Sub New()
		m_intTableCommandID = 25
		_ShowColumnsHeader = True
		enable_send_to = True
		' The structure's length is the per-record size, which InitializeTable multiplies by the
		' row count to get the total table size.
		m_intRecordSize = Len(New RelayCurrent_Struct)		 'record size for transmit
	End Sub
	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		' One row per channel on both card kinds, e.g. 2 current-sense cards and 1 winch card with
		' 8 channels each gives (2*8)+(1*8)=24 rows.
		m_intTableTotalRows = (m_objConfigurator.TotalCurrentSenseRelaysCard * m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.AC_1_PANEL)) + (m_objConfigurator.TotalWintchRelaysCurrentCard * m_objConfigurator.NumberOfChannelsPerCard(CARD_KIND.AC_1_PANEL))
		m_intTotalTableDataSize = m_intRecordSize * m_intTableTotalRows
		m_listStrAlarmCombo = New List(Of String)(New String() {Language("PP_Yes_No" & YES_NO.NO), Language("PP_Yes_No" & YES_NO.YES), Language("RelayCurrentNoAlarmAtZero")})
	End Sub
	Protected Overrides Sub CopyDataForReceive()
		' current_index starts at 1 and is handed to every ElementConverterA call, so fields must
		' be read in the same order CopyDataForTransmit writes them.
		Dim current_index As Integer = 1
		Try
			' Clearing first lets a repeated receive rebuild the list rather than add to it; a
			' duplicate Relay number makes Add throw, which is logged and rethrown.
			m_objListRelayCurrent.Clear()
			m_boolDeviceConnectedInCard = False
			For i1 As Integer = 0 To m_intTableTotalRows - 1
				'init
				m_objRelayCurrentData = New CompleteRelayCurrentRecord
				With m_objRelayCurrentData.ControllerData
					ElementConverterA(conv_buf, .Cal_off, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Cal_on, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Nominal, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Min, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Max, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .DeviceId, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Relay, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Alarm, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Voltage, DataDirection.FromBufferToVariable, current_index)
					ElementConverterA(conv_buf, .Calibrated, DataDirection.FromBufferToVariable, current_index)

					m_objRelayCurrentData.IsAuger = False
					' Any row with a real device marks the card as connected, and a device whose
					' group display name is exactly "Auger" flags the row as auger.
					If Not .DeviceId = m_objDevicesGroupsManager.NONE_DEVICE_ID Then
						m_boolDeviceConnectedInCard = True
						Dim groupName As String = m_objDevicesGroupsManager.GroupNameForDisplay(m_objRelayCurrentData.ControllerData.DeviceId)
						If groupName = "Auger" Then
							m_objRelayCurrentData.IsAuger = True
						End If
					End If
				End With
				'add record to list
				m_objListRelayCurrent.Add(m_objRelayCurrentData.ControllerData.Relay, m_objRelayCurrentData)
			Next
		Catch ex As Exception
			WriteErrorToFile("RelayCurrent", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
			Throw ex
		End Try
	End Sub
	Protected Overrides Sub CopyDataForTransmit()
		Dim current_index As Integer = 1
		Dim i2 As Integer
		Try
			For i1 As Integer = 0 To m_intTableTotalRows - 1
				'init
				m_objRelayCurrentData = m_objListRelayCurrent.Item(m_objListRelayCurrent.Keys(i2))
				i2 += 1
				With m_objRelayCurrentData.ControllerData
					ElementConverterA(conv_buf, .Cal_off, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Cal_on, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Nominal, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Min, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Max, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .DeviceId, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Relay, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Alarm, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Voltage, DataDirection.FromVariableToBuffer, current_index)
					ElementConverterA(conv_buf, .Calibrated, DataDirection.FromVariableToBuffer, current_index)
				End With
			Next
		Catch ex As Exception
			WriteErrorToFile("RelayCurrent", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString, 0, False, "", False)
			Throw ex
		End Try
	End Sub
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Dim col_num As Integer
		' Only Min, Max, Alarm and Volt stay editable, since Relay, Function and Nominal are
		' locked below.
		dg_display.TheDataGrid.ReadOnly = Not m_boolDeviceConnectedInCard
		dg_display.TheDataGrid.Columns(0).HeaderText = Language.Item("PP_Relay")
		dg_display.TheDataGrid.Columns(1).HeaderText = Language.Item("PP_Function")
		dg_display.TheDataGrid.Columns(2).HeaderText = Language.Item("PP_Min")
		dg_display.TheDataGrid.Columns(3).HeaderText = Language.Item("PP_Nominal")
		dg_display.TheDataGrid.Columns(4).HeaderText = Language.Item("PP_Max")
		dg_display.TheDataGrid.Columns(5).HeaderText = Language.Item("PP_Alarm")
		dg_display.TheDataGrid.Columns(6).HeaderText = Language.Item("PP_Volt")
		'-----------------------------------------------------------------------
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		dg_display.TheDataGrid.Columns(1).ReadOnly = True
		dg_display.TheDataGrid.Columns(3).ReadOnly = True
		For i1 As Integer = 0 To Me.m_intTableTotalColumns - 1
			dg_display.ColumnAlignment(i1) = DataGridViewContentAlignment.MiddleCenter
		Next
		dg_display.ColumnFormat(2) = "{0:0.0}"
		dg_display.ColumnFormat(3) = "{0:0.0}"
		dg_display.ColumnFormat(4) = "{0:0.0}"
		' Each row gets its own combo cells for Alarm and Volt, filled with the same list entries
		' in list order.
		For i1 As Integer = 0 To Me.m_intTableTotalRows - 1
			dg_display.CellPresentation(i1, ALARM_COLUMN) = New DataGridViewComboBoxCell
			For col_num = 0 To m_listStrAlarmCombo.Count - 1
				dg_display.ComboCellList(i1, ALARM_COLUMN) = m_listStrAlarmCombo(col_num)
			Next
			dg_display.CellPresentation(i1, VOLT_COLUMN) = New DataGridViewComboBoxCell
			For col_num = 0 To m_listStrVoltCombo.Count - 1
				dg_display.ComboCellList(i1, VOLT_COLUMN) = m_listStrVoltCombo(col_num)
			Next
		Next
		Return True
	End Function
	Public Overrides Sub SetRowsAndColsNum()
		' Must match the seven headers set in PrepareGridForDisplay.
		m_intTableTotalColumns = 7		 'how this table displayed on screen
	End Sub
	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		'update datagridTable from structure
		Dim groupName As String = Language.Item("PP_NONE")
		For i1 As Integer = 0 To m_intTableTotalRows - 1
			m_objRelayCurrentData = m_objListRelayCurrent.Item(m_objListRelayCurrent.Keys(i1))
			With m_objRelayCurrentData.ControllerData
				dg_table.AddData(.Relay, i1, 0)
				' Function shows the group name plus the device number, e.g. "Auger 2"; rows
				' without a device show "<None>".
				If Not .DeviceId = m_objDevicesGroupsManager.NONE_DEVICE_ID Then
					groupName = m_objDevicesGroupsManager.GroupNameForDisplay(m_objRelayCurrentData.ControllerData.DeviceId) & " "
					groupName &= CStr(m_objDevicesGroupsManager.DeviceNumber(m_objRelayCurrentData.ControllerData.DeviceId))
					dg_table.AddData(groupName, i1, 1)
				Else
					dg_table.AddData("<None>", i1, 1)
				End If
				dg_table.AddData(.Min, i1, MIN_COLUMN)
				dg_table.AddData(.Nominal, i1, NOMINAL_COLUMN)
				dg_table.AddData(.Max, i1, MAX_COLUMN)
				' Alarm must be 0 to 2 and Voltage 0 or 1 for these lookups; Voltage 1 shows
				' "220".
				dg_table.AddData(m_listStrAlarmCombo(.Alarm), i1, ALARM_COLUMN)
				dg_table.AddData(m_listStrVoltCombo(.Voltage), i1, VOLT_COLUMN)
			End With
		Next
		' Fills the base class's help_array from the table, the values that ValueValidation
		' restores when an edit is rejected.
		MyBase.UpdateHelpArray(dg_table)
	End Sub
	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		'update structure from datagridTable
		For index_key As Integer = 0 To m_intTableTotalRows - 1
			m_objRelayCurrentData = m_objListRelayCurrent.Item(m_objListRelayCurrent.Keys(index_key))
			' Removing and re-adding under the same Relay key puts the record back at the same
			' sorted position, so Keys(index_key) stays aligned with the loop.
			m_objListRelayCurrent.Remove(m_objListRelayCurrent.Keys(index_key))
			With m_objRelayCurrentData.ControllerData
				.Min = CSng(dg_table(index_key, MIN_COLUMN))
				.Nominal = CSng(dg_table(index_key, NOMINAL_COLUMN))
				.Max = CSng(dg_table(index_key, MAX_COLUMN))
				' Alarm and Volt are read from the display grid, not the data table, and stored as
				' bytes.
				.Alarm = CByte(dg_display.Item(index_key, 5))
				.Voltage = CByte(dg_display.Item(index_key, 6))
			End With
			m_objListRelayCurrent.Add(m_objRelayCurrentData.ControllerData.Relay, m_objRelayCurrentData)
		Next
	End Sub
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		' Only columns 0 to 4 are checked here, and of those only Min and Max are editable, so the
		' ranges below cover just those two.
		If col_num > 4 Then Exit Sub
		Dim MinStr As Object = 0
		Dim MaxStr As Object = 0
		Dim NewStr As Object = dg_table(row_num, col_num)
		Dim NominalStr As Object = dg_table(row_num, NOMINAL_COLUMN)
		Dim isAuger As Boolean = Me.m_objListRelayCurrent.Item(m_objListRelayCurrent.Keys(row_num)).IsAuger
		' Blank or non-numeric input silently restores the previous value.
		If NewStr.ToString = "" Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
			Exit Sub
		End If
		If Not CheckMinus(NewStr) Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
			Exit Sub
		End If
		If Not CheckMinus(NewStr) Or Not IsNumeric(NewStr) Then
			dg_table(row_num, col_num) = help_array(row_num, col_num)
			Exit Sub
		End If
		' From memory version 26 the limits are fixed around Nominal: with Nominal 10.0, Min may
		' be 0.0 to 9.9 and Max 10.1 to 30.0; with Nominal 0 both are limited to 0.0.
		If Me.m_intMemoryVersion >= 26 Then
			Select Case col_num
				Case MIN_COLUMN					   'min
					MinStr = String.Format("{0:0.0}", 0.0)
					If NominalStr = 0 Then
						MaxStr = String.Format("{0:0.0}", 0.0)
					Else
						MaxStr = String.Format("{0:0.0}", NominalStr - 0.1)
					End If
				Case MAX_COLUMN					   'max
					If NominalStr = 0 Then
						MinStr = String.Format("{0:0.0}", 0.0)
						MaxStr = String.Format("{0:0.0}", 0.0)
					Else
						MinStr = String.Format("{0:0.0}", NominalStr + 0.1)
						MaxStr = String.Format("{0:0.0}", 30.0)
					End If
			End Select
		Else
			' Older versions scale from Nominal: with Nominal 10.0, Min may be 7.0 to 9.0 (0 to
			' 9.0 for auger rows) and Max 11.0 to 13.0.
			Select Case col_num
				Case MIN_COLUMN					   'min
					If isAuger Then
						MinStr = 0
					Else
						MinStr = String.Format("{0:0.0}", NominalStr * 0.7)
					End If
					MaxStr = String.Format("{0:0.0}", 0.9 * NominalStr)
				Case MAX_COLUMN					   'max
					MinStr = String.Format("{0:0.0}", 1.1 * NominalStr)
					MaxStr = String.Format("{0:0.0}", 1.3 * NominalStr)
			End Select
		End If
		If Not CheckMinMaxValue(NewStr, MinStr, MaxStr) Then
			ShowMinMaxMsg(Language.Item("PB_Message5"), MinStr, MaxStr)
			dg_table(row_num, col_num) = help_array(row_num, col_num)
			Exit Sub
		End If
		' An accepted value becomes the restore point, so a later rejected edit falls back to it.
		help_array(row_num, col_num) = NewStr
	End Sub
#End Region
End Class
