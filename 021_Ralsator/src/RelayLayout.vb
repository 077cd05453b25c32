' Presents a relay layout table as an 80-row grid and converts it between the raw table buffer and
' per-slot Func and Mode structures, with a separate structure array for table version 8. CopyData
' moves data between conv_buf and the structures. ConvertDataFromStructureToDataTable fills the
' grid, ValueValidation checks each edit in the relay column, and UpdateStruct writes edits back.
' The grid routines size themselves from the row and column counts that SetRowsAndColsNum sets.
' For versions 7 and 71 the structures hold codes shifted by convert_relays while the buffer holds
' unshifted ones. A one-cell lower grid shows the relay card type for the clicked row, read from a
' SwitchCards object passed to InitializeTable.
Imports SolnoLio
Imports System.Windows.Forms
Imports DalnoMex
#Const DEBUG = 0


Public Class RelayLayout
	Inherits cPlatinumTable

#Region "STRUCTURES"
	''' <summary>
	''' Both arrays have 82 slots, 0 to 81, and slots 1 to 80 line up with grid rows 0 to 79 and
	''' with the Relay indexes. Versions 7 and 71 use P_Relay_Layout and version 8 uses
	''' P_Relay_Layout_Ver8.
	''' </summary>
	Private P_Relay_Layout(81) As RelayLayout_Struct
	Private P_Relay_Layout_Ver8(81) As RelayLayout_Struct_Ver8
#End Region

	' Holds an object with SwitchCards information (relay cards types)
	Private _SwitchCards As SwitchCards


	Public Sub New()
		m_intTableCommandID = 50

		_ShowColumnsHeader = True

		' Record size is the length of one version 7 structure, and CopyDataVer7 steps through the
		' buffer by the same length.
		m_intRecordSize = Len(P_Relay_Layout(1)) ' record length
		m_boolShowDownGrid = True
		' The lower grid is a single cell. DownGridProperties hands this table out, and
		' UpdateRelayStatus and DisplayDataGridVer7 write the card type into its row 0, column 0.
		m_objDtForDownGrid = New DataTable
		m_objDtForDownGrid.Columns.Add()
		m_objDtForDownGrid.Rows.Add()


	End Sub

#Region "PROPERTIES (PUBLIC)"
	''' <summary>
	''' Valid indexes are 1 to 80. Anything else, including 0 and 81, shows a message box and
	''' returns Relays.NONE. Which array is read depends on Table_Version, so version 8 reads the
	''' Ver8 structures.
	''' </summary>
	Default Public ReadOnly Property Relay(index As Integer) As Relays
		Get
			If (MyBase.Table_Version = 8) Then
				If index > 0 And index < 81 Then
					Return P_Relay_Layout_Ver8(index).Func
				Else
					Windows.Forms.MessageBox.Show("No relay number " & index)
					Return Relays.NONE
				End If
			Else
				If index > 0 And index < 81 Then
					Return P_Relay_Layout(index).Func
				Else
					Windows.Forms.MessageBox.Show("No relay number " & index)
					Return Relays.NONE
				End If
			End If
		End Get
	End Property
	''' <summary>
	''' Scans slots 1 to 81 of the array for the current version and returns True on the first slot
	''' whose Func equals number.
	''' </summary>
	Public ReadOnly Property RelayExist(number As Integer) As Boolean
		Get
			If MyBase.Table_Version = 8 Then
				For i As Integer = 1 To 81
					If P_Relay_Layout_Ver8(i).Func = number Then
						Return (True)
					End If
				Next
			Else
				For i As Integer = 1 To 81
					If P_Relay_Layout(i).Func = number Then
						Return (True)
					End If
				Next
			End If

			Return (False)

		End Get
	End Property
	''' <summary>
	''' Returns the first slot from 1 to 81 whose Func equals number, or 0 when none does. For
	''' example, if slot 12 is the first to hold the code, the result is 12.
	''' </summary>
	Public ReadOnly Property RelayPlace(number As Integer) As Integer
		Get
			If MyBase.Table_Version = 8 Then
				For i As Integer = 1 To 81
					If P_Relay_Layout_Ver8(i).Func = number Then
						Return (i)
					End If
				Next
			Else
				For i As Integer = 1 To 81
					If P_Relay_Layout(i).Func = number Then
						Return (i)
					End If
				Next
			End If
			Return (0)

		End Get
	End Property

	''' <summary>
	''' A new object is built on each read, but its Data points at the shared m_objDtForDownGrid, so
	''' later writes to that table show through.
	''' </summary>
	Public Overrides ReadOnly Property DownGridProperties() As GridProperties
		Get
			Dim gridProps As New GridProperties
			gridProps.TotalColumns = 1
			gridProps.TotalRows = 1
			gridProps.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
			gridProps.ColumnsAlignment.Add(DataGridViewContentAlignment.MiddleCenter)
			gridProps.Data = m_objDtForDownGrid
			Return gridProps
		End Get
	End Property
