' Shows a scale's most recent weighings as a read-only grid. In Ver1 they are kept as four
' 100-slot series of readings, and in Ver9 as four 512-slot series of a reading plus a time. In
' AFC mode the four series are female and male for each of two scales; otherwise only the first
' two are shown, one per scale. InitializeTable picks up the GlobalSetting and WeightPointer
' related objects and builds the headers, CopyData moves the raw buffers to or from conv_buf,
' SetRowsAndColsNum sizes the grid from the write pointers, and
' ConvertDataFromStructureToDataTable fills it newest first. Each series is a ring buffer whose
' write pointer locates the newest reading and shows whether it has wrapped.
Imports DalnoMex
Imports SolnoLio

Public Class Last100Weights
	Inherits cTable

	''' <summary>
	''' Ver9 storage: series 0 to 3 by 512 slots, each holding a weight and a time; the newest
	''' reading is in the slot at the wrapped write pointer minus one.
	''' </summary>
	Dim scale_buffer(3, 511) As Last512Weights_Struct

	Dim weights_reads(3, 99) As Short 'contains weight values in gr for last 100 weigting, for both females and males for both scales.
	''' <summary>
	''' Row indices into weights_reads and scale_buffer; in AFC mode rows 0 and 1 belong to scale 1
	''' and rows 2 and 3 to scale 2.
	''' </summary>
	Private Const FEMALE_1 As Byte = 0
	Private Const MALE_1 As Byte = 1
	Private Const FEMALE_2 As Byte = 2
	Private Const MALE_2 As Byte = 3

	''' <summary>
	''' Row indices into scale_string; outside AFC mode they also pick weights_reads rows 0 and 1,
	''' which then hold one series per scale.
	''' </summary>
	Private Const SCALE_1 As Byte = 0
	Private Const SCALE_2 As Byte = 1
	Private Const NOF_READ As Byte = 100

	Private _GlobalSetting As GlobalSetting
	Private _WeightPointer As WeightPointer

	''' <summary>
	''' Per series, nonzero once that series' raw pointer has passed the buffer size, which makes
	''' the grid fill also list the older slots beyond the wrap point. It is only assigned in that
	''' case, so a nonzero value carries over to later calls on the same instance.
	''' </summary>
	Dim new_weight_pointer(3) As Integer
	Dim m_strListColumnHeaderText As New List(Of String)

	Public Sub New()
		m_intTableCommandID = 98
		Me._ShowColumnsHeader = True
	End Sub

	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)

		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' Related objects are matched by runtime class name; if one is absent its field stays
		' Nothing, and CopyData in quality-control mode or SetRowsAndColsNum will then fail on it.
		For intIndex As Integer = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects(intIndex).GetType.Name
				Case "GlobalSetting"
					_GlobalSetting = CType(_RelatedObjects(intIndex), GlobalSetting)
				Case "WeightPointer"
					_WeightPointer = CType(_RelatedObjects(intIndex), WeightPointer)
			End Select

		Next

		' GlobalSetting is read only by CopyData in quality-control mode, to take the real scale
		' mode, so it is dropped in every other mode.
		If Me.m_enumScaleMode <> ScaleMode.QualityControl Then
			RemoveUnUsedRelatedTables({"GlobalSetting"})
		End If

		' Headers are listed in column order and must match the column counts set in
		' SetRowsAndColsNum: 4 or 6 for Ver1 and 6 or 8 for Ver9, the larger count in AFC mode,
		' where each scale gets a female and a male column.
		If Me.Table_Version = table_version_num.Ver1 Then
			m_intRecordSize = 2
			m_strListColumnHeaderText.AddRange({Language("PP_Count") & " 1", _
									  Language("PP_Scale") & " 1", _
									  Language("PP_Count") & " 2", _
									  Language("PP_Scale") & " 2"})

			If Me.m_enumScaleMode = ScaleMode.AFC_Scale Then
				m_strListColumnHeaderText.Clear()
				m_strListColumnHeaderText.AddRange({Language("PP_Count") & " 1", _
										  Language("PP_Female") & " 1", _
										  Language("PP_Male") & " 1", _
										  Language("PP_Count") & " 2", _
										  Language("PP_Female") & " 2", _
										  Language("PP_Male") & " 2"})

			End If
		ElseIf Me.Table_Version = table_version_num.Ver9 Then
			m_intRecordSize = 4
			m_strListColumnHeaderText.Clear()
			m_strListColumnHeaderText.AddRange({Language("PP_Count") & " 1", _
											  Language("PP_Time") & " 1", _
											  Language("PP_Scale") & " 1", _
											  Language("PP_Count") & " 2", _
											  Language("PP_Time") & " 2", _
											  Language("PP_Scale") & " 2"})


			If Me.m_enumScaleMode = ScaleMode.AFC_Scale Then
				m_strListColumnHeaderText.Clear()
				m_strListColumnHeaderText.AddRange({Language("PP_Count") & " 1", _
												  Language("PP_Time") & " 1", _
												  Language("PP_Female") & " 1", _
												  Language("PP_Male") & " 1", _
												  Language("PP_Count") & " 2", _
												  Language("PP_Time") & " 2", _
												  Language("PP_Female") & " 2", _
												  Language("PP_Male") & " 2"})

			End If

		End If

	End Sub


	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

		' Quality-control mode is replaced by the mode held in GlobalSetting before any copy, so
		' grid sizing, filling and UpdateVariables all see the real mode.
		If Me.m_enumScaleMode = ScaleMode.QualityControl Then
			m_enumScaleMode = _GlobalSetting.ScaleMode
		End If

		If Table_Version = table_version_num.Ver1 Then
			CopyDataVer1(data_direction)
		Else
			' Any version other than Ver1 is treated as Ver9 and stored as such, so the later
			' sizing and fill steps take the Ver9 branch.
			Table_Version = table_version_num.Ver9
			CopyDataVer9(data_direction)
		End If

	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
		Dim ptr As Integer = 1
		Dim i As Integer

		' Layout in conv_buf is all 100 readings of series 0, then series 1, 2 and 3, with the
		' same ptr passed to every call, starting at 1. On an exception a message is shown and the
		' later readings are not converted.
		Try
			For i = 0 To 99
				Utilities.ElementConverter(conv_buf, weights_reads(0, i), data_direction, ptr, IsBigEndian)
			Next i
			For i = 0 To 99
				Utilities.ElementConverter(conv_buf, weights_reads(1, i), data_direction, ptr, IsBigEndian)
			Next i
			For i = 0 To 99
				Utilities.ElementConverter(conv_buf, weights_reads(2, i), data_direction, ptr, IsBigEndian)
			Next i
			For i = 0 To 99
				Utilities.ElementConverter(conv_buf, weights_reads(3, i), data_direction, ptr, IsBigEndian)
			Next i

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Last100Weights::CopyDataVer1")
		End Try

	End Sub

	Private Sub CopyDataVer9(ByVal data_direction As DataDirection)
		Dim i, j As Integer

		Dim ptr As Integer = 1

		' Layout is series by series, and within a series slot by slot, each slot as weight
		' followed by time; no exception is caught here.
		For i = 0 To 3
			For j = 0 To 511
				Utilities.ElementConverter(conv_buf, scale_buffer(i, j).weights, data_direction, ptr, IsBigEndian)
				Utilities.ElementConverter(conv_buf, scale_buffer(i, j).time, data_direction, ptr, IsBigEndian)
			Next j
		Next i
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

		Dim i As Integer

		' Zero rows means every write pointer counted for this mode was zero; the user is told and
		' False is returned.
		If [m_intTableTotalRows] = 0 Then
			MessageBox.Show("No Data")
			Return False
		Else
			Try
				' Headers are taken by column index, so a header list shorter than the column
				' count throws, which is caught and yields False.
				For i = 0 To [m_intTableTotalColumns] - 1
					dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
					dg_display.TheDataGrid.Columns(i).HeaderText = m_strListColumnHeaderText(i)

				Next i

				dg_display.TheDataGrid.ReadOnly = True
				Return True

			Catch ex As Exception
				MessageBox.Show(ex.Message, "Last100Weights::DisplayDataGrid")
				Return False
			End Try

		End If

	End Function

	Public Overrides Sub SetRowsAndColsNum()

		' Rows are the largest write pointer among the series shown, capped at the buffer size
		' because a larger pointer has wrapped. For example, AFC Ver1 pointers 30, 250, 0 and 5
		' give 250, capped to 100; outside AFC only the first two pointers count.
		If Table_Version = table_version_num.Ver1 Then
			If m_enumScaleMode = ScaleMode.AFC_Scale Then
				m_intTableTotalColumns = 6
				m_intTableTotalRows = Math.Max(Math.Max(_WeightPointer(0), _WeightPointer(1)), Math.Max(_WeightPointer(2), _WeightPointer(3)))
				If m_intTableTotalRows > 100 Then m_intTableTotalRows = 100
			Else
				m_intTableTotalColumns = 4
				m_intTableTotalRows = Math.Max(_WeightPointer(0), _WeightPointer(1))
				If m_intTableTotalRows > 100 Then m_intTableTotalRows = 100
			End If
		ElseIf Table_Version = table_version_num.Ver9 Then
			If m_enumScaleMode = ScaleMode.AFC_Scale Then
				m_intTableTotalColumns = 8
				m_intTableTotalRows = Math.Max(Math.Max(_WeightPointer(0), _WeightPointer(1)), Math.Max(_WeightPointer(2), _WeightPointer(3)))
				If m_intTableTotalRows > 512 Then m_intTableTotalRows = 512
			Else
				m_intTableTotalColumns = 6
				m_intTableTotalRows = Math.Max(_WeightPointer(0), _WeightPointer(1))
				If m_intTableTotalRows > 512 Then m_intTableTotalRows = 512
			End If
		End If

	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)

		' A version that is neither Ver1 nor Ver9 leaves the grid untouched; CopyData sets any
		' non-Ver1 version to Ver9.
		If Table_Version = table_version_num.Ver1 Then
			Call UpdateDataGridVer1(dg_table)
		ElseIf Table_Version = table_version_num.Ver9 Then
			Call UpdateDataGridVer9(dg_table)
		End If

	End Sub

	Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
		Dim total_points(3) As Integer
		Dim j, i, k As Integer
		Dim weight_string(3, 99) As String
		Dim scale_string(1, 99) As String
		Dim tmp_string As String

		Dim start_scale As Byte = 2

		Dim additional_weights(3) As Integer

		' start_scale trims the series loops: 2 keeps series 0 and 1 outside AFC mode, and 0 keeps
		' all four.
		If [m_enumScaleMode] = ScaleMode.AFC_Scale Then
			start_scale = 0
		End If

		Try
			'is there a turn around in counter
			Dim pt As String


			For j = 0 To 3 - start_scale
				' For a wrapped series, additional_weights counts the readings written since the
				' last wrap and new_weight_pointer the older slots after them; a raw 250 gives 50
				' and 50.
				If _WeightPointer(j) > 100 Then
					additional_weights(j) = _WeightPointer(j) Mod 100

					new_weight_pointer(j) = 100 - additional_weights(j)
				End If
				' The raw pointer counts every weighing, so it is reduced to a slot count and
				' written back into _WeightPointer. For example, 250 becomes 50. A multiple of
				' 100 becomes 100, the full buffer.
				If _WeightPointer(j) > 100 Then
					_WeightPointer(j) = ((_WeightPointer(j) - 1) Mod 100) + 1
				End If

				' total_points is the slot of the newest reading, or -1 when the pointer is 0,
				' which skips the fill. The wrapped pointer stays in the shared WeightPointer, so
				' any later read of it gets the slot count, not the raw count.
				total_points(j) = _WeightPointer(j) - 1
			Next j

			' Gives series 0 to 3 in AFC mode and 0 to 1 otherwise.
			For j = 0 To total_points.Length - (1 + start_scale) ' -1 because lenght include the zerro element
				k = 0

				' The first pass lists slots from total_points down to 0, so row 0 is the newest.
				' Readings in gr are divided by 1000; kilos are shown as is, other units go
				' through WeightToViewNoFormat with three decimals.
				For i = total_points(j) To 0 Step -1
					tmp_string = weights_reads(j, i) / 1000
					If weight_unit = WeightUnits.Kilo Then
						weight_string(j, k) = tmp_string
					Else
						weight_string(j, k) = String.Format("{0:0.000}", WeightToViewNoFormat(tmp_string))
					End If
					' Scale 1 rows are series 0 and 1 in AFC mode and series 0 otherwise; the cell
					' holds only the 1-based row number.
					If (start_scale = SCALE_1 And j < 2) Or (start_scale = 2 And j = 0) Then
						scale_string(SCALE_1, k) = k + 1
					Else
						scale_string(SCALE_2, k) = k + 1
					End If

					k = k + 1
				Next i
				' After a wrap the list is rebuilt from row 0 over all 100 slots:
				' additional_weights-1 down to 0, then 99 down to additional_weights. For 250 that
				' is slots 49..0 then 99..50; for 200 the first loop is empty and it reads 99..0.
				If new_weight_pointer(j) <> 0 Then
					k = 0
					For i = additional_weights(j) - 1 To 0 Step -1
						tmp_string = weights_reads(j, i) / 1000
						If weight_unit = WeightUnits.Kilo Then
							weight_string(j, k) = tmp_string
						Else
							weight_string(j, k) = String.Format("{0:0.000}", WeightToViewNoFormat(tmp_string))
						End If

						If (start_scale = SCALE_1 And j < 2) Or (start_scale = 2 And j = 0) Then
							scale_string(SCALE_1, k) = k + 1
						Else
							scale_string(SCALE_2, k) = k + 1
						End If
						k = k + 1
					Next i

					'Initialize the old buffer
					For i = 99 To additional_weights(j) Step -1
						tmp_string = weights_reads(j, i) / 1000
						If weight_unit = WeightUnits.Kilo Then
							weight_string(j, k) = tmp_string
						Else
							weight_string(j, k) = String.Format("{0:0.000}", WeightToViewNoFormat(tmp_string))
						End If
						If (start_scale = SCALE_1 And j < 2) Or (start_scale = 2 And j = 0) Then
							scale_string(SCALE_1, k) = k + 1
						Else
							scale_string(SCALE_2, k) = k + 1
						End If

						k = k + 1
					Next
				End If
			Next j

			' Only row 0 gets the last-weight marker, and only in the count columns.
			pt = " (" & Language("PP_LastWeight") & ")"

			' Rows past a series' own count keep Nothing in weight_string, so they show as empty
			' cells when series differ in length.
			If [m_enumScaleMode] = ScaleMode.AFC_Scale Then

				For i = 0 To [m_intTableTotalRows] - 1
					If i > 0 Then pt = ""

					dg_table(i, 0) = scale_string(SCALE_1, i) & pt
					dg_table(i, 1) = weight_string(FEMALE_1, i)
					dg_table(i, 2) = weight_string(MALE_1, i)
					dg_table(i, 3) = scale_string(SCALE_2, i) & pt
					dg_table(i, 4) = weight_string(FEMALE_2, i)
					dg_table(i, 5) = weight_string(MALE_2, i)

				Next i
			Else

				' Outside AFC mode, weight_string rows 0 and 1 are the scale 1 and scale 2 series.
				For i = 0 To [m_intTableTotalRows] - 1
					If i > 0 Then pt = ""

					dg_table(i, 0) = scale_string(SCALE_1, i) & pt
					dg_table(i, 1) = weight_string(SCALE_1, i)

					dg_table(i, 2) = scale_string(SCALE_2, i) & pt
					dg_table(i, 3) = weight_string(SCALE_2, i)

				Next i
			End If

		Catch ex As Exception
			MessageBox.Show(ex.Message, "Last100Weights::UpdateDataGridVer1")
		End Try

	End Sub

	Private Sub UpdateDataGridVer9(ByRef dg_table As datagridTable)

		Dim i, j As Integer
		Dim k As Integer

		Try
			' AFC layout: column 0 is count and 1 is time for scale 1, with series 0 and 1 weights
			' in columns 2 and 3; column 4 is count and 5 is time for scale 2, with series 2 and 3
			' in columns 6 and 7. Both series of a scale write the same time column, so where the
			' second series has rows its times are the ones left.
			If [m_enumScaleMode] = ScaleMode.AFC_Scale Then
				For j = 0 To 1
					If _WeightPointer(j) > 512 Then
						' Mod binds tighter than subtraction, so this is 512 minus the remainder:
						' a raw 600 gives 424 older slots and a wrapped pointer of 88.
						new_weight_pointer(j) = 512 - _WeightPointer(j) Mod 512

					End If
					If _WeightPointer(j) > 512 Then
						_WeightPointer(j) = ((_WeightPointer(j) - 1) Mod 512) + 1
					End If
					k = _WeightPointer(j) - 1
					' k walks down from the newest slot while i counts rows up, so row 0 is the
					' newest reading; the count cell of row 0 is relabelled on every pass.
					For i = 0 To k
						dg_table(i, 0) = i + 1
						dg_table(0, 0) = "1 (" + Language("PP_LastWeight") + ")"
						If weight_unit = WeightUnits.Kilo Then
							dg_table(i, j + 2) = scale_buffer(j, k).weights / 1000
						Else
							dg_table(i, j + 2) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(j, k).weights / 1000))
						End If
						dg_table(i, 1) = Utilities.FromNumToTime(scale_buffer(j, k).time)

						k = k - 1
					Next i

					' After a wrap, rows from the wrapped pointer to 511 take the older slots from
					' 511 down; for 88 that is rows 88..511 from slots 511..88.
					i = 511
					If new_weight_pointer(j) <> 0 Then
						For k = _WeightPointer(j) To 511
							dg_table(k, 0) = k + 1
							If weight_unit = WeightUnits.Kilo Then
								dg_table(k, j + 2) = scale_buffer(j, i).weights / 1000
							Else
								dg_table(k, j + 2) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(j, i).weights / 1000))
							End If
							dg_table(k, 1) = Utilities.FromNumToTime(scale_buffer(j, i).time)

							i = i - 1
						Next k
					End If
				Next j

				' Same steps for scale 2, shifted to columns 4 to 7; its row 0 label is written as
				' "(1) " before the text.
				For j = 2 To 3
					If _WeightPointer(j) > 512 Then
						new_weight_pointer(j) = 512 - _WeightPointer(j) Mod 512

					End If
					If _WeightPointer(j) > 512 Then
						_WeightPointer(j) = ((_WeightPointer(j) - 1) Mod 512) + 1
					End If
					k = _WeightPointer(j) - 1
					For i = 0 To k
						dg_table(i, 4) = i + 1
						dg_table(0, 4) = "(1) " + Language("PP_LastWeight")
						If weight_unit = WeightUnits.Kilo Then
							dg_table(i, j + 4) = scale_buffer(j, k).weights / 1000
						Else
							dg_table(i, j + 4) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(j, k).weights / 1000))
						End If
						dg_table(i, 5) = Utilities.FromNumToTime(scale_buffer(j, k).time)

						k = k - 1
					Next i

					i = 511
					If new_weight_pointer(j) <> 0 Then
						For k = _WeightPointer(j) To 511
							dg_table(k, 4) = k + 1
							If weight_unit = WeightUnits.Kilo Then
								dg_table(k, j + 4) = scale_buffer(j, i).weights / 1000
							Else
								dg_table(k, j + 4) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(j, i).weights / 1000))
							End If
							dg_table(k, 5) = Utilities.FromNumToTime(scale_buffer(j, i).time)

							i = i - 1
						Next k
					End If
				Next j

			Else
				' Outside AFC mode only series 0 and 1 are shown: series 0 in columns 0 to 2 as
				' count, time and weight, and series 1 in columns 3 to 5, each filled newest first
				' and wrapped as in the AFC branch.
				If _WeightPointer(0) > 512 Then
					new_weight_pointer(0) = 512 - _WeightPointer(0) Mod 512

				End If
				If _WeightPointer(0) > 512 Then
					_WeightPointer(0) = ((_WeightPointer(0) - 1) Mod 512) + 1
				End If
				' _WeightPointer(0) - 1 = last element in array
				k = _WeightPointer(0) - 1
				For i = 0 To k
					dg_table(i, 0) = i + 1
					dg_table(0, 0) = "(1) " + Language("PP_LastWeight")
					If weight_unit = WeightUnits.Kilo Then
						dg_table(i, 2) = scale_buffer(0, k).weights / 1000
					Else
						dg_table(i, 2) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(0, k).weights / 1000))
					End If

					dg_table(i, 1) = Utilities.FromNumToTime(scale_buffer(0, k).time)
					k = k - 1
				Next i

				i = 511
				If new_weight_pointer(0) <> 0 Then
					For k = _WeightPointer(0) To 511
						dg_table(k, 0) = k + 1
						If weight_unit = WeightUnits.Kilo Then
							dg_table(k, 2) = scale_buffer(0, i).weights / 1000
						Else
							dg_table(k, 2) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(0, i).weights / 1000))
						End If

						dg_table(k, 1) = Utilities.FromNumToTime(scale_buffer(0, i).time)
						i = i - 1
					Next k
				End If


				If _WeightPointer(1) > 512 Then
					new_weight_pointer(1) = 512 - _WeightPointer(1) Mod 512

				End If
				If _WeightPointer(1) > 512 Then
					_WeightPointer(1) = ((_WeightPointer(1) - 1) Mod 512) + 1
				End If

				' _WeightPointer(1) - 1 = last element in array
				k = _WeightPointer(1) - 1
				For i = 0 To k
					dg_table(i, 3) = i + 1
					dg_table(0, 3) = "(1) " + Language("PP_LastWeight")
					If weight_unit = WeightUnits.Kilo Then
						dg_table(i, 5) = scale_buffer(1, k).weights / 1000
					Else
						dg_table(i, 5) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(1, k).weights / 1000))
					End If

					dg_table(i, 4) = Utilities.FromNumToTime(scale_buffer(1, k).time)
					k = k - 1
				Next i

				i = 511
				If new_weight_pointer(1) <> 0 Then
					For k = _WeightPointer(1) To 511
						dg_table(k, 3) = k + 1
						If weight_unit = WeightUnits.Kilo Then
							dg_table(k, 5) = scale_buffer(1, i).weights / 1000
						Else
							dg_table(k, 5) = String.Format("{0:0.000}", WeightToViewNoFormat(scale_buffer(1, i).weights / 1000))
						End If

						dg_table(k, 4) = Utilities.FromNumToTime(scale_buffer(1, i).time)
						i = i - 1
					Next k
				End If

			End If
		Catch ex As Exception
			MessageBox.Show(ex.Message, "Last100Weights::UpdateDataGridVer9")
		End Try

	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		'Editing this table is forbidden
	End Sub

	''' <summary>
	''' No checks are made; PrepareGridForDisplay sets the grid read-only.
	''' </summary>
	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_Table As datagridTable)
	End Sub

	Public Overrides Sub UpdateVariables(ByRef param As Byte)
		' Returns the current scale mode as a Byte through param; after CopyData in
		' quality-control mode this is the mode taken from GlobalSetting.
		param = CType(m_enumScaleMode, Byte)
	End Sub

End Class
