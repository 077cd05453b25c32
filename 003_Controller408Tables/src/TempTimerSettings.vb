' Shows and edits a controller's temperature and timer table in a grid, where each row is a relay
' or special stage with on and off temperatures and, for some stages, a timer choice.
' SetRowsAndColsNumVer3 fills P_Set from the enabled timer_set entries, optional tunnel and
' natural-vent rows and a set-temperature row, sorted by on temperature.
' ConvertDataFromStructureToDataTable turns those rows into text and records each row's stage in
' Stage. PrepareGridForDisplay locks, greys or adds combo boxes by stage, and UpdateStruct reads
' edits back as differences from the set temperature.
Imports System.Math
Imports System.Windows.Forms
Imports s = SolnoLio.cPlatinumTable2_405

Public Class TempTimerSettings
	Inherits Controller_405_Tables.TempTimerSettings

	Public Sub New()
		MyBase.New()
	End Sub

#Region "Set Rows and Cols from Box Data"
	''' <summary>
	''' Depends on m_intTableTotalRows and P_Set from SetRowsAndColsNumVer3, and blanks the
	''' zero-timer label written by ConvertDataFromStructureToDataTable.
	''' </summary>
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
		Dim c As Integer, r As Integer
		dg_display.TheDataGrid.Columns(0).HeaderText = Language("PP_Device")
		dg_display.TheDataGrid.Columns(1).HeaderText = Language("PP_ONN")
		dg_display.TheDataGrid.Columns(2).HeaderText = Language("PP_OFF")
		dg_display.TheDataGrid.Columns(3).HeaderText = Language("PP_Timer")
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
		dg_display.ColumnAlignment(2) = DataGridViewContentAlignment.MiddleCenter
		dg_display.ColumnAlignment(3) = DataGridViewContentAlignment.MiddleCenter
		dg_display.TheDataGrid.Columns(0).ReadOnly = True
		dg_display.ColumnFormat(1) = "{0:0.0}"
		dg_display.ColumnFormat(2) = "{0:0.0}"
		dg_display.ColumnSpecialPresentation(1, "XXXX") = DalnoMex.Column_Special_Presentation.Temperature ' use temp view sign
		dg_display.ColumnSpecialPresentation(2, "XXXX") = DalnoMex.Column_Special_Presentation.Temperature ' use temp view sign

		' The set-temperature row is fully locked, and fixed relays plus the natural and tunnel
		' rows get no timer; every other stage picks from six timer labels in a combo box.
		For r = 0 To m_intTableTotalRows - 1
			Select Case P_Set(r).Stage
				Case modConsts.Relays.SET_TEMPERATURE ' 277
					dg_display.TheDataGrid.Rows(r).Cells(1).ReadOnly = True
					dg_display.TheDataGrid.Rows(r).Cells(2).ReadOnly = True
					dg_display.TheDataGrid.Rows(r).Cells(3).ReadOnly = True
					dg_display.TheDataGrid.Rows(r).Cells(2).Style.BackColor = Drawing.Color.LightGray
					dg_display.TheDataGrid.Rows(r).Cells(3).Style.BackColor = Drawing.Color.LightGray

				Case modConsts.Relays.NATURAL, modConsts.Relays.TUNNEL, _
					 1 To 16, 17 To 63, 118 To 121
					dg_display.TheDataGrid.Rows(r).Cells(3).ReadOnly = True
					dg_display.TheDataGrid.Rows(r).Cells(3).Style.BackColor = Drawing.Color.LightGray


				Case Else ' set to combo box - change from text to combo
					dg_display.CellPresentation(r, 3) = New DataGridViewComboBoxCell()
					dg_display.ComboCellList(r, 3) = Language("PP_Timers0")
					dg_display.ComboCellList(r, 3) = Language("PP_Timers1")
					dg_display.ComboCellList(r, 3) = Language("PP_Timers2")
					dg_display.ComboCellList(r, 3) = Language("PP_Timers3")
					dg_display.ComboCellList(r, 3) = Language("PP_Timers4")
					dg_display.ComboCellList(r, 3) = Language("PP_Timers5")

			End Select
		Next
		' Scans every cell so that a zero timer shows as empty rather than as its label.
		For r = 0 To m_intTableTotalRows - 1
			For c = 0 To m_intTableTotalColumns - 1
				If dg_display.Item(r, c).ToString() = Language("PP_Timers0") Then dg_display.Item(r, c) = ""
			Next
		Next
		Return True

	End Function

	''' <summary>
	''' Rows go at index c-1 with c starting at 1; the set-temperature row takes the last slot
	''' without incrementing, so c ends equal to the row count.
	''' </summary>
	Protected Overrides Sub SetRowsAndColsNumVer3()
		Dim r As Integer
		Dim c As Integer
		Dim change As Boolean

		Dim allowed As modConsts.Relays() = Nothing

		m_intTableTotalColumns = 4

		c = 1 ' c counts up to 32 for comlink
		r = 0
		' Entries 0 through 135 are scanned and only those with Stage 1 become rows; Stage holds
		' the entry index, and the stored offsets plus the set temperature give absolute values.
		Do Until r > 135
			If timer_set(r).Stage = 1 Then
				ReDim Preserve allowed(c - 1)
				P_Set(c - 1).Stage = CShort(r)
				allowed(c - 1) = CType(P_Set(c - 1).Stage, modConsts.Relays)
				P_Set(c - 1).P_On = _STD.STDData.Set_Temperature + timer_set(r).P_On
				P_Set(c - 1).Off = _STD.STDData.Set_Temperature + timer_set(r).Off
				P_Set(c - 1).Timer = timer_set(r).Timer
				c = c + 1
			End If
			r = r + 1
		Loop
		
		If _Setup.Tunnel = 1 Then
			P_Set(c - 1).Stage = CShort(Val(modConsts.Relays.TUNNEL))
			P_Set(c - 1).P_On = _STD.STDData.Set_Temperature + _STD.STDData.Tunnel_On
			P_Set(c - 1).Off = _STD.STDData.Set_Temperature + _STD.STDData.Tunnel_Off
			c = c + 1
		End If

		If _Setup.NaturalVent = 1 Then
			P_Set(c - 1).Stage = CShort(Val(modConsts.Relays.NATURAL))
			P_Set(c - 1).P_On = _STD.STDData.Set_Temperature + _STD.STDData.Natural_On
			P_Set(c - 1).Off = _STD.STDData.Set_Temperature + _STD.STDData.Natural_Off
			c = c + 1
		End If

		' The 0.01 sorts this row just above any row whose on offset is exactly zero, while
		' ConvertDataFromStructureToDataTable still shows the plain set temperature.
		P_Set(c - 1).Stage = CShort(Val(modConsts.Relays.SET_TEMPERATURE))
		P_Set(c - 1).P_On = _STD.STDData.Set_Temperature + 0.01

		' Writes a zero row after the last used one.
		If (c + 1 < 32 + 74) Then
			P_Set(c).Stage = 0
			P_Set(c).P_On = 0
		End If

		' Bubble sort into descending on temperature, with rows whose P_On is 0 sinking to the
		' end. Example: set temperature 25, relay 3 with on offset 2 and tunnel with on offset 5
		' give tunnel 30, relay 3 at 27, then set temperature 25.01, so c is 3.
		change = True
		Do While change

			change = False
			For r = 1 To c - 1
				If (P_Set(r - 1).P_On < P_Set(r).P_On) Or (P_Set(r - 1).P_On = 0) Then
					If P_Set(r).P_On <> 0 Then
						' switched the two sets
						Sett = P_Set(r - 1)
						P_Set(r - 1) = P_Set(r)
						P_Set(r) = Sett
						change = True
					End If
				End If
			Next r
		Loop
		
		' save the number of rows that are used in this table
		m_intTableTotalRows = c
	End Sub
