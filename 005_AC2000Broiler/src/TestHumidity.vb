' Moves three or four signed 16-bit readings, depending on table version, and shows them read-only
' in a grid of two columns and three rows. Column 0 holds the row number and column 1 the scaled
' value. CopyData fills the structure that matches Table_Version, and
' ConvertDataFromStructureToDataTable scales it by controller type into the data table. LoadChart
' then plots a snapshot of that table.
Imports System.Windows.Forms
Imports DalnoMex
Imports SolnoLio.cAC2000Table

Public Class TestHumidity
	Inherits SolnoLio.cAC2000Table

	''' <summary>
	''' Version 1 buffer: ReDim Humid(2) gives three elements, indices 0 to 2.
	''' </summary>
	Public m_structHumid As test_Humid_Struct
	''' <summary>
	''' Buffer for version 2 and later, with four elements; element 3 is only tested for -1 and
	''' never shown.
	''' </summary>
	Public m_structHumid_Co2 As test_Humid_CO2_Struct

	Public Structure test_Humid_Struct
		Dim Humid() As Short
		Sub init()
			ReDim Humid(2)
		End Sub
	End Structure

	Public Structure test_Humid_CO2_Struct
		Dim Humid_Co2() As Short
		Sub init()
			ReDim Humid_Co2(3)
		End Sub
	End Structure

	Public Sub New()
		' Unlike the other tables, the command ID here is set from a literal rather than from
		' Tablesi.
		Me.m_intTableCommandID = 64
		Me.m_structHumid.init()
		Me.m_structHumid_Co2.init()
		Me.m_boolRefreshTable = True
	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		Select Case Me.Table_Version
			Case 1
				CopyDataVer1(data_direction) 'only 3 values
			Case Else
				CopyDataVer2(data_direction) '4 values
		End Select
	End Sub

	Private Sub CopyDataVer1(ByVal data_direction As DataDirection)
		' Elements are converted in index order from byte 1 of conv_buf, all sharing one byte_pt.
		Dim byte_pt As Integer = 1
		For i As Integer = 0 To Me.m_structHumid.Humid.Length - 1
			Utilities.ElementConverter(conv_buf, Me.m_structHumid.Humid(i), data_direction, byte_pt, IsBigEndian)
		Next
	End Sub
	Private Sub CopyDataVer2(ByVal data_direction As DataDirection)
		Dim byte_pt As Integer = 1
		For i As Integer = 0 To Me.m_structHumid_Co2.Humid_Co2.Length - 1
			Utilities.ElementConverter(conv_buf, Me.m_structHumid_Co2.Humid_Co2(i), data_direction, byte_pt, IsBigEndian)
		Next
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Select Case Me.Table_Version
			Case 1
				Return DisplayDataGridVer1(dg_display)
			Case Else
				Return DisplayDataGridVer2(dg_display)
		End Select
	End Function
	Private Function DisplayDataGridVer1(ByRef dg_display As datagridDisplay) As Boolean
		Dim col_index As Integer

		For col_index = 0 To Me.m_intTableTotalColumns - 1
			dg_display.TheDataGrid.Columns(col_index).HeaderText = Me.Language("Ac2_HumidTest_Col" & col_index).ToString
			dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
		Next

		dg_display.TheDataGrid.ReadOnly = True

		dg_display.ColumnFormat(0) = "{0.0}"
		dg_display.ColumnFormat(1) = "{0.0}"

		For i As Integer = 0 To Me.m_intTableTotalRows - 1
			dg_display.Item(i, 0) = (i + 1).ToString
		Next

		Return True
	End Function
	Private Function DisplayDataGridVer2(ByRef dg_display As datagridDisplay) As Boolean
		Dim col_index As Integer

		For col_index = 0 To Me.m_intTableTotalColumns - 1
			dg_display.TheDataGrid.Columns(col_index).HeaderText = Me.Language("Ac2_HumidTest_Col" & col_index).ToString
			dg_display.ColumnAlignment(col_index) = DataGridViewContentAlignment.MiddleCenter
		Next
		' Unlike version 1, the row-number column is left-aligned.
		dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
		dg_display.TheDataGrid.ReadOnly = True

		dg_display.ColumnFormat(0) = "{0.0}"
		dg_display.ColumnFormat(1) = "{0.0}"

		For i As Integer = 0 To Me.m_intTableTotalRows - 1
			dg_display.Item(i, 0) = (i + 1).ToString
		Next

		Return True
	End Function

	Public Overrides Sub SetRowsAndColsNum()
		' With only three rows, the fourth version-2 element never gets a row.
		MyBase.m_intTableTotalColumns = 2
		MyBase.m_intTableTotalRows = 3
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Select Case Me.Table_Version
			Case 1
				Me.UpdateDataGridVer1(dg_table)
			Case Else
				Me.UpdateDataGridVer2(dg_table)
		End Select
	End Sub
	Private Sub UpdateDataGridVer1(ByRef dg_table As datagridTable)
		For row As Integer = 0 To Me.m_intTableTotalRows - 1
			' Scaling depends on the controller. Type 8 divides by 10.24, so 512 gives 50.0. Type
			' 31, AC type 2 or a major version of 8 and up use A_D_Hum, so 400 gives 65.2. All
			' others divide by 2.55, so 204 gives 80.0.
			If Me.ControllerType = 8 Then
				dg_table.Item(row, 1) = Format(Me.m_structHumid.Humid(row) / 10.24, "0.0")
			Else
				' VB Or evaluates all three conditions, and any one that is true selects A_D_Hum.
				If Me.ControllerType = 31 Or Me.ACType = 2 Or Me.ControllerVersionMajor >= 8 Then
					dg_table.Item(row, 1) = Format(Me.A_D_Hum(Me.m_structHumid.Humid(row)), "0.0")
				Else
					dg_table.Item(row, 1) = Format(Me.m_structHumid.Humid(row) / 2.55, "0.0")
				End If
			End If
		Next
		MyBase.UpdateHelpArray(dg_table)
	End Sub

	Private Sub UpdateDataGridVer2(ByRef dg_table As datagridTable)

		'check if controller is single humidity and not dual!
		If Me.m_structHumid_Co2.Humid_Co2(3) = -1 Then
			For row As Integer = 0 To Me.m_intTableTotalRows - 1
				If Me.ControllerType = 8 Then
					dg_table.Item(row, 1) = Format(Me.m_structHumid_Co2.Humid_Co2(row) / 10.24, "0.0")
				Else
					If Me.ControllerType = 31 Or Me.ACType = 2 Or Me.ControllerVersionMajor >= 8 Then
						dg_table.Item(row, 1) = Format(Me.A_D_Hum(Me.m_structHumid_Co2.Humid_Co2(row)), "0.0")
					Else
						dg_table.Item(row, 1) = Format(Me.m_structHumid_Co2.Humid_Co2(row) / 2.55, "0.0")
					End If
				End If
			Next
		Else
			' When element 3 holds a value, row 2 is shown unscaled as a whole number, so a raw
			' 850 shows as 850, while rows 0 and 1 keep the usual scaling.
			For row As Integer = 0 To Me.m_intTableTotalRows - 1

				If row = 2 Then
					dg_table.Item(row, 1) = Format(Me.m_structHumid_Co2.Humid_Co2(2), "0")
				Else
					If Me.ControllerType = 8 Then
						dg_table.Item(row, 1) = Format(Me.m_structHumid_Co2.Humid_Co2(row) / 10.24, "0.0")
					Else
						If Me.ControllerType = 31 Or Me.ACType = 2 Or Me.ControllerVersionMajor >= 8 Then
							dg_table.Item(row, 1) = Format(Me.A_D_Hum(Me.m_structHumid_Co2.Humid_Co2(row)), "0.0")
						Else
							dg_table.Item(row, 1) = Format(Me.m_structHumid_Co2.Humid_Co2(row) / 2.55, "0.0")
						End If
					End If
				End If
			Next
		End If
    End Sub

    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, _
                ByRef dg_table As DalnoMex.datagridTable)

    End Sub

    'reduced format in order to show a smaller number.
    Private Function A_D_Hum(ByVal atd As Single) As Single
        ' 400 becomes 65.2.
        Return atd * 0.163
    End Function

	Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
		Dim dtChar As New DataTable

		' The chart gets a copy of the table, so later changes to dg_table do not reach it.
		dtChar = dg_table.GetDataTable.Copy
		Me.m_objChart = New ZalviNo.Chart(dtChar, form_title, file_path, Me.TableCaption, 39)
		Me.m_objChart.Language = Me.LangCollection
		Me.m_objChart.AllowUpdateChart = False
		Me.m_objChart.ShowUpToMax = True
		Me.m_objChart.InitializeChart()
		Me.m_objChart.ShowChart()

		Return True
	End Function
End Class
