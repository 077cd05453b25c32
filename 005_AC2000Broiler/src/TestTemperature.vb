' Moves six signed 16-bit raw sensor readings for table version 1 and shows them read-only in a
' grid of three columns and six rows. The columns hold the row number, the converted value, and
' the value with the matching calibration offset from the related CalibrationTemperature object.
' Raw values outside each controller's accepted range show localized Disabled and n/a text
' instead. UpdateStruct writes column 1 back into the raw array, and Option Strict Off lets the
' late-bound related-object lookups and Object-to-typed assignments compile.
Option Strict Off

Imports System.Windows.Forms
Imports SolnoLio.cAC2000Table
Imports DalnoMex

Public Class TestTemperature
	Inherits SolnoLio.cAC2000Table

	Public Temp_Struct As test_Temp_Struct
	''' <summary>
	''' Must be supplied through InitializeTable, because every row that is not disabled reads
	''' Calib(row + 1) from it.
	''' </summary>
	Private m_objCalibrationTemperature As CalibrationTemperature
	Private m_objConfiguration As Configuration

	Public Structure test_Temp_Struct
		Dim Temp() As Short
		Sub init()
			' Six elements, indices 0 to 5, one for each grid row.
			ReDim Temp(5)
		End Sub
	End Structure

	Public Sub New()
		Me.m_intTableCommandID = Tablesi.TestTemperature
		Me.Temp_Struct.init()
		Me.m_boolRefreshTable = True
	End Sub
	Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
		' Related objects are matched by runtime type name; a field with no match stays Nothing.
		For index As Integer = 0 To _RelatedObjects.count - 1
			Select Case _RelatedObjects.item(index).GetType.Name
				Case "CalibrationTemperature"
					Me.m_objCalibrationTemperature = _RelatedObjects.item(index)
				Case "Configuration"
					Me.m_objConfiguration = _RelatedObjects.item(index)
			End Select
		Next
	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		' Only version 1 is handled; other versions leave the buffer untouched.
		Select Case Me.Table_Version
			Case 1
				CopyDataVer1(data_direction)
		End Select
	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
		Dim byte_pt As Integer = 1
		For i As Integer = 0 To Me.Temp_Struct.Temp.Length - 1
			Utilities.ElementConverter(conv_buf, Me.Temp_Struct.Temp(i), data_direction, byte_pt, IsBigEndian)
		Next
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		' Any other version falls through and returns False without touching the grid.
		Select Case Me.Table_Version
			Case 1
				Return DisplayDataGridVer1(dg_display)
		End Select
	End Function
	Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
		Dim col_index As Integer

		For col_index = 0 To Me.m_intTableTotalColumns - 1
			dg_display.TheDataGrid.Columns(col_index).HeaderText = CStr(Me.Language("Ac2_TempTest_Col" & col_index))
			dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
		Next

		dg_display.TheDataGrid.ReadOnly = True

		' All three columns show one decimal place.
		dg_display.ColumnFormat(0) = CStr("{0:0.0}")
		dg_display.ColumnFormat(1) = CStr("{0:0.0}")
		dg_display.ColumnFormat(2) = CStr("{0:0.0}")

		For i As Integer = 0 To Me.m_intTableTotalRows - 1
			dg_display.Item(i, 0) = (i + 1).ToString
		Next

		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		MyBase.m_intTableTotalColumns = 3
		MyBase.m_intTableTotalRows = 6
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Select Case Me.Table_Version
			Case 1
				Me.UpdateDataGridVer1(dg_table)
		End Select
	End Sub
	Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
		For row As Integer = 0 To Me.m_intTableTotalRows - 1

			' Type 8 accepts raw values from 25 to 1020 inclusive; other controllers accept 10 to
			' 1020.
			If Me.ControllerType = 8 Then
				If Temp_Struct.Temp(row) < 25 Then
					dg_table.Item(row, 1) = Me.Language.Item("Ac2_COMMON_Disabled")
					dg_table.Item(row, 2) = Me.Language.Item("Ac2_COMMON_na")
				ElseIf Temp_Struct.Temp(row) > 1020 Then
					dg_table.Item(row, 1) = Me.Language.Item("Ac2_COMMON_Disabled")
					dg_table.Item(row, 2) = Me.Language.Item("Ac2_COMMON_na")
				Else
					dg_table.Item(row, 1) = Me.TempToView(Me.A_D_Temp_AC2000HP(Temp_Struct.Temp(row)))
					' Calibration is added after conversion here; row 0 uses Calib(1), so entry 0
					' is never read.
					dg_table.Item(row, 2) = Me.TempToView(Me.A_D_Temp_AC2000HP(Temp_Struct.Temp(row)) + Me.m_objCalibrationTemperature.Calib_Struct.Calib(row + 1))
				End If
			Else
				If Temp_Struct.Temp(row) > 1020 Or Temp_Struct.Temp(row) < 10 Then
					dg_table.Item(row, 1) = Me.Language.Item("Ac2_COMMON_Disabled")
					dg_table.Item(row, 2) = Me.Language.Item("Ac2_COMMON_na")
				Else
					' Major version 7 with controller type 2 converts with a 5.1 factor, and
					' SensorTemperatureLimit picks which conversion is used.
					If Me.ControllerVersionMajor = 7 And Me.ControllerType = 2 Then
                        If Me.SensorTemperatureLimit = 0 Then
                            dg_table.Item(row, 1) = Me.TempToView(Me.A_D_Convert(Temp_Struct.Temp(row), 5.1))
                            ' In this branch the calibration is added to the raw value before
                            ' conversion.
                            dg_table.Item(row, 2) = Me.TempToView(Me.A_D_Convert(Temp_Struct.Temp(row) + Me.m_objCalibrationTemperature.Calib_Struct.Calib(row + 1), 5.1))
                        Else
                            ' This branch formats to one decimal directly instead of going through
                            ' TempToView, and adds the calibration after conversion.
                            dg_table.Item(row, 1) = Format(Me.A_D_Convert_Thai(Temp_Struct.Temp(row), 5.1), "0.0")
                            dg_table.Item(row, 2) = Format(Me.A_D_Convert_Thai(Temp_Struct.Temp(row), 5.1) + Me.m_objCalibrationTemperature.Calib_Struct.Calib(row + 1), "0.0")
                        End If
                    Else
                        ' A raw 1020 passes the range check above but fails here, so other
                        ' controllers show exactly 1020 as disabled, while type 8 converts it.
                        If Temp_Struct.Temp(row) < 1020 Then
                            dg_table.Item(row, 1) = Me.TempToView(Me.A_D_Temp(Temp_Struct.Temp(row)))
                            dg_table.Item(row, 2) = Me.TempToView(Me.A_D_Temp(Temp_Struct.Temp(row)) + Me.m_objCalibrationTemperature.Calib_Struct.Calib(row + 1))
                        Else
                            dg_table.Item(row, 1) = Me.Language.Item("Ac2_COMMON_Disabled")
                            dg_table.Item(row, 2) = Me.Language.Item("Ac2_COMMON_na")
                        End If
                    End If
                End If
            End If
		Next
		MyBase.UpdateHelpArray(dg_table)
	End Sub

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)
		Select Case Me.Table_Version
			Case 1
				Me.UpdateStructVer1(dg_table, dg_display)
		End Select
	End Sub
	Private Sub UpdateStructVer1(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
		For row As Integer = 0 To Me.m_intTableTotalRows - 1
			' Column 1 text goes through Single and then Short, rounding to nearest with ties to
			' even: 23.6 is stored as 24 and 22.5 as 22.
			Temp_Struct.Temp(row) = CShort(CSng(dg_table(row, 1)))
		Next
	End Sub

	Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
		Dim dtChar As New DataTable

		' The chart gets a copy of the table, so later grid updates do not change it.
		dtChar = dg_table.GetDataTable.Copy
		Me.m_objChart = New ZalviNo.Chart(dtChar, form_title, file_path, Me.TableCaption, 38)
		Me.m_objChart.Language = Me.LangCollection
		Me.m_objChart.AllowUpdateChart = False
		Me.m_objChart.ShowUpToMax = True
		Me.m_objChart.InitializeChart()
		Me.m_objChart.ShowChart()

		Return True
	End Function
End Class