#End Region

#Region "SUBROUTINES/FUNCTIONS (PUBLIC)"

	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' If several related objects are SwitchCards, the last one wins. With none, _SwitchCards
		' stays Nothing, yet DisplayDataGridVer7 and UpdateRelayStatus both read from it.
		For i As Integer = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects(i).GetType.Name
				Case "SwitchCards"
					_SwitchCards = CType(_RelatedObjects(i), SwitchCards)
			End Select
		Next

	End Sub

	Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As List(Of TableGridEventsHandlerDefinition))

		' Plain clicks and cell mouse clicks both go to UpdateRelayStatus. Each one asks for the
		' lower grid to be refreshed rather than for an upper-level action.
		Dim gridEventRequest As New TableGridEventsHandlerDefinition

		gridEventRequest.GridEvent = DataGridViewEvents.Click
		gridEventRequest.EventHandler = AddressOf UpdateRelayStatus
		gridEventRequest.PerformActionInUpperLevel = False
		gridEventRequest.ActionToPerform = ActionToPerformInUpperLevel.UpdateLowerGrid
		TableGridEventListObject.Add(gridEventRequest)

		gridEventRequest = New TableGridEventsHandlerDefinition
		gridEventRequest.GridEvent = DataGridViewEvents.CellMouseClick
		gridEventRequest.EventHandler = AddressOf UpdateRelayStatus
		gridEventRequest.PerformActionInUpperLevel = False
		gridEventRequest.ActionToPerform = ActionToPerformInUpperLevel.UpdateLowerGrid
		TableGridEventListObject.Add(gridEventRequest)

	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		' Versions 7 and 71 shift codes back before the copy and forward again after it, so the
		' buffer sees unshifted codes while the structures keep shifted ones. A version other than
		' 7, 71 or 8 copies nothing.
		If MyBase.Table_Version = 7 Or MyBase.Table_Version = 71 Then
			unconvert_relays()
			CopyDataVer7(data_direction)
			convert_relays()
		ElseIf MyBase.Table_Version = 8 Then
			CopyDataVer8(data_direction)
		End If
	End Sub

	Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
		Dim i As Integer
		Dim k As Integer = 0
		Dim total_table_data_size As Integer = m_intTotalTableDataSize
		Dim rec_size As Integer = Len(P_Relay_Layout(1))
		' i is the 1-based start of each record in conv_buf and k is the slot it fills, starting
		' at slot 0, so record n goes to slot n. Func is at the record's first position and Mode
		' at the next, and data_direction decides which way the converter copies.
		For i = 1 To total_table_data_size Step rec_size

			Utilities.ElementConverter(conv_buf, P_Relay_Layout(k).Func, data_direction, i)
			Utilities.ElementConverter(conv_buf, P_Relay_Layout(k).Mode, data_direction, i + 1)

			k = k + 1
		Next

	End Sub

	Private Sub CopyDataVer8(ByVal data_direction As DataDirection)

		Dim i As Integer = 1
		Dim k As Integer = 0
		Try


			Dim total_table_data_size As Integer = m_intTotalTableDataSize
			Dim rec_size As Integer = Len(P_Relay_Layout_Ver8(1))
			' Walks the buffer one Ver8 record at a time, filling slots from 0 upward.
			For index As Integer = 1 To total_table_data_size Step rec_size

				Utilities.ElementConverterA(conv_buf, P_Relay_Layout_Ver8(k).Func, data_direction, i)
				Utilities.ElementConverterA(conv_buf, P_Relay_Layout_Ver8(k).Mode, data_direction, i)

				k = k + 1
			Next


		Catch ex As Exception
			' An exception ends the copy with a plain message box and leaves the slots already
			' converted as they are.
			MsgBox("error")
		End Try
	End Sub

	''' <summary>
	''' Maps the clicked grid row to a group of five rows and a place within that group, then shows
	''' that place's card type in the lower grid.
	''' </summary>
	Private Sub UpdateRelayStatus(ByVal DownGridData As GridProperties)

		Dim relayCardNum As Integer
		Dim boardRowNum As Integer = DownGridData.EditedCellRow
		Dim newReqToUpperLevel As New GridProperties

		Try
			' Example: row 7 gives 8 Mod 5 = 3. Then 8 \ 5 = 1, plus one for the nonzero
			' remainder, gives group 2, so RelayType(2, 3) is read. Row 4 gives remainder 0, which
			' means place 5 of group 1.
			relayCardNum = (boardRowNum + 1) Mod 5
			If relayCardNum = 0 Then
				relayCardNum = 5
			End If
			boardRowNum = (DownGridData.EditedCellRow + 1) \ 5
			If (DownGridData.EditedCellRow + 1) Mod 5 Then
				boardRowNum = boardRowNum + 1
			End If
			' The lower level is only told to update when the card type changes, and the request
			' carries only the data table.
			If m_objDtForDownGrid.Rows(0)(0) <> _SwitchCards.RelayType(boardRowNum, relayCardNum) Then
				m_objDtForDownGrid.Rows(0)(0) = _SwitchCards.RelayType(boardRowNum, relayCardNum)
				newReqToUpperLevel.Data = m_objDtForDownGrid
				m_objUpdateLowerGridMethod(newReqToUpperLevel)
			End If
		Catch ex As Exception
			' Failures are shown under the table caption and are not passed on to the grid.
			MessageBox.Show(ex.Message, m_strTableCaption)
		End Try


	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		' Version 8 is reported as unsupported but still returns True. Any version other than 7,
		' 71 or 8 falls through to the Function's default return value, False.
		If MyBase.Table_Version = 8 Then
			MessageBox.Show("This Table currently not supported", "VelvonoNet - Relay Layout", MessageBoxButtons.OK)
			Return True
		ElseIf MyBase.Table_Version = 7 Or MyBase.Table_Version = 71 Then
			Return (DisplayDataGridVer7(dg_display))
		Else

		End If
	End Function

	Private Function DisplayDataGridVer7(ByRef dg_display As datagridDisplay) As Boolean

		dg_display.TheDataGrid.ReadOnly = True
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleCenter
		' Headers come from the Language keys PP_R_Layout0 and PP_R_Layout1. In multi-vent mode,
		' each extra column i uses the key PP_R_Layout followed by i and shows as a centred check
		' box.
		dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_R_Layout0")
		dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_R_Layout1")
		dg_display.TheDataGrid.Columns(0).ReadOnly = True

		If m_enumVentMode = VentMode.MultiVent Then
			For i As Integer = 2 To m_intTableTotalColumns - 1
				dg_display.TheDataGrid.Columns(i).HeaderText = Language("PP_R_Layout" & i)
				dg_display.ColumnPresentation(i) = New DataGridViewCheckBoxCell
				dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
			Next
		End If
		' Seeds the lower grid with the card type for row 0, which is what UpdateRelayStatus
		' computes for that row. This gives its first comparison a matching value.
		m_objDtForDownGrid.Rows(0)(0) = _SwitchCards.RelayType(1, 1)


		Return (True)
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		' The row count is fixed at 80 for every version. The column count is only set for
		' versions 7, 71 and 8; otherwise it keeps its previous value.
		m_intTableTotalRows = 80
		If MyBase.Table_Version = 7 Or MyBase.Table_Version = 71 Or MyBase.Table_Version = 8 Then
			If m_enumVentMode = VentMode.MultiVent Then
				' The five columns are the number, the relay and three mode check boxes; the
				' two-column layout drops the check boxes.
				m_intTableTotalColumns = 5
			Else
				m_intTableTotalColumns = 2
			End If
		End If
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

		If MyBase.Table_Version = 7 Or MyBase.Table_Version = 71 Then
			UpdateDataGridVer7(dg_table)
		ElseIf MyBase.Table_Version = 8 Then
			UpdateDataGridVer8(dg_table)
		End If

	End Sub

	Private Sub UpdateDataGridVer7(ByRef dg_table As datagridTable)
		Dim i As Integer

		For i = 0 To m_intTableTotalRows - 1
			' Column 0 holds the 1-based relay number and column 1 holds the function name from
			' Relay, which reads slot i + 1.
			dg_table.AddData(i + 1, i, 0)
			dg_table.AddData(Me.GetRelayLanguageString(Me.Relay(i + 1)), i, 1) ' Relay

			If m_enumVentMode = VentMode.MultiVent Then
				' The three check-box columns are bits 0, 1 and 2 of Mode, each scaled down to 0
				' or 1. For example, Mode 5 gives 1, 0 and 1.
				dg_table.AddData((P_Relay_Layout(i + 1).Mode And 1), i, 2)
				dg_table.AddData(((P_Relay_Layout(i + 1).Mode And 2) / 2), i, 3)
				dg_table.AddData(((P_Relay_Layout(i + 1).Mode And 4) / 4), i, 4)
			End If
		Next
		' MyBase.UpdateHelpArray receives the filled table, and ValueValidationVer7 later restores
		' rejected edits from help_array.
		MyBase.UpdateHelpArray(dg_table)
	End Sub

	Private Sub UpdateDataGridVer8(ByRef dg_table As datagridTable)
		Dim i As Integer

		For i = 0 To m_intTableTotalRows - 1
			dg_table.AddData(i + 1, i, 0)
			dg_table.AddData(Me.GetRelayLanguageString(Me.Relay(i + 1)), i, 1) ' Relay

			If m_enumVentMode = VentMode.MultiVent Then
				' Uses the same bit split as UpdateDataGridVer7, but reads from the version 8
				' structures.
				dg_table.AddData((P_Relay_Layout_Ver8(i + 1).Mode And 1), i, 2)
				dg_table.AddData(((P_Relay_Layout_Ver8(i + 1).Mode And 2) / 2), i, 3)
				dg_table.AddData(((P_Relay_Layout_Ver8(i + 1).Mode And 4) / 4), i, 4)
			End If
		Next
		MyBase.UpdateHelpArray(dg_table)
	End Sub


	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		' Only versions 7 and 71 write grid edits back. For version 8 the structures keep their
		' copied values, and AbortTransmit is not changed.
		If MyBase.Table_Version = 7 Or MyBase.Table_Version = 71 Then
			UpdateStructVer7(dg_table, dg_display)
		End If
	End Sub

	Private Sub UpdateStructVer7(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)

		Dim i As Integer
		Dim Modes(2) As Byte

		' Slot 0 is not a grid row, and its Func is set to 10 each time the grid is written back.
		P_Relay_Layout(0).Func = 10

		' Row i fills slot i+1. Column 1 shows the function's name and is read-only, so Func keeps
		' the code it was read with.
		For i = 0 To m_intTableTotalRows - 1
			' Set Relay number
			P_Relay_Layout(i + 1).Func = Me.Relay(i + 1)

			' In single-vent mode the grid has no mode columns, so Mode keeps its copied value.
			' Otherwise, check cells reading "True", "False" and "True" give 1 + 0 + 4 = 5, which
			' reverses the split done by UpdateDataGridVer7.
			If m_enumVentMode = VentMode.MultiVent Then
				' Read Modes from dg_table
				If dg_table(i, 2, -1) = "True" Then
					Modes(0) = 1
				Else
					Modes(0) = 0
				End If
				If dg_table(i, 3, -1) = "True" Then
					Modes(1) = 1
				Else
					Modes(1) = 0
				End If
				If dg_table(i, 4, -1) = "True" Then
					Modes(2) = 1
				Else
					Modes(2) = 0
				End If

				' Set Relay Modes
				P_Relay_Layout(i + 1).Mode = Modes(0) + (Modes(1) * 2) + (Modes(2) * 4)
			End If
		Next

	End Sub

	''' <summary>
	''' Only column 1 is checked, and only for versions 7 and 71. Edits to other columns pass
	''' unchanged.
	''' </summary>
	Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		If MyBase.Table_Version = 7 Or MyBase.Table_Version = 71 Then
			ValueValidationVer7(row_num, col_num, dg_table)
		End If
	End Sub

	Private Sub ValueValidationVer7(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
		Dim i As Integer

		Select Case col_num
			Case 0


			Case 1
				Select Case row_num

					' Rows 30 to 34 form the seventh group of five rows as UpdateRelayStatus
					' groups them, and _SwitchCards(7) is that group's card. Rows 35 to 39 use
					' _SwitchCards(8) in the same way.
					Case 30 To 34 ' RADIANT Relsys
						If _SwitchCards(7) = RelayCardType.SWITCH_TYPE_R8 Then

							' When that card is SWITCH_TYPE_R8, codes from ALARM to AS_RELAY_80
							' are refused, as are the listed curtain, tunnel, inlet and radiant
							' high codes. A refused cell goes back to its help_array value.
							If (dg_table(row_num, col_num, -1) >= Relays.ALARM And dg_table(row_num, col_num, -1) <= Relays.AS_RELAY_80 Or
									dg_table(row_num, col_num, -1) = Relays.CURT1_Cl Or dg_table(row_num, col_num, -1) = Relays.CURT2_Cl Or
									dg_table(row_num, col_num, -1) = Relays.CURT3_CL Or dg_table(row_num, col_num, -1) = Relays.CURT4_CL Or
									dg_table(row_num, col_num, -1) = Relays.TUNNEL_CL Or dg_table(row_num, col_num, -1) = Relays.INLET_CL Or
									dg_table(row_num, col_num, -1) = Relays.INLET_CL_2 Or dg_table(row_num, col_num, -1) = Relays.RADIANT1HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT2HIGH Or dg_table(row_num, col_num, -1) = Relays.RADIANT3HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT4HIGH Or dg_table(row_num, col_num, -1) = Relays.RADIANT5HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT6HIGH Or dg_table(row_num, col_num, -1) = Relays.RADIANT7HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT8HIGH) Then

								dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
								Exit Sub
							End If


							' Only codes 1 to 172 must be unique; 0 and codes of 173 or more may
							' repeat. The check compares against rows 0 to 79 and skips the edited
							' row.
							If Val(dg_table(row_num, col_num, -1)) <> 0 And Val(dg_table(row_num, col_num, -1)) < 173 Then

								For i = 1 To 80
									If (Val(dg_table(row_num, col_num, -1)) = Val(dg_table(i - 1, col_num, -1))) And ((i - 1) <> row_num) Then
										dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
										Exit Sub
									End If
								Next
							End If
							' On acceptance, help_array stores the function name for the new code,
							' and that name is what a later rejected edit restores.
							help_array(row_num, col_num) = GetRelayLanguageString(dg_table(row_num, col_num, -1))

						Else
							' With any other card type, only the uniqueness check applies.
							If Val(dg_table(row_num, col_num, -1)) <> 0 And Val(dg_table(row_num, col_num, -1)) < 173 Then
								For i = 1 To 80
									If (Val(dg_table(row_num, col_num, -1)) = Val(dg_table(i - 1, col_num, -1))) And ((i - 1) <> row_num) Then
										dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
										Exit Sub
									End If
								Next
							End If

							help_array(row_num, col_num) = GetRelayLanguageString(dg_table(row_num, col_num, -1))
						End If

					Case 35 To 39 ' PP Relsys

						' Applies the same checks as rows 30 to 34, but for the eighth card.
						If _SwitchCards(8) = RelayCardType.SWITCH_TYPE_R8 Then

							If (dg_table(row_num, col_num, -1) >= Relays.ALARM And dg_table(row_num, col_num, -1) <= Relays.AS_RELAY_80 Or
									dg_table(row_num, col_num, -1) = Relays.CURT1_Cl Or dg_table(row_num, col_num, -1) = Relays.CURT2_Cl Or
									dg_table(row_num, col_num, -1) = Relays.CURT3_CL Or dg_table(row_num, col_num, -1) = Relays.CURT4_CL Or
									dg_table(row_num, col_num, -1) = Relays.TUNNEL_CL Or dg_table(row_num, col_num, -1) = Relays.INLET_CL Or
									dg_table(row_num, col_num, -1) = Relays.INLET_CL_2 Or dg_table(row_num, col_num, -1) = Relays.RADIANT1HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT2HIGH Or dg_table(row_num, col_num, -1) = Relays.RADIANT3HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT4HIGH Or dg_table(row_num, col_num, -1) = Relays.RADIANT5HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT6HIGH Or dg_table(row_num, col_num, -1) = Relays.RADIANT7HIGH Or
									dg_table(row_num, col_num, -1) = Relays.RADIANT8HIGH) Then

								dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
								Exit Sub
							End If


							If Val(dg_table(row_num, col_num, -1)) <> 0 And Val(dg_table(row_num, col_num, -1)) < 173 Then

								For i = 1 To 80
									If (Val(dg_table(row_num, col_num, -1)) = Val(dg_table(i - 1, col_num, -1))) And ((i - 1) <> row_num) Then
										dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
										Exit Sub
									End If
								Next
							End If
							help_array(row_num, col_num) = GetRelayLanguageString(dg_table(row_num, col_num, -1))
						Else
							If Val(dg_table(row_num, col_num, -1)) <> 0 And Val(dg_table(row_num, col_num, -1)) < 173 Then
								For i = 1 To 80
									If (Val(dg_table(row_num, col_num, -1)) = Val(dg_table(i - 1, col_num, -1))) And ((i - 1) <> row_num) Then
										dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
										Exit Sub
									End If
								Next
							End If

							help_array(row_num, col_num) = GetRelayLanguageString(dg_table(row_num, col_num, -1))
						End If

					Case Else
						' Rows outside 30 to 39 only get the uniqueness check.
						If Val(dg_table(row_num, col_num, -1)) <> 0 And Val(dg_table(row_num, col_num, -1)) < 173 Then
							For i = 1 To 80
								If (Val(dg_table(row_num, col_num, -1)) = Val(dg_table(i - 1, col_num, -1))) And ((i - 1) <> row_num) Then
									dg_table(row_num, col_num, -1) = help_array(row_num, col_num).ToString()
									Exit Sub
								End If
							Next
						End If

						help_array(row_num, col_num) = GetRelayLanguageString(dg_table(row_num, col_num, -1))
				End Select
		End Select

	End Sub

	''' <summary>
	''' Shifts codes into the numbering the structures hold outside CopyData. Codes 9 to 32 move up
	''' by 8 to become 17 to 40, codes of 33 or more move up by 32, and 0 to 8 stay as they are. For
	''' example, 12 becomes 20 and 40 becomes 72. All 82 slots are shifted, slot 0 included.
	''' </summary>
	Private Sub convert_relays()
		Dim i As Integer

		For i = 0 To P_Relay_Layout.Length - 1
			If P_Relay_Layout(i).Func >= 9 And P_Relay_Layout(i).Func <= 32 Then
				P_Relay_Layout(i).Func = P_Relay_Layout(i).Func + 8
			ElseIf P_Relay_Layout(i).Func >= 33 Then
				P_Relay_Layout(i).Func = P_Relay_Layout(i).Func + 32
			End If
		Next
	End Sub

	''' <summary>
	''' Undoes convert_relays, so the structures hold the unshifted codes during a version 7 copy.
	''' </summary>
	Private Sub unconvert_relays()
		Dim i As Integer

		' Code 17 to 40 go down by 8 and codes of 65 or more go down by 32, so 20 returns to 12
		' and 72 to 40.
		For i = 0 To P_Relay_Layout.Length - 1
			If P_Relay_Layout(i).Func >= 17 And P_Relay_Layout(i).Func <= 40 Then
				P_Relay_Layout(i).Func = P_Relay_Layout(i).Func - 8
			ElseIf P_Relay_Layout(i).Func >= 65 Then
				P_Relay_Layout(i).Func = P_Relay_Layout(i).Func - 32
			End If
		Next
	End Sub

	''' <summary>
	''' Returns 162 strings, Func then Mode for each of slots 0 to 80, always from the version 7
	''' structures. Slot n fills positions 2n and 2n + 1, and slot 81 is left out.
	''' </summary>
	Public Function ToArray() As String()
		Dim str_arr_content(161) As String
		Dim i As Integer
		Dim x As Integer

		x = 0
		For i = 0 To 80
			str_arr_content(x) = P_Relay_Layout(i).Func
			x = x + 1
			str_arr_content(x) = P_Relay_Layout(i).Mode
			x = x + 1
		Next
		Return str_arr_content

	End Function

	Public Overrides Sub UpdateRelayArray(ByRef relay_array() As Object)
		Dim i As Integer

		' Fills positions 1 to 80 through Relay, so the version in use picks the array. Position 0
		' is not written.
		For i = 1 To 80
			relay_array(i) = Relay(i)
		Next
	End Sub
#End Region

End Class
