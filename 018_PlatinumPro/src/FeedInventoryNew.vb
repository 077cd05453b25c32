' Shows and edits an array of 100 feed inventory records, each a DOS-format date with one feed
' amount per silo, plus a lower grid of feed set points and active bins. InitializeTable must run
' first: it fixes the silo counts, sizes every record and Total_Feed, and builds the grid columns
' and lower-grid rows. CopyData moves the records, Total_Feed and the active bin through conv_buf
' in one fixed order, then relabels the lower grid. ConvertDataFromStructureToDataTable and
' UpdateStruct map display row r to record r + 1, so record 0 travels in the buffer but is never
' shown. ValueValidation checks edits against help_array and stamps the flock date on undated
' rows.
Imports System.Windows.Forms
Imports DalnoMex

Public Class FeedInventoryNew
	Inherits cPlatinumProTable

	''' <summary>
	''' One record. New receives the last index, not a count, so New(n) gives n + 1 values; callers
	''' pass the silo count minus one.
	''' </summary>
	Private Structure FeedInventory_Struct

		Dim D_Date As Short 'Fecha del suceso

		Dim Feed_Silo As Single() 'Existencia de alimento

		Public Sub New(NumOFSilos As Integer)
			Feed_Silo = New Single(NumOFSilos) {}
		End Sub

	End Structure

	Private ARRAY_SIZE As Integer = 100

	Private m_objArrayFeedInv(ARRAY_SIZE - 1) As FeedInventory_Struct

	Protected curr_date As DateTime = DateTime.Today

	Private _WeekOfFlock As WeekOfFlock

	''' <summary>
	''' Filled by CopyData. In UpdateActiveFeedBin, 0 marks every silo column, and any other value
	''' is mapped to a column through DeviceNumber.
	''' </summary>
	Private m_intActiveFeedBin As Integer

	Private m_enumActiveFeedBin As ActiveFeedBin

	Public Sub New()

		m_intTableCommandID = 97

		_ShowColumnsHeader = True

		m_intTableTotalRows = 98

		m_boolShowDownGrid = True

		enable_send_to = True

		m_objDtForDownGrid = New System.Data.DataTable

		m_enumActiveFeedBin = ActiveFeedBin.Both

		m_boolReadTableSizeFromController = True

	End Sub

	''' <summary>
	''' Index 0 is Both (or All), and index k is bin k; silo grid column k + 1 takes index k as its
	''' header.
	''' </summary>
	Private m_strListActiveFeeder As New List(Of String)

	Public Overrides ReadOnly Property DownGridProperties As GridProperties
		Get
			Dim output As New GridProperties
			output.TotalColumns = m_objDtForDownGrid.Columns.Count

			' With FeedScaleFlag set and no silo output connected, the reported row count leaves
			' out the active-bin row, so only the set-point row shows.
			If FeedScaleFlag = False Then
				output.TotalRows = m_objDtForDownGrid.Rows.Count
			Else
				If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Output) Then
					output.TotalRows = m_objDtForDownGrid.Rows.Count - 1
				Else
					output.TotalRows = m_objDtForDownGrid.Rows.Count
				End If
			End If
			output.IsReadOnly = True
			output.ColumnsAlignment = New List(Of DataGridViewContentAlignment)
			output.ColumnsAlignment.Add(System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter)
			output.Data = m_objDtForDownGrid
			Return output
		End Get
	End Property

	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' For example, version 22 on type 1103 without AdvanceFeed stores 8 silos but displays 2.
		If m_intMemoryVersion >= 22 Then
			Me.m_intNumberOfSilos = 8
			If m_objProgramSetup.AdvanceFeed Then
				NumSiloForDisplay = 8
			Else
				Select Case m_enumPlatinumType
					Case 1103, 1110
						NumSiloForDisplay = 2
					Case Else
						NumSiloForDisplay = 4
				End Select
			End If
		Else
			Me.m_intNumberOfSilos = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", TypeOfIO.Output)
			Select Case m_enumPlatinumType
				Case 1103, 1110
					NumSiloForDisplay = 2
				Case Else
					NumSiloForDisplay = 4
			End Select
		End If

		' CopyData converts every Total_Feed element, so this size sets how many values follow the
		' records in the buffer.
		Select Case m_enumPlatinumType
			Case 1103, 1110
				ReDim Total_Feed(NumSiloForDisplay - 1)
			Case Else
				ReDim Total_Feed(m_intNumberOfSilos - 1)
		End Select

		Dim i As Integer

		' Objects are matched by runtime type name; if one is absent, its field stays Nothing.
		For i = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects(i).GetType().Name
				Case "WeekOfFlock"
					_WeekOfFlock = _RelatedObjects(i)
				Case "Sys_NewFeedInventory"
					_structFeedInventorySetPoint = _RelatedObjects(i)
			End Select
		Next

		' For example, type 1103 passes NumSiloForDisplay - 1 = 1, so each record holds 2 silo
		' values.
		Select Case m_enumPlatinumType
			Case 1103, 1110
				For i = 0 To ARRAY_SIZE - 1
					m_objArrayFeedInv(i) = New FeedInventory_Struct(NumSiloForDisplay - 1)
				Next
			Case Else
				For i = 0 To ARRAY_SIZE - 1
					m_objArrayFeedInv(i) = New FeedInventory_Struct(m_intNumberOfSilos - 1)
				Next
		End Select


		m_strListActiveFeeder.AddRange(New String() {Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})

		' With more than 2 silos, the first label becomes All and bins 3 up to NumSiloForDisplay
		' are added.
		If m_intNumberOfSilos > 2 Then
			m_strListActiveFeeder(0) = Language("PP_ALL")
			For i = 2 To NumSiloForDisplay - 1
				m_strListActiveFeeder.Add(Language("PP_ActiveFeedBin") & i + 1)
			Next
		End If
		' The columns are the row number, the date, and one column per displayed silo.
		m_intTableTotalColumns = NumSiloForDisplay + 2

		' Measured after the loop above, so the size includes the sized Feed_Silo array.
		m_intRecordSize = Utilities.sizeof(m_objArrayFeedInv(1))


		For i = 0 To m_intTableTotalColumns - 1
			m_objDtForDownGrid.Columns.Add()
		Next
		' Row 0 holds set points. Row 1, the active-bin row, exists only when no silo output is
		' connected; UpdateActiveFeedBin and DownGridProperties test the same condition.
		m_objDtForDownGrid.Rows.Add()
		If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Output) Then
			m_objDtForDownGrid.Rows.Add()
		End If

	End Sub

	''' <summary>
	''' Asks the upper level to update its text box after a value in column 1 is validated.
	''' </summary>
	Public Overrides Sub RegisterForGridEvents(ByRef TableGridEventListObject As System.Collections.Generic.List(Of TableGridEventsHandlerDefinition))
		Dim tempTableGridEventsHandlerDefinition As New TableGridEventsHandlerDefinition
		tempTableGridEventsHandlerDefinition.GridEvent = DataGridViewEvents.ValueValidated
		tempTableGridEventsHandlerDefinition.EventHandler = Nothing
		tempTableGridEventsHandlerDefinition.PerformActionInUpperLevel = True
		tempTableGridEventsHandlerDefinition.ActionToPerform = ActionToPerformInUpperLevel.Update_Text_Box
		tempTableGridEventsHandlerDefinition.ActionColumns = New List(Of Integer)(New Integer() {1})

		TableGridEventListObject.Add(tempTableGridEventsHandlerDefinition)
	End Sub

	Public Overrides Sub CopyData(ByVal data_direction As DataDirection)
		' s is the buffer offset and advances with each element. The order sets the layout: each
		' record's date then its silo values, then Total_Feed, then the active bin. With 4 silos,
		' each record takes one Short and four Singles.
		Dim s As Integer = 1

		Try

			Dim i, j As Integer

			For i = 0 To ARRAY_SIZE - 1
				Utilities.ElementConverterA(conv_buf, m_objArrayFeedInv(i).D_Date, data_direction, s)

				For j = 0 To m_objArrayFeedInv(i).Feed_Silo.Length - 1
					Utilities.ElementConverterA(conv_buf, m_objArrayFeedInv(i).Feed_Silo(j), data_direction, s)
				Next

			Next

			For j = 0 To Total_Feed.Count - 1
				Utilities.ElementConverterA(conv_buf, Total_Feed(j), data_direction, s)
			Next

			Utilities.ElementConverterA(conv_buf, m_intActiveFeedBin, data_direction, s)

		Catch ex As Exception

		End Try
		' This still runs if the copy failed partway, so the labels are refreshed with whatever
		' active bin was read.
		UpdateActiveFeedBin()

	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

		Try

			dg_display.TheDataGrid.Columns().Item(0).HeaderText = Language("PP_NumberShortcut")
			dg_display.TheDataGrid.Columns().Item(1).HeaderText = Language("PP_Date")

			dg_display.set_ColumnSpecialPresentation(1, "", Column_Special_Presentation.column_normal)
			dg_display.set_ColumnAlignment(1, DataGridViewContentAlignment.MiddleCenter)
			dg_display.set_ColumnAlignment(0, DataGridViewContentAlignment.MiddleCenter)

			' Column 2 takes m_strListActiveFeeder(1), the bin 1 label, and so on.
			For i As Integer = 2 To NumSiloForDisplay + 1
				dg_display.TheDataGrid.Columns.Item(i).HeaderText = m_strListActiveFeeder(i - 1)
				dg_display.set_ColumnAlignment(i, DataGridViewContentAlignment.MiddleCenter)
				dg_display.set_ColumnFormat(i, "{0:0}")
			Next

			dg_display.TheDataGrid.Columns.Item(0).ReadOnly = True
			dg_display.TheDataGrid.Columns.Item(1).ReadOnly = True
			' False fills in the set points without calling the lower-grid callback.
			UpdateDownGrid(False)

			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		Dim i, index As Integer
		Dim date_time_val As New Date

		Try
			Try
				' yy is a two-digit year. On a bad date, curr_date is cleared.
				curr_date = New DateTime(2000 + _WeekOfFlock.yy, _WeekOfFlock.MM, _WeekOfFlock.dd)
			Catch ex As Exception
				curr_date = Nothing
			End Try
			' index starts at 2, so index - 1 equals i, and display row i - 1 shows record i for
			' both the date and the silos.
			index = 2
			For i = 1 To m_intTableTotalRows
				dg_table.AddData(i, i - 1, 0)
				If IsValidDateValue(date_time_val, i) Then
					date_time_val = Utilities.FromIntToDate_DosFormat(m_objArrayFeedInv(i).D_Date)
					dg_table(i - 1, 1) = String.Format(date_format, date_time_val)
				Else
					dg_table.AddData("-   -", i - 1, 1)
				End If

				For j As Integer = 2 To NumSiloForDisplay + 1
					Dim value As Object = WeightToView(m_objArrayFeedInv(index - 1).Feed_Silo(j - 2), True)
					dg_table(i - 1, j) = value
				Next

				index += 1
			Next

			UpdateHelpArray(dg_table)

		Catch ex As Exception
		End Try
	End Sub

	Public Overrides Sub SetRowsAndColsNum()
		' With 100 records, this gives 99 rows, which are records 1 to 99.
		m_intTableTotalRows = ARRAY_SIZE - 1
	End Sub

	' True if DOS Value false if not
	Private Function IsValidDateValue(ByRef DateValue As DateTime, index As Integer) As Boolean
		' A date equal to VALID_VALUE marks an empty record; it, and any value FromIntToDate
		' rejects, is shown as "-   -".
		If m_objArrayFeedInv(index).D_Date = VALID_VALUE Then Return False

		Try
			DateValue = Utilities.FromIntToDate(m_objArrayFeedInv(index).D_Date)
			Return True

		Catch ex As Exception
			Return False
		End Try

	End Function

	Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

		Dim row As Integer

		Dim date_time_val As New Date

		Try

			For row = 0 To m_intTableTotalRows - 1

				' A "-   -" date is stored back as VALID_VALUE, which keeps the row empty on the
				' next load.
				If (dg_display(row, 1) <> "-   -") Then

					date_time_val = Convert.ToDateTime(dg_display(row, 1))
					m_objArrayFeedInv(row + 1).D_Date = Utilities.Convert_Date_To_DOS(date_time_val)

				Else
					m_objArrayFeedInv(row + 1).D_Date = VALID_VALUE
				End If

				Dim value As Object
				For j As Integer = 2 To NumSiloForDisplay + 1
					value = dg_display(row, j)
					value = WeightToTransmit(value)
					' row + 2 - 1 is the same record as row + 1 above. An exception leaves the
					' remaining rows unchanged.
					m_objArrayFeedInv(row + 2 - 1).Feed_Silo(j - 2) = value
				Next

			Next

		Catch ex As Exception
		End Try

	End Sub


	''' <summary>
	''' Relabels the lower grid and marks the active silos with "V" in the active-bin row.
	''' </summary>
	Private Sub UpdateActiveFeedBin()

		m_objDtForDownGrid.Rows.Item(0)(0) = ""
		m_objDtForDownGrid.Rows.Item(0)(1) = Language("PP_Update_Feed")

		If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Output) Then
			m_objDtForDownGrid.Rows.Item(1)(0) = ""
			m_objDtForDownGrid.Rows.Item(1)(1) = Language("PP_Active")
			For n As Integer = 2 To m_objDtForDownGrid.Columns.Count() - 1
				m_objDtForDownGrid.Rows.Item(1)(n) = ""
			Next
		End If

		Dim k As Int16

		' No mark is set when a silo is selected or FeedScaleFlag is on.
		If Not m_boolSiloSelected Then
			If Not FeedScaleFlag Then
				If m_intActiveFeedBin = 0 Then
					For n As Integer = 2 To m_objDtForDownGrid.Columns.Count() - 1
						If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Output) Then
							m_objDtForDownGrid.Rows.Item(1)(n) = "V"
						End If
					Next
				Else
					If Not m_objDevicesGroupsManager.AtLeastOneDeviceInGroupIsConnected("Silo", TypeOfIO.Output) Then
						k = m_objDevicesGroupsManager.DeviceNumber(m_intActiveFeedBin)
						m_objDtForDownGrid.Rows.Item(1)(k + 1) = "V"
					End If
				End If
			End If
		End If

		' The set-point cells are reset to 0, so the next UpdateDownGrid reports a change for any
		' nonzero set point.
		For n As Integer = 2 To m_objDtForDownGrid.Columns.Count() - 1
			m_objDtForDownGrid.Rows.Item(0)(n) = 0
		Next

	End Sub

	Const VALID_VALUE As Integer = 0

	Dim NumSiloForDisplay As Byte

	Dim Total_Feed As Single()

	Public Overridable Sub UpdateDownGrid(Optional ByVal UpdateGrid As Boolean = True)
		Dim changed As Boolean = False
		Dim DownGridProp As New GridProperties

		For n As Integer = 2 To m_objDtForDownGrid.Columns.Count() - 1

			' Column n shows set point n - 1, truncated toward zero: a converted 123.7 shows as
			' 123.
			If m_objDtForDownGrid.Rows.Item(0)(n) <> Fix(WeightToViewNoFormat(_structFeedInventorySetPoint(n - 1))) Then
				m_objDtForDownGrid.Rows.Item(0)(n) = Fix(WeightToViewNoFormat(_structFeedInventorySetPoint(n - 1)))
				changed = True
			End If
		Next

		DownGridProp.Data = m_objDtForDownGrid


		' The callback runs only when a cell actually changed.
		If UpdateGrid Then

			If changed Then
				m_objUpdateLowerGridMethod(DownGridProp)
			End If

		End If

	End Sub


	Public Overrides Sub ValueValidation(row_num As Integer, col_num As Integer, ByRef dg_table As datagridTable)
		Dim min_val As Object = 0
		Dim max_val As Object = 0
		Dim NewValue As Object = dg_table(row_num, col_num)
		Try
			' Empty input, or input containing a decimal point, is reverted to the last accepted
			' value kept in help_array.
			If dg_table(row_num, col_num).ToString = "" Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
				Exit Sub
			End If

			If InStr(1, NewValue, ".") <> 0 Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
				Exit Sub
			End If

			' Dates in column 1 skip the numeric and range checks.
			If col_num = 1 Then
				Exit Sub
			End If

			If Utilities.CheckMinus(NewValue) = False Or Not IsNumeric(NewValue) Then
				dg_table(row_num, col_num) = help_array(row_num, col_num)
				Exit Sub
			End If

			Select Case col_num
				Case 0, 1 ' Cols like: ROW, DATE, 

				' Silo columns accept whole numbers from 0 to 99999.
				Case 2 To 9

					max_val = 99999
					min_val = 0

			End Select

			If Utilities.CheckMinMaxValue(NewValue, min_val, max_val) = True Then
				' An undated row accepts a value only if curr_date was built; otherwise the value
				' is reverted, because there is no date to stamp.
				If dg_table(row_num, 1) = "-   -" AndAlso curr_date = Nothing Then
					dg_table(row_num, col_num) = help_array(row_num, col_num)
					Exit Sub
				End If
				dg_table(row_num, col_num) = NewValue
				help_array(row_num, col_num) = NewValue

				If dg_table(row_num, 1) = "-   -" Then
					dg_table(row_num, 1) = String.Format(date_format, curr_date)
				End If

			Else
				Utilities.ShowMinMaxMsg(Language("PB_Message5"), min_val, max_val)
				dg_table(row_num, col_num) = help_array(row_num, col_num)
			End If

			' The early exits above return before this refresh.
			UpdateDownGrid()

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' The set points shown in lower-grid row 0, taken from the related objects in InitializeTable.
	''' </summary>
	Private _structFeedInventorySetPoint As Sys_NewFeedInventory

End Class
