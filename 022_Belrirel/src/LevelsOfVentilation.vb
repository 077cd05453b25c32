' Edits a table of 30 ventilation levels for a controller. Each level holds a temperature
' difference, on and off seconds, and a two-bit working mode per exhaust and per tunnel fan,
' packed into one integer for each fan group. CopyData reads the levels from the controller
' buffer: it first scans the relay layout for fans that exist, then builds one LevelData_Struct
' per level with per-fan modes, capacities and, for tunnel levels, a chill range.
' SetRowsAndColsNum places the fan, capacity and chill columns for those fan lists, and
' PrepareGridForDisplay adds and fills them. Clicking a fan cell runs ChangeImages, which cycles
' that fan's mode, recomputes the level and hands the changed cells to the upper level. Edited
' numbers pass through ValueValidation and UpdateStruct back into the list, and CopyData writes
' them out in the other direction.
Option Explicit On
Imports SolnoLio.cPlatinumTable
Imports DalnoMex
Public Class LevelsOfVentilation
	Inherits SolnoLio.cPlatinumTable

	Const ARRAY_SIZE As Integer = 31
	''' <summary>
	''' Chill values passed to UpdateChillrange to work out the two ends of a tunnel level's chill
	''' range, which is shown in the wind chill column.
	''' </summary>
	Const MIN_CHILL As Integer = 28
	Const MAX_CHILL As Integer = 49

	''' <summary>
	''' Number of levels and of grid rows; CopyData reads and writes exactly this many records.
	''' </summary>
	Const MAX_LEVEL As Integer = 30
	''' <summary>
	''' Column indices set by SetRowsAndColsNum whose dividers PrepareGridForDisplay widens: one
	''' after the fixed columns, one in the fan area, and one just before the capacity column.
	''' </summary>
	Dim seperator1 As Integer
	Dim seperator2 As Integer
	Dim seperator3 As Integer

	''' <summary>
	''' These positions assume the Off column is present. SetRowsAndColsNum shifts START_EXH_COL,
	''' AIR_CAPACITY_COLUMN and WIND_CHILL_COLUMN in place, so their values are only final after
	''' that call; DIFF, ON and OFF never move.
	''' </summary>
	Dim DIFF_COLUMN As Integer = 1
	Dim ON_COLUMN As Integer = 2
	Dim OFF_COLUMN As Integer = 3
	Dim START_EXH_COL = 4
	Dim AIR_CAPACITY_COLUMN As Integer = 5


	Dim WIND_CHILL_COLUMN As Integer = 6

	''' <summary>
	''' Held as Object and found by type name in InitializeTable; read late-bound for CycleTimeSec
	''' and the first/last natural and first tunnel level numbers.
	''' </summary>
	Dim m_objSysVentilationLevels
	Dim m_objFanAirCapacity As FanAirCapacity
	Dim m_objHouseDimensions As HouseDimensions
	''' <summary>
	''' Loaded from the skin folder when the object is built; the constructor copies the icons into
	''' FanModeImages in this order.
	''' </summary>
	Dim FanModeIcons() As System.Drawing.Icon = {
 New System.Drawing.Icon(DalnoMex.modConsts.SkinFolder & "\CommonIcons\Vent1.ico"),
 New Icon(DalnoMex.modConsts.SkinFolder & "\CommonIcons\Vent2.ico"),
 New Icon(DalnoMex.modConsts.SkinFolder & "\CommonIcons\Vent3.ico"),
 New Icon(DalnoMex.modConsts.SkinFolder & "\CommonIcons\Vent4.ico")
	}
	Dim FanModeImages As New ImageList
	''' <summary>
	''' One entry per level in level order, appended by CopyData on read; grid row i always maps to
	''' entry i.
	''' </summary>
	Dim m_objListAllLevelsData As New List(Of LevelData_Struct)
	''' <summary>
	''' Relays of the exhaust and tunnel fans found in the relay layout, in ascending relay order.
	''' Exhausts first, then tunnels, is the device order used in each level's arrays and in the
	''' grid's fan columns.
	''' </summary>
	Dim m_listEnumExhausts As New List(Of Relays)
	Dim m_listEnumTunnels As New List(Of Relays)
	''' <summary>
	''' List reference kept from RegisterForGridEvents; ChangeImages writes its results into entry
	''' 0.
	''' </summary>
	Protected m_objTableGridEventListObject As List(Of TableGridEventsHandlerDefinition)

	Sub New()

		m_intTableCommandID = 41
		_ShowColumnsHeader = True
		enable_send_to = True
		m_intRecordSize = 16
		' PutImages uses the mode's numeric value as the list index, so the order of the icons
		' matters.
		For i As Int16 = 0 To 3
			FanModeImages.Images.Add(FanModeIcons(i))
		Next
		m_boolShowVentPanel = True

		Me.m_boolShowUpLabel = True

	End Sub
	Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))

		' Registers ChangeImages for cell clicks and asks the upper level to update cells and
		' notify the controller afterwards. The column, row and data lists start with placeholder
		' values, which ChangeImages clears and refills on each click.
		Dim Ev As New TableGridEventsHandlerDefinition(0)
		Ev.GridEvent = DalnoMex.DataGridViewEvents.CellClick
		Ev.EventHandler = AddressOf ChangeImages
		Ev.PerformActionInUpperLevel = True
		Ev.ActionToPerform = DalnoMex.ActionToPerformInUpperLevel.UpdateCellsAndNotifyController
		m_objTableGridEventListObject = TableGridEventListObject
		Ev.ActionColumns = New List(Of Integer)(New Integer() {1})

		Ev.ActionRows = New List(Of Integer)(New Integer() {1})
		Ev.ActionData = New List(Of Object)(New Object() {1})
		TableGridEventListObject.Add(Ev)
	End Sub

	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' Related objects are matched by runtime type name. Other types are ignored, and a later
		' object of the same type replaces an earlier one.
		For i As Integer = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects(i).GetType.Name
				Case "Sys_VentilationLevels"
					m_objSysVentilationLevels = _RelatedObjects(i)
				Case "FanAirCapacity"
					m_objFanAirCapacity = DirectCast(_RelatedObjects(i), FanAirCapacity)
				Case "HouseDimensions"
					m_objHouseDimensions = DirectCast(_RelatedObjects(i), HouseDimensions)
			End Select
		Next

		' Four flags, one for each of the four fan mode icons.
		m_structVentPanelProperties.ShowCycleHelpers.AddRange(New Boolean() {True, True, True, True})
		m_structVentPanelProperties.ShowCapacityHelper = True
		Me.SetVentPanelProperties()

		m_strUpperInfoLabelText = DirectCast(Language.Item("PP_VentLevels_Msg"), String)

	End Sub

	''' <summary>
	''' Moves the level records between conv_buf and the level list. The five ElementConverterA
	''' calls per level fix the record layout, so they must run in the same order in both
	''' directions. Reading appends to the list, so it expects an empty list. Writing expects all
	''' MAX_LEVEL entries from an earlier read. Any exception is logged, and the remaining levels
	''' are skipped.
	''' </summary>
	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		Dim datalen As Integer = 17

		Dim LevelDiffTemperature As Single
		If data_direction = DataDirection.FromControllerToScreen Then
			' The fan lists must be known before the level arrays are sized and device data is
			' computed. GetActualDevices appends to them.
			GetActualDevices()
		End If
		Try

			For lvl As Integer = 1 To MAX_LEVEL
				Dim TempID As Integer = 0
				Dim LevelInfo As LevelData_Struct
				If data_direction = DataDirection.FromControllerToScreen Then
					' One array slot per exhaust fan plus one per tunnel fan.
					LevelInfo = New LevelData_Struct(m_listEnumExhausts.Count + m_listEnumTunnels.Count)
				Else
					LevelInfo = m_objListAllLevelsData(lvl - 1)
					' The diff passes through this local variable. On read it is converted to view
					' form below, and UpdateStruct later stores it back in transmit form.
					LevelDiffTemperature = LevelInfo.LevelDiffTemperature
				End If

				Utilities.ElementConverterA(conv_buf, LevelInfo.LevelOnSeconds, data_direction, datalen)
				Utilities.ElementConverterA(conv_buf, LevelInfo.LevelOffSeconds, data_direction, datalen)
				Utilities.ElementConverterA(conv_buf, LevelInfo.LevelTunnelTotalMode, data_direction, datalen)
				Utilities.ElementConverterA(conv_buf, LevelInfo.LevelExhaustTotalMode, data_direction, datalen)
				Utilities.ElementConverterA(conv_buf, LevelDiffTemperature, data_direction, datalen)


				If data_direction = DataDirection.FromControllerToScreen Then
					LevelInfo.LevelDiffTemperature = CSng(DiffToView(LevelDiffTemperature))
					' The level type comes from the 1-based level number and the system settings;
					' see LevelVentType.
					LevelInfo.IsTunnelLevel = CBool(IIf(LevelVentType(lvl) = Global.Belrirel.LevelVentType.Tunnel, True, False))
					LevelInfo.IsNaturalLevel = CBool(IIf(LevelVentType(lvl) = Global.Belrirel.LevelVentType.Natural, True, False))

					' IsTunnelLevel must be set before this call, because the chill range is
					' computed only for tunnel levels.
					SetLevelDevicesData(LevelInfo)

					m_objListAllLevelsData.Add(LevelInfo)
				End If
			Next lvl

		Catch ex As Exception
			Utilities.WriteErrorToFile("LevelsOfVentilation", "CopyData", m_intControllerID, m_intTableCommandID, ex.ToString)

		End Try

	End Sub


	''' <summary>
	''' Returns False with a message when there are no exhaust or tunnel fans, since there would be
	''' no fan columns. Otherwise it adds the fan, capacity and chill columns and fills them from
	''' the level list. It relies on SetRowsAndColsNum having placed the column indices for the same
	''' fan lists.
	''' </summary>
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Dim x As Integer
		Dim y As Integer
		dg_display.TheDataGrid.Visible = False
		If m_listEnumExhausts.Count + m_listEnumTunnels.Count = 0 Then
			MessageBox.Show(Me.Language.Item("PPE_Massage_Levels1") & Chr(13) & Me.Language.Item("PPE_Massage_Levels2") & Chr(13) & Me.Language.Item("PPE_Massage_Levels3"), m_strTableCaption, MessageBoxButtons.OK, MessageBoxIcon.Information)
			Return False
		End If
		AddImageAndCalculatedDataCellsToGrid(dg_display)
		dg_display.TheDataGrid.Refresh()

		'THis code should prevent ability to user to change column that user are ,wanting to edit it.
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).ReadOnly = True
		dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).ReadOnly = True
		' Columns 1 to START_EXH_COL - 1 are diff, on and, when present, off.
		For x = 1 To START_EXH_COL - 1
			dg_display.ColumnAlignment(x) = DataGridViewContentAlignment.MiddleCenter
		Next x
		'set "Diff" and  Column headers
		dg_display.ColumnFormat(DIFF_COLUMN) = "{0:0.0}"

		dg_display.TheDataGrid.Columns(0).HeaderText = DirectCast(Language.Item("PPE_Vent_Levels0"), String)
		dg_display.TheDataGrid.Columns(DIFF_COLUMN).HeaderText = DirectCast(Language.Item("PPE_Vent_Levels1"), String)
		dg_display.TheDataGrid.Columns(ON_COLUMN).HeaderText = DirectCast(Language.Item("PPE_Vent_Levels2"), String)
		dg_display.TheDataGrid.Columns(AIR_CAPACITY_COLUMN).HeaderText = DirectCast(Language.Item("PPE_Vent_Levels7"), String)
		dg_display.TheDataGrid.Columns(WIND_CHILL_COLUMN).HeaderText = DirectCast(Language.Item("PPE_Vent_Levels8"), String)

		dg_display.TheDataGrid.Columns(0).Frozen = True
		dg_display.TheDataGrid.Columns(DIFF_COLUMN).Frozen = True
		dg_display.TheDataGrid.Columns(ON_COLUMN).Frozen = True

		' With a fixed cycle time, index OFF_COLUMN is the first fan column instead, so it keeps
		' the fan heading set below.
		If m_objSysVentilationLevels.CycleTimeSec = 0 Then
			dg_display.TheDataGrid.Columns(OFF_COLUMN).HeaderText = DirectCast(Language.Item("PPE_Vent_Levels3"), String)
			dg_display.TheDataGrid.Columns(OFF_COLUMN).Frozen = True
		End If
		' Both helpers are cleared here and turned on below only if some level is a tunnel or a
		' natural level.
		m_structVentPanelProperties.ShowTunnelHelper = False
		m_structVentPanelProperties.ShowNaturalHelper = False

		Dim Temp1 As Integer = START_EXH_COL

		' Every level's DeviceID array lists the same fans in the same order, so row 0 supplies
		' the headings. Fan x sits in column START_EXH_COL + x.
		For x = 0 To m_objListAllLevelsData(0).DeviceID.Length - 1
			dg_display.TheDataGrid.Columns(Temp1).HeaderText = Me.GetRelayLanguageString(m_objListAllLevelsData(0).DeviceID(x))
			dg_display.ColumnAlignment(Temp1) = DataGridViewContentAlignment.MiddleCenter

			If x = m_objListAllLevelsData(0).DeviceID.Length - 1 Then
				dg_display.TheDataGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
			End If

			For i As Integer = 0 To m_intTableTotalRows - 1
				Dim LevelData As LevelData_Struct = m_objListAllLevelsData(i)
				' Each level's plain cell for fan x is replaced by an image cell showing that
				' fan's mode.
				dg_display.TheDataGrid.Rows(i).Cells(Temp1) = PutImages(LevelData.DeviceFanModes(x))
				dg_display.TheDataGrid.Rows(i).Cells(AIR_CAPACITY_COLUMN).Value = LevelData.LevelTotalCapacity.ToString
				dg_display.TheDataGrid.Rows(i).Cells(WIND_CHILL_COLUMN).Value = LevelData.LevelChillRangeMin.ToString & "-" & LevelData.LevelChillRangeMax.ToString
				If LevelData.IsTunnelLevel Then
					dg_display.TheDataGrid.Rows(i).HeaderCell.Style.BackColor = Color.LightSalmon
					m_structVentPanelProperties.ShowTunnelHelper = True
				End If
				If LevelData.IsNaturalLevel Then
					dg_display.TheDataGrid.Rows(i).HeaderCell.Style.BackColor = Color.LightGreen
					m_structVentPanelProperties.ShowNaturalHelper = True
				End If

			Next
			Temp1 += 1
		Next


		' A value of 0 means there is no tunnel level.
		If m_objSysVentilationLevels.FirstTunnelLevel > 0 Then
			' FirstTunnelLevel is 1-based. The dashes in its diff cell are not numeric, so
			' UpdateStruct converts that level's loaded diff, kept in help_array, instead.
			dg_display.TheDataGrid.Rows(m_objSysVentilationLevels.FirstTunnelLevel - 1).Cells(1).Value = "-----"

			dg_display.TheDataGrid.Rows(m_objSysVentilationLevels.FirstTunnelLevel - 1).Cells(1).ReadOnly = True

		End If


		dg_display.TheDataGrid.Visible = True
		Try
			' Exhaust columns get green headers and tunnel columns get salmon headers, the same
			' colours used for natural and tunnel row headers.
			If m_listEnumExhausts.Count <> 0 Then
				For x = START_EXH_COL To START_EXH_COL + m_listEnumExhausts.Count - 1
					dg_display.TheDataGrid.Columns(x).HeaderCell.Style.BackColor = Color.LightGreen
				Next
			End If


			If m_listEnumTunnels.Count <> 0 Then
					' Tunnel columns run from just after the last exhaust column up to the column
					' before air capacity; for 3 exhausts and 2 tunnels with the Off column shown,
					' that is columns 7 and 8.
					For x = START_EXH_COL + m_listEnumExhausts.Count - 1 + 1 To AIR_CAPACITY_COLUMN - 1
						dg_display.TheDataGrid.Columns(x).HeaderCell.Style.BackColor = Color.LightSalmon
					Next
				End If


		Catch ex As Exception
			Utilities.WriteErrorToFile("LevelsOfVentilation", "DisplayDataGridVer5", m_intControllerID, m_intTableCommandID, "While Showing Tunnel Tunnels" & Chr(13) & Chr(10) & ex.ToString)
			Return False
		End Try
		' When there are no exhausts, seperator1 keeps its initial value of 0.
		dg_display.TheDataGrid.Columns(seperator1).DividerWidth = 2
		If m_listEnumExhausts.Count <> 0 Then
			dg_display.TheDataGrid.Columns(seperator2).DividerWidth = 1
			dg_display.TheDataGrid.Columns(seperator3).DividerWidth = 1
		End If
		Return True

	End Function

	''' <summary>
	''' Sets 30 rows and the fixed columns (level, diff, on, off), then places capacity and chill
	''' after the fan columns, exhausts first. It shifts the column fields from their current
	''' values, so it assumes the declared starting values and the fan lists filled by CopyData.
	''' Example: no fixed cycle time, 3 exhausts and 2 tunnels gives fans in columns 4-6 and 7-8,
	''' capacity 9, chill 10, and separators 3, 6 and 8.
	''' </summary>
	Public Overrides Sub SetRowsAndColsNum()
		Me.m_intTableTotalRows = MAX_LEVEL
		Me.m_intTableTotalColumns = 4
		' A fixed cycle time drops the Off column, so every column after it moves one to the left.
		If m_objSysVentilationLevels.CycleTimeSec > 0 Then
			m_intTableTotalColumns -= 1
			AIR_CAPACITY_COLUMN -= 1
			WIND_CHILL_COLUMN -= 1
			START_EXH_COL -= 1
		End If
		If m_listEnumExhausts.Count <> 0 Then


			seperator1 = START_EXH_COL - 1
			seperator2 = seperator1 + m_listEnumExhausts.Count
			' Capacity starts at START_EXH_COL + 1, so adding count - 1 puts it directly after the
			' last exhaust column.
			AIR_CAPACITY_COLUMN += m_listEnumExhausts.Count - 1
			WIND_CHILL_COLUMN += m_listEnumExhausts.Count - 1
		End If
		If m_listEnumTunnels.Count <> 0 Then
			' With more than 10 exhausts, the middle divider goes after the tenth exhaust column
			' instead of after the last one.
			If m_listEnumExhausts.Count > 10 Then
				seperator2 = seperator1 + 10
				AIR_CAPACITY_COLUMN += m_listEnumTunnels.Count
				WIND_CHILL_COLUMN += m_listEnumTunnels.Count
			Else
				' In every branch, capacity ends at START_EXH_COL plus the total fan count. The -
				' 1 here makes up for the slot the exhaust branch would otherwise have used.
				If m_listEnumExhausts.Count = 0 Then
					AIR_CAPACITY_COLUMN += m_listEnumTunnels.Count - 1
					WIND_CHILL_COLUMN += m_listEnumTunnels.Count - 1
				Else
					AIR_CAPACITY_COLUMN += m_listEnumTunnels.Count
					WIND_CHILL_COLUMN += m_listEnumTunnels.Count
				End If
			End If

		End If

		' Divider after the last fan column.
		seperator3 = AIR_CAPACITY_COLUMN - 1
	End Sub
	''' <summary>
	''' Fills the editable columns: the 1-based level number, diff, on and, without a fixed cycle
	''' time, off. ValueValidationVer5 and UpdateStruct then read help_array, filled by
	''' UpdateHelpArray, as the last accepted values.
	''' </summary>
	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		For row As Integer = 0 To m_intTableTotalRows - 1 'each row is a level of ventilation
			Dim LevelInfo As LevelData_Struct = m_objListAllLevelsData(row)
			dg_table.AddData(row + 1, row, 0)
			dg_table.AddData(LevelInfo.LevelDiffTemperature, row, DIFF_COLUMN)
			dg_table.AddData(LevelInfo.LevelOnSeconds, row, ON_COLUMN)
			If m_objSysVentilationLevels.CycleTimeSec = 0 Then
				dg_table.AddData(LevelInfo.LevelOffSeconds, row, OFF_COLUMN)
			End If

		Next row
		MyBase.UpdateHelpArray(dg_table)
	End Sub
	''' <summary>
	''' Writes edited diff, on and off values back into the level entries; fan modes are already in
	''' the list through ChangeImages. Each entry is removed and reinserted at index i, so the list
	''' stays in level order. Conversion errors are rethrown to the caller.
	''' </summary>
	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		Dim LevelData As LevelData_Struct

		For i As Integer = 0 To m_intTableTotalRows - 1
			Try
				LevelData = m_objListAllLevelsData(i)
				m_objListAllLevelsData.RemoveAt(i)
				'We upadate only this values cause all readonly
				If IsNumeric(dg_table(i, DIFF_COLUMN)) Then LevelData.LevelDiffTemperature = DiffToTransmit(CSng(dg_table(i, DIFF_COLUMN))) Else LevelData.LevelDiffTemperature = DiffToTransmit(CSng(help_array(i, DIFF_COLUMN)))
				' Stored as Short; validation limits on to 0-999 and off to 0-9999.
				LevelData.LevelOnSeconds = CShort(dg_table(i, ON_COLUMN))
				If m_objSysVentilationLevels.CycleTimeSec = 0 Then LevelData.LevelOffSeconds = CShort(dg_table(i, OFF_COLUMN))

				m_objListAllLevelsData.Insert(i, LevelData)
			Catch ex As Exception
				Throw
			End Try

		Next

	End Sub

	''' <summary>
	''' Validation runs only when the low six bits of the version equal 5; for example, &amp;H45 And
	''' &amp;H3F = 5. For other versions this method leaves the cell as entered.
	''' </summary>
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		If ((MyBase.Table_Version And &H3F) = 5) Then
			ValueValidationVer5(row_num, col_num, dg_table)
		End If
	End Sub
	''' <summary>
	''' Input that is empty, non-numeric or rejected by CheckMinus reverts to the help_array value.
	''' In-range values are formatted (diff to one decimal, on and off as whole numbers) and copied
	''' into help_array, so the next revert uses them. Out-of-range values show the limits and
	''' revert. Other columns are left as entered, and an exception only shows a message.
	''' </summary>
	Private Sub ValueValidationVer5(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		Dim Min As Object = 0
		Dim Max As Object = 0
		Dim newval As Object = dg_table(row_num, col_num)
		Try
			If dg_table(row_num, col_num).ToString = "" Then ' Cell not entered - get previous cell value
				dg_table(row_num, col_num) = help_array(row_num, col_num)
			ElseIf Not Utilities.CheckMinus(newval) Or Not IsNumeric(newval) Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
			Else      ' In all other cases - check value validation
				Select Case col_num
					Case DIFF_COLUMN
						Min = 0
						' The upper limit is 55.5 passed through DiffToView, the same conversion
						' used for displayed diffs.
						Max = DiffToView(55.5F)
						If (Utilities.CheckMinMaxValue(newval, Min, Max)) Then
							dg_table(row_num, col_num) = String.Format("{0:0.0}", newval)
							help_array(row_num, col_num) = dg_table(row_num, col_num)
						Else
							Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), Min, Max)
							dg_table(row_num, col_num) = String.Format("{0:0.0}", help_array(row_num, col_num))
						End If
					Case ON_COLUMN
						Min = 0
						Max = 999
						If (Utilities.CheckMinMaxValue(newval, Min, Max)) Then
							dg_table(row_num, col_num) = String.Format("{0:0}", newval)
							help_array(row_num, col_num) = dg_table(row_num, col_num)
						Else
							Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), Min, Max)
							dg_table(row_num, col_num) = String.Format("{0:0}", help_array(row_num, col_num))
						End If

					Case OFF_COLUMN
						Min = 0
						Max = 9999
						If (Utilities.CheckMinMaxValue(newval, Min, Max)) Then
							dg_table(row_num, col_num) = String.Format("{0:0}", newval)
							help_array(row_num, col_num) = dg_table(row_num, col_num)
						Else
							Utilities.ShowMinMaxMsg(CStr(Language.Item("PP_Message5")), Min, Max)
							dg_table(row_num, col_num) = String.Format("{0:0}", help_array(row_num, col_num))
						End If


				End Select
			End If
		Catch ex As Exception
			MessageBox.Show(ex.Message, "VentilationLevels::ValueValidationVer1")
		End Try
	End Sub
	''' <summary>
	''' Adds one language string per fan mode from None to Rotate, keyed by the enum name, then the
	''' tunnel, natural and capacity labels. The capacity label's unit suffix depends on
	''' CapacityUnit.
	''' </summary>
	Protected Overrides Sub SetVentPanelProperties()
		For index As FanWorkingMode = FanWorkingMode.None To FanWorkingMode.Rotate
			m_structVentPanelProperties.CycleHelperStrings.Add(CStr(Language("PP_FanWorkingMode_" & index.ToString)))
		Next
		m_structVentPanelProperties.TunnelHelperString = CStr(Language("PP_TunnelLevel"))
		m_structVentPanelProperties.NaturalHelperString = CStr(Language("PP_NaturalLevel"))
		m_structVentPanelProperties.CapacityHelperString = CStr(Language("PP_CapacityUnit") & ": ")
		If CapacityUnit = CapcityUnits.Metric Then
			m_structVentPanelProperties.CapacityHelperString &= "(M3/h)"
		Else
			m_structVentPanelProperties.CapacityHelperString &= "(CFM)"
		End If
	End Sub
	''' <summary>
	''' Appends one column per exhaust and tunnel fan plus one each for capacity and chill, counting
	''' them into m_intTableTotalColumns. This count must match the layout SetRowsAndColsNum
	''' computed; for example, 3 exhausts and 2 tunnels add 7 columns.
	''' </summary>
	Private Sub AddImageAndCalculatedDataCellsToGrid(ByRef dg_display As datagridDisplay)
		Dim i As Integer


		Dim GroupCount As Integer = 1 'For Exhausts
		Dim CalcColumnsCount As Integer = 1

		With dg_display
			Try
				For i = 0 To m_listEnumExhausts.Count + m_listEnumTunnels.Count + CalcColumnsCount + GroupCount - 1
					.TheDataGrid.Columns.Add(CStr(i + 4), CStr(i))
					Me.m_intTableTotalColumns += 1
				Next i
			Catch ex As Exception
				MessageBox.Show(ex.Message, "VentilationLevels::CreateNewGrid")
			End Try
		End With
	End Sub


	''' <summary>
	''' Returns a new image cell showing the icon whose list index is the mode's numeric value.
	''' </summary>
	Private Function PutImages(ByVal FanMode As FanWorkingMode) As DataGridViewImageCell
		Dim im_list As New System.Windows.Forms.ImageList()
		Dim cell As New DataGridViewImageCell

		cell.Value = FanModeImages.Images(FanMode)

		Return cell

	End Function

	''' <summary>
	''' When the user clicling on the image cell : change image
	''' </summary>
	Private Sub ChangeImages(ByVal GridData As GridProperties)

		' Only clicks at or after START_EXH_COL change anything. The mode steps up from None and
		' wraps back after Rotate, and it is written into the level's packed exhaust or tunnel
		' integer. The level is then recomputed, and the clicked image, capacity and chill cells
		' go back through event entry 0 for the upper level to apply. The action lists are cleared
		' first, so any other click passes nothing on.
		Dim r As Integer = GridData.EditedCellRow
		Dim c As Integer = GridData.EditedCellColumn
		Dim DeviceIndex As Integer = c - START_EXH_COL
		Try
			m_objTableGridEventListObject(0).ActionColumns.Clear()
			m_objTableGridEventListObject(0).ActionRows.Clear()
			m_objTableGridEventListObject(0).ActionData.Clear()

			If c >= START_EXH_COL Then 'Exhaust Fans
				Dim LevelData As LevelData_Struct = m_objListAllLevelsData.Item(r)
				' A device ID of 56 leaves the click without effect.
				If LevelData.DeviceID(DeviceIndex) >= 56 And LevelData.DeviceID(DeviceIndex) <= 56 Then
					Exit Sub
				End If
				' The entry is taken out, changed and reinserted at index r, so row r still maps
				' to this level.
				m_objListAllLevelsData.RemoveAt(r)
				Dim FanMode As FanWorkingMode

				FanMode = LevelData.DeviceFanModes(DeviceIndex)
				FanMode += 1
				If FanMode > FanWorkingMode.Rotate Then FanMode = FanWorkingMode.None


				LevelData.DeviceFanModes(DeviceIndex) = FanMode

				If DeviceIndex < m_listEnumExhausts.Count Then
					' Exhaust bit pairs start at ID 57 and tunnel pairs at ID 41, as in
					' SetLevelDevicesData; for example, exhaust ID 59 uses pair 2, bits 4-5.
					UpdateDeviceFanMode(CInt(FanMode), LevelData.DeviceID(DeviceIndex) - 57, LevelData.LevelExhaustTotalMode)
				Else
					UpdateDeviceFanMode(CInt(FanMode), LevelData.DeviceID(DeviceIndex) - 41, LevelData.LevelTunnelTotalMode)
				End If
				' Reads the modes back from the packed integers just updated, then recomputes
				' capacities and the chill range.
				SetLevelDevicesData(LevelData)
				m_objListAllLevelsData.Insert(r, LevelData)
				m_objTableGridEventListObject(0).ActionColumns.AddRange(New Integer() {c, AIR_CAPACITY_COLUMN, WIND_CHILL_COLUMN})
				m_objTableGridEventListObject(0).ActionRows.AddRange(New Integer() {r, r, r})
				m_objTableGridEventListObject(0).ActionData.AddRange(New Object() {PutImages(FanMode), LevelData.LevelTotalCapacity, LevelData.LevelChillRangeMin.ToString & "-" & LevelData.LevelChillRangeMax.ToString})

			End If
		Catch ex As Exception
			Utilities.WriteErrorToFile("LevelOfVentilation", "ChangeImages", Nothing, m_intTableCommandID, "RowIndex:" & r.ToString & ", ColumnIndex:" & c.ToString & Chr(13) & Chr(10) & ex.ToString)
		End Try

	End Sub
	''' <summary>
	''' Computes (air_cap / area / 18.29 / (chill / 1.25) - 3.3333) / 1.8 and clamps negative
	''' results to 0. Example: air_cap 1,000,000, area 500, chill 28 gives 2000 / 18.29 = 109.35,
	''' then / 22.4 = 4.88, minus 3.33 = 1.55, then / 1.8 ≈ 0.86.
	''' </summary>
	Private Function UpdateChillrange(ByVal air_cap As Single, ByVal chill As Integer) As Single
		Dim result As Single
		result = CSng((air_cap / m_objHouseDimensions.GetArea / 18.29 / (chill / 1.25) - 3.3333) / 1.8)
		If result < 0 Then result = 0
		Return result
	End Function
	''' <summary>
	''' Tests relay values from EXH_FAN1 up to 66 and from TUN_FAN1 up to 56, keeping those present
	''' in the relay layout in ascending order. Each loop tests its first value before checking the
	''' bound. The lists are appended to, never cleared.
	''' </summary>
	Private Sub GetActualDevices()
		Dim tempRelay As Relays = Relays.EXH_FAN1
		Do
			If RelayExist(tempRelay) Then
				m_listEnumExhausts.Add(tempRelay)
			End If
			tempRelay = CType(tempRelay + 1, Relays)

		Loop While CByte(tempRelay) <= 66
		Dim tempRelay1 As Relays = Relays.TUN_FAN1
		Do
			If RelayExist(tempRelay1) Then
				m_listEnumTunnels.Add(tempRelay1)
			End If
			tempRelay1 = CType(tempRelay1 + 1, Relays)

		Loop While CByte(tempRelay1) <= 56
	End Sub

	''' <summary>
	''' Recomputes one level's per-fan and total figures from zero. With GetFanMode, each fan's mode
	''' is read from the level's packed integer; otherwise DeviceFanModes is used as it is. Exhausts
	''' fill the array slots first and tunnels after them. Continuous and cycling fans add their own
	''' capacity, while rotating fans are pooled and added once through
	''' SetLevelTotalCapacityForRotate.
	''' </summary>
	Private Sub SetLevelDevicesData(ByRef LevelCompleteInfo As LevelData_Struct, Optional ByVal GetFanMode As Boolean = True)
		Dim FanMode As FanWorkingMode

		LevelCompleteInfo.LevelContainsDevicesInRotateMode = False
		LevelCompleteInfo.LevelTotalRotatesCapacity = 0
		LevelCompleteInfo.LevelTotalCapacity = 0
		LevelCompleteInfo.LevelTotalRotatesCapacity = 0
		LevelCompleteInfo.LevelTotalDeviceInRotateMode = 0
		Dim DevicesCount As Integer = 0
		For index As Integer = 0 To m_listEnumExhausts.Count - 1
			If GetFanMode Then
				'Exhaust DeviceID is 57 and more, Tunnel DeviceID is 41 and more. 
				FanMode = CType(GetDeviceFanMode(LevelCompleteInfo.LevelExhaustTotalMode, CByte(m_listEnumExhausts(index) - 57)), FanWorkingMode)
				LevelCompleteInfo.DeviceFanModes(DevicesCount) = FanMode
			Else
				FanMode = LevelCompleteInfo.DeviceFanModes(DevicesCount)
			End If
			LevelCompleteInfo.DevicesAirCapacity(DevicesCount) = GetDeviceCalculatedAirCapacity(m_listEnumExhausts(index), FanMode, LevelCompleteInfo.LevelOnSeconds, LevelCompleteInfo.LevelOffSeconds)
			LevelCompleteInfo.LevelTotalCapacity += LevelCompleteInfo.DevicesAirCapacity(DevicesCount)
			LevelCompleteInfo.DeviceID(DevicesCount) = CByte(m_listEnumExhausts(index))
			' And-ing with the Integer capacity makes this true only for a rotating fan whose
			' displayed capacity converts to a nonzero value.
			If FanMode = FanWorkingMode.Rotate And CInt(CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(DevicesCount)))) Then
				LevelCompleteInfo.LevelContainsDevicesInRotateMode = True
				LevelCompleteInfo.LevelTotalRotatesCapacity += CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(DevicesCount)))
				LevelCompleteInfo.LevelTotalDeviceInRotateMode += 1
			End If
			DevicesCount += 1
		Next index
		
		For index As Integer = 0 To m_listEnumTunnels.Count - 1
			If GetFanMode Then
				FanMode = FanWorkingMode.None


				' Tunnel relays at 56 or above keep mode None and are not read from the packed
				' integer.
				If CByte(m_listEnumTunnels(index)) < 56 Then

					FanMode = CType(GetDeviceFanMode(LevelCompleteInfo.LevelTunnelTotalMode, CByte(m_listEnumTunnels(index) - 41)), FanWorkingMode)
					LevelCompleteInfo.DeviceFanModes(DevicesCount) = FanMode
				End If

			Else
				FanMode = LevelCompleteInfo.DeviceFanModes(DevicesCount)
			End If

			LevelCompleteInfo.DevicesAirCapacity(DevicesCount) = GetDeviceCalculatedAirCapacity(m_listEnumTunnels(index), FanMode, LevelCompleteInfo.LevelOnSeconds, LevelCompleteInfo.LevelOffSeconds)
			LevelCompleteInfo.LevelTotalCapacity += LevelCompleteInfo.DevicesAirCapacity(DevicesCount)
			LevelCompleteInfo.DeviceID(DevicesCount) = CByte(m_listEnumTunnels(index))
			If FanMode = FanWorkingMode.Rotate And CInt(CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(DevicesCount)))) Then
				LevelCompleteInfo.LevelContainsDevicesInRotateMode = True
				LevelCompleteInfo.LevelTotalRotatesCapacity += CapacityToView(m_objFanAirCapacity(LevelCompleteInfo.DeviceID(DevicesCount)))
				LevelCompleteInfo.LevelTotalDeviceInRotateMode += 1
			End If
			DevicesCount += 1
		Next index
		If LevelCompleteInfo.LevelContainsDevicesInRotateMode Then
			SetLevelTotalCapacityForRotate(LevelCompleteInfo)
		End If
		' The rotate total stays 0 unless a rotating fan was found, so this adds nothing for other
		' levels.
		LevelCompleteInfo.LevelTotalCapacity += LevelCompleteInfo.LevelTotalRotatesCapacity
		If LevelCompleteInfo.IsTunnelLevel Then 'This fuction is only for tunnels

			LevelCompleteInfo.LevelChillRangeMin = DiffToView(UpdateChillrange(CapacityToTransmit(LevelCompleteInfo.LevelTotalCapacity), MIN_CHILL))
			LevelCompleteInfo.LevelChillRangeMax = DiffToView(UpdateChillrange(CapacityToTransmit(LevelCompleteInfo.LevelTotalCapacity), MAX_CHILL))
		End If


	End Sub
	''' <summary>
	''' Replaces the summed rotate capacity with the average per rotating fan times the on fraction.
	''' The fraction is on / (on + off) without a fixed cycle time, otherwise on / CycleTimeSec.
	''' Example: rotating fans of 1000 and 2000, on 30, off 90 gives 1500 × 30 / 120 = 375. It is
	''' only called when at least one rotating fan was counted, so the device count is not 0.
	''' </summary>
	Private Sub SetLevelTotalCapacityForRotate(ByRef LevelCompleteInfo As LevelData_Struct)
		Dim CorrectCapacity As Single = LevelCompleteInfo.LevelTotalRotatesCapacity / LevelCompleteInfo.LevelTotalDeviceInRotateMode

		Dim RetData As Single
		If m_objSysVentilationLevels.CycleTimeSec = 0 Then
			If CShort(LevelCompleteInfo.LevelOnSeconds + LevelCompleteInfo.LevelOffSeconds) Then
				RetData = CorrectCapacity * (LevelCompleteInfo.LevelOnSeconds / CShort(LevelCompleteInfo.LevelOnSeconds + LevelCompleteInfo.LevelOffSeconds))
			Else
				RetData = 0
			End If
		Else
			RetData = CorrectCapacity * (LevelCompleteInfo.LevelOnSeconds / m_objSysVentilationLevels.CycleTimeSec)
		End If
		LevelCompleteInfo.LevelTotalRotatesCapacity = RetData
	End Sub


	''' <summary>
	''' None and Rotate give 0 here, since rotation is handled per level. Continuous gives the full
	''' capacity, and Cycle scales it by the on fraction. Example: capacity 1000, on 30, off 90 and
	''' no fixed cycle gives 1000 × 30 / 120 = 250; with CycleTimeSec 60 it gives 500. A relay value
	''' of 0 returns 0.
	''' </summary>
	Private Function GetDeviceCalculatedAirCapacity(ByVal DeviceRelayType As Relays, ByVal DeviceFanMode As FanWorkingMode, ByVal LevelOnSec As Integer, ByVal LevelOffSec As Integer) As Integer
		Dim Capacity As Integer = 0
		If DeviceRelayType = Nothing Then
			Return 0
		End If
		Capacity = CInt(CapacityToView(m_objFanAirCapacity(DeviceRelayType)))
		Select Case DeviceFanMode
			Case FanWorkingMode.None
				Return 0
			Case FanWorkingMode.Continues
				Return Capacity
			Case FanWorkingMode.Cycle
				If m_objSysVentilationLevels.CycleTimeSec = 0 Then
					If CShort(LevelOnSec + LevelOffSec) <> 0 Then
						Return CInt(Capacity * (LevelOnSec / CShort(LevelOnSec + LevelOffSec)))
					Else
						Return 0
					End If
				Else
					Return CInt(Capacity * (LevelOnSec / m_objSysVentilationLevels.CycleTimeSec))
				End If
		End Select
		Return 0
	End Function


	''' <summary>
	''' Array.FindIndex takes a one-argument predicate, so the value to find is passed through
	''' Utilities.SearchedValue, set just before the search.
	''' </summary>
	Private Function RelayExist(ByVal relay As Relays) As Boolean
		Utilities.SearchedValue = relay
		Dim index As Integer = Array.FindIndex(_RelaysLayout, AddressOf Utilities.FindItemInArray)
		If index >= 0 Then Return True
		Return False
	End Function

	''' <summary>
	''' Returns the two-bit mode of fan fan_num; for example, val 13 (binary 1101) with fan_num 1
	''' gives 13 &gt;&gt; 2 = 3, And 3 = 3.
	''' </summary>
	Private Function GetDeviceFanMode(ByVal val As Integer, ByVal fan_num As Integer) As Byte
		Dim tempval As Byte = CByte(val >> (fan_num * 2) And 3)
		Return tempval
	End Function
	''' <summary>
	''' Clears the device's bit pair, then ORs in the new mode; the result comes back only through
	''' TotalDevicesMode. Example: total 13, index 1, mode 1 gives 13 And Not 12 = 1, Or 4 = 5.
	''' </summary>
	Public Function UpdateDeviceFanMode(ByVal NewMode As Integer, ByVal DeviceIndex As Integer, ByRef TotalDevicesMode As Integer) As Integer
		TotalDevicesMode = TotalDevicesMode And Not (3 << (DeviceIndex * 2)) 'mask the value
		TotalDevicesMode = TotalDevicesMode Or (NewMode << (DeviceIndex * 2)) 'set the new value
	End Function


	''' <summary>
	''' The natural range is checked first, so it wins over tunnel. Example: natural levels 5-8 and
	''' first tunnel level 20 make level 6 natural, levels 20-30 tunnel and level 3 minimum.
	''' </summary>
	Private Function LevelVentType(ByVal LevelNumber As Integer) As Global.Belrirel.LevelVentType
		If (LevelNumber >= m_objSysVentilationLevels.FirstNaturalLevel) And (LevelNumber <= m_objSysVentilationLevels.LastNaturalLevel) Then
			Return Global.Belrirel.LevelVentType.Natural
		ElseIf (m_objSysVentilationLevels.FirstTunnelLevel > 0) And (LevelNumber >= m_objSysVentilationLevels.FirstTunnelLevel) Then
			Return Global.Belrirel.LevelVentType.Tunnel

		Else
			Return Global.Belrirel.LevelVentType.Minimum
		End If


	End Function

End Class