#End Region
	''' <summary>
	''' take data from the structure and put in the matrix
	''' we can change the labels names in this functions
	''' </summary>
	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As DalnoMex.datagridTable)
		' Rows are read from P_Set in sorted order, and Stage(r) keeps each row's stage for
		' UpdateStruct.
		Dim r As Integer

		For r = 0 To m_intTableTotalRows - 1
			Stage(r) = P_Set(r).Stage

			dg_table.AddData(GetRelayLanguageString(Stage(r)), r, 0)
			dg_table.AddData(TempToView(P_Set(r).P_On, False), r, 1)
			' Removes every " L" from the name text.
			If dg_table(r, 0).ToString.Contains(" L") Then
				dg_table(r, 0) = dg_table(r, 0).ToString.Replace(" L", "")
			End If

			Select Case P_Set(r).Stage
				Case modConsts.Relays.SET_TEMPERATURE ' hash temp
					' Overwrites column 1 with the set temperature without the sort offset and
					' keeps it in m_intSetTemperature.
					dg_table.AddData(TempToView(_STD.STDData.Set_Temperature, False), r, 1)
					m_intSetTemperature = CSng(dg_table(r, 1))
					dg_table.AddData("", r, 2)
					dg_table.AddData("", r, 3)
				Case modConsts.Relays.NATURAL ' natural 
					dg_table(r, 0) += " " & Language("Setting").ToString.ToUpper
					dg_table.AddData(TempToView(P_Set(r).Off, False), r, 2)
					dg_table.AddData("", r, 3)
				Case modConsts.Relays.TUNNEL
					dg_table(r, 0) += " " & Language("Setting").ToString.ToUpper
					dg_table.AddData(TempToView(P_Set(r).Off, False), r, 2)
					dg_table.AddData("", r, 3)
				Case 1 To 16
					dg_table.AddData(TempToView(P_Set(r).Off, False), r, 2)
					dg_table.AddData("", r, 3)
				Case 17 To 63
					dg_table.AddData(TempToView(P_Set(r).Off, False), r, 2)
					dg_table.AddData("", r, 3)
				Case Else
					' check timer 
					dg_table.AddData(TempToView(P_Set(r).Off, False), r, 2)
					' Timer n becomes the label PP_Timers with n appended, matching the combo
					' options built in PrepareGridForDisplay.
					If P_Set(r).Timer <> 0 Then
						dg_table.AddData(Language("PP_Timers" & P_Set(r).Timer), r, 3)
					Else
						dg_table.AddData(Language("PP_Timers0"), r, 3)
					End If
			End Select

		Next

		UpdateHelpArray(dg_table)

	End Sub


	Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

		Dim r As Integer
		Dim p As Integer
		Dim curr_stage As Short
		Dim std_data As Controller_405_Tables.STD_Struct
		Dim set_temp As Single

		' Edits go into std_data and reach _STD.STDData only after every row converts; a failing
		' row rethrows before that assignment.
		std_data = _STD.STDData
		' set_temp is the displayed set-temperature value; if no row has that stage it stays 0, so
		' the differences below become the full cell values.
		curr_stage = CShort(modConsts.Relays.SET_TEMPERATURE)
		For r = 0 To m_intTableTotalRows - 1
			If CShort(Stage(r)) = curr_stage Then
				set_temp = CSng(dg_table(r, 1))
				Exit For
			End If
		Next
		p = 1 ' count 32 to send to comlink 
		' On and off temperatures go back to differences from set_temp, reversing the addition in
		' SetRowsAndColsNumVer3. Example: set temperature 25.0 and a relay row at 27.0 pass 2.0 to
		' DiffToTransmit. timer_set is indexed by the row's stage number.
		For r = 0 To m_intTableTotalRows - 1
			Try
				Select Case Stage(r)

					Case modConsts.Relays.NATURAL

						std_data.Natural_On = DiffToTransmit(CSng(dg_table(r, 1)) - set_temp)
						std_data.Natural_Off = DiffToTransmit(CSng(dg_table(r, 2)) - set_temp)

					Case modConsts.Relays.TUNNEL

						std_data.Tunnel_On = DiffToTransmit(CSng(dg_table(r, 1)) - set_temp)
						std_data.Tunnel_Off = DiffToTransmit(CSng(dg_table(r, 2)) - set_temp)

					Case modConsts.Relays.SET_TEMPERATURE

						std_data.Set_Temperature = TempToTransmit(CSng(dg_table(r, 1)))

					Case 1 To 16, 17 To 63, 118 To 121
						' Only stage 0 is marked disabled, and fixed relays always store timer 0.
						If CShort(Stage(r)) = 0 Then
							timer_set(CShort(Stage(r))).Stage = 0
						Else
							timer_set(CShort(Stage(r))).Stage = 1
						End If
						timer_set(CShort(Stage(r))).P_On = (DiffToTransmit(CSng(dg_table(r, 1)) - set_temp))
						timer_set(CShort(Stage(r))).Off = DiffToTransmit(CSng(dg_table(r, 2)) - set_temp)
						timer_set(CShort(Stage(r))).Timer = 0

					Case Else
						If CShort(Stage(r)) = 0 Then
							timer_set(CShort(Stage(r))).Stage = 0
						Else
							timer_set(CShort(Stage(r))).Stage = 1
						End If
						timer_set(CShort(Stage(r))).P_On = DiffToTransmit(CSng(dg_table(r, 1)) - set_temp)
						timer_set(CShort(Stage(r))).Off = DiffToTransmit(CSng(dg_table(r, 2)) - set_temp)
						' The timer must convert to a byte; a failure goes to the Catch below.
						timer_set(CShort(Stage(r))).Timer = CByte(dg_display(r, 3))

				End Select

			Catch ex As Exception
				' Logs with the controller id and TableCmd, then rethrows so later rows are
				' skipped; timer_set entries for earlier rows were already written in place,
				' unlike std_data.
				DalnoMex.Utilities.WriteErrorToFile("TempAndTimerSetting", "UpdateStruct", CByte(m_intControllerID), TableCmd, ex.ToString, 0, False, "", False)
				Throw
			End Try
		Next

		_STD.STDData = std_data

	End Sub
End Class
