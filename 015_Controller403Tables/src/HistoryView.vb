' Decodes blocks of controller history records into a DataTable whose columns follow the user's
' selected history items, and shows that table in a grid and a chart. InitializeTable must run
' first, because it picks up the HistoryViewItemsDefinition that nearly every other method reads.
' LoadRelatedTableData then builds the column list and the record size. CopyData decodes each
' record in the block into a queue, and AddReceivedRecordToDB takes one queued record and appends
' it as a row. Both depend on the items being in the same order as the selected names.
Imports System.Windows.Forms
Imports SolnoLio
Imports DalnoMex

Public Class HistoryView
	Inherits cHistoryTable

	Private m_objHistoryViewItemsDefinition As HistoryViewItemsDefinition

	Private Structure HistoryViewRecordData
		Public RecordIndex As UInt32
		Public ListItemsData As List(Of HistoryViewItemsDefinition_Struct)

		Public Sub New(dummy As Integer)
			ListItemsData = New List(Of HistoryViewItemsDefinition_Struct)
		End Sub

		Public Sub SetItemsList(ListOfItems As List(Of HistoryViewItemsDefinition_Struct))
			ListItemsData = ListOfItems
		End Sub

	End Structure

	Public Delegate Function IndexPredicate(index As Integer) As Boolean

	Public Sub New()

		_ShowColumnsHeader = True
		m_objHistoryRecord = 2
		select_last_row = True

		m_intTableCommandID = 151
		m_strTableName = "History View"
	End Sub


	''' <summary>
	''' Saving this table also saves the related "History Setup" table named below.
	''' </summary>
	Public Overrides ReadOnly Property SaveRelatedTableToDB As Boolean
		Get
			Return True
		End Get
	End Property

	Public Overrides ReadOnly Property RelatedTableDBTableNames As List(Of String)
		Get
			Return New List(Of String) From {"History Setup"}
		End Get
	End Property

	Public Overrides Sub InitializeTable(TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
		MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)

		' Only an object whose runtime type name is exactly HistoryViewItemsDefinition is kept,
		' and if several match the last one wins. If none match, the field stays Nothing and
		' SetLanguageColumns exits early.
		For i = 0 To _RelatedObjects.Count - 1
			Select Case _RelatedObjects(i).GetType.Name

				Case "HistoryViewItemsDefinition"
					m_objHistoryViewItemsDefinition = DirectCast(_RelatedObjects(i), HistoryViewItemsDefinition)
			End Select
		Next
	End Sub

	Public Overrides Sub CopyData(data_direction As DalnoMex.DataDirection)
		m_objHistoryViewItemsDefinition.TempConvertor = AddressOf TempToView
		m_objHistoryViewItemsDefinition.FeedConvertor = AddressOf WeightToView
		m_objHistoryViewItemsDefinition.TimeConvertor = AddressOf FromDosTimeFormatToTime

		' Static, so the value persists across calls. It keeps the last nonzero record index and
		' is only used in the error message below.
		Static last_valid_index As ULong = 0
		Dim index As Integer = 0
		Dim item_data As UInt16
		Dim item As HistoryViewItemsDefinition_Struct

		For i = 0 To m_intNofRecordsInBlock - 1

			Try
				m_objHistoryRecord = New HistoryViewRecordData(0)
				ElementConverterA(conv_buf, m_objHistoryRecord.RecordIndex, data_direction, index)
				If last_valid_index <> m_objHistoryRecord.RecordIndex And m_objHistoryRecord.RecordIndex <> 0 Then
					last_valid_index = m_objHistoryRecord.RecordIndex
				End If

				' A zero index aborts the rest of the block: the Catch below wraps the error in a
				' new exception and rethrows it.
				If m_objHistoryRecord.RecordIndex = 0 Then
					Throw New Exception("HistoryView -CopyData - record index=0,Last Valid Index=" & last_valid_index.ToString)
				End If

				' Each selected item takes one UInt16 after the UInt32 index, read in selection
				' order, with index as the running offset into conv_buf. AddReceivedRecordToDB
				' relies on this order.
				For j = 0 To m_objHistoryViewItemsDefinition.SelectedItemsDefinitionList.Count - 1
					ElementConverterA(conv_buf, item_data, data_direction, index)
					item = m_objHistoryViewItemsDefinition(j)
					item.Value = UnSign_to_Unsign_Int(item_data)
					m_objHistoryRecord.ListItemsData.Add(item)
				Next

				m_intCurrentPCIndex = m_objHistoryRecord.RecordIndex
				WriteLoggerFile("HistoryView", "CopyDate", m_intControllerID, 0,
								"m_intCurrentPCIndex = " & m_intCurrentPCIndex.ToString)


				m_objRecordsQueue.Enqueue(m_objHistoryRecord)
				DisposeObject(m_objHistoryRecord)

			Catch ex As Exception
				DisposeObject(m_objHistoryRecord)
				Throw New Exception(ex.ToString)

			End Try

		Next

	End Sub

	Public Overrides Sub SetRowsAndColsNum()
		' Minus 1 leaves out the RecordIndex column, which ConvertDataFromStructureToDataTable
		' removes before display.
		m_intTableTotalRows = m_dtObjTableDB.Rows.Count
		m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1
	End Sub

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		For i = 0 To m_strListLanguageColumnsNames.Count - 1
			dg_display.ColumnAlignment(i) = DataGridViewContentAlignment.MiddleCenter
			dg_display.TheDataGrid.Columns(i).HeaderText = m_strListLanguageColumnsNames(i)
		Next

		' The first two columns stay in view while scrolling sideways, and the wider divider after
		' column 1 marks where the frozen columns end.
		dg_display.TheDataGrid.Columns(0).Frozen = True
		dg_display.TheDataGrid.Columns(1).Frozen = True
		dg_display.TheDataGrid.Columns(1).DividerWidth = 3
		dg_display.TheDataGrid.ReadOnly = True

		Return True

	End Function


	Protected Overrides Sub SetLanguageColumns()

		m_strListLanguageColumnsNames.Clear()
		m_strKeyListLanguageColumnsNames.Clear()

		If m_objHistoryViewItemsDefinition Is Nothing Then
			Exit Sub
		End If

		' The DB column list starts with RecordIndex, so stopping at Count - 2 gives one name per
		' selected item. For example, with 1 + 5 names, i runs from 0 to 4.
		For i = 0 To m_strListDBTableColumnsNames.Count - 2
			' we should display just the items selected by the user - not all "possible" items 
			m_strListLanguageColumnsNames.Add(m_objHistoryViewItemsDefinition.SelectedItemsNamseList(True)(i))
		Next

		m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)

	End Sub


	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		' Working on a copy keeps RecordIndex in the stored table while hiding it from the grid.
		Dim dt = m_dtObjTableDB.Copy()
		dt.Columns.Remove("RecordIndex")
		dg_table.Copy(dt.Copy)

	End Sub

	Protected Overrides Sub AddReceivedRecordToDB()

		Try
			WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", m_intControllerID, 0,
								"m_objRecordsQueue.Count = " & m_objRecordsQueue.Count.ToString)

			m_objQueueRecord = m_objRecordsQueue.Dequeue
			WriteLoggerFile("HistoryView", "AddReceivedRecordToDB", m_intControllerID, 0,
								"Save record number = " & m_objQueueRecord.RecordIndex.ToString)

			Dim Columns_array As String() = m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False).ToArray
			Dim col_name As String

			m_objTableRecordToAdd = m_dtObjTableDB.NewRow

			' To enable switching between metric and imperial units
			If Not m_dtObjTableDB.Columns.Contains(Columns_array(0)) Then
				For i As Int16 = 1 To m_dtObjTableDB.Columns.Count - 1
					m_dtObjTableDB.Columns(i).ColumnName = Columns_array(i - 1) ' -1 because of the command code column
				Next
			End If

			m_objTableRecordToAdd.Item("RecordIndex") = m_objQueueRecord.RecordIndex
			m_intListAddedIndexes.Add(Val(m_objTableRecordToAdd.Item("RecordIndex")))
			' Value i goes to selected column i. This matches because ListItemsData was filled in
			' the same order in CopyData.
			For i = 0 To Columns_array.Length - 1
				col_name = Columns_array(i)
				m_objTableRecordToAdd(col_name) = m_objQueueRecord.ListItemsData(i).Value
			Next

			m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
			DisposeObject(m_objQueueRecord)
			DisposeObject(m_objTableRecordToAdd)

		Catch ex As Exception
			DisposeObject(m_objTableRecordToAdd)
			DisposeObject(m_objQueueRecord)
			Throw New Exception(ex.ToString)
		End Try

	End Sub


	Public Overrides Sub LoadRelatedTableData()
		m_strListDBTableColumnsNames.Clear()
		m_strListDBTableColumnsNames.Add("RecordIndex")
		m_strListDBTableColumnsNames.AddRange(m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False))
		CreateHistoryDBTable()
		m_dtObjTableDB.TableName = m_strTableName

		' 2 since it is an Ushort
		struct_size = m_objHistoryViewItemsDefinition.SelectedItemsDefinitionList.Count * 2 + 4
		' The size is 4 bytes for the UInt32 RecordIndex plus 2 per selected item. For example, 5
		' items give 5*2+4 = 14 bytes per record.
		m_intRecordSize = struct_size
		SetLanguageColumns()
	End Sub

	Public Overrides Function VerifyRelatedTableData(HistorySetupSavedData As Object,
													 Optional ByVal HistorySetupLastColectData As DataTable = Nothing) As Boolean
		Dim cntr As Integer = 0

		' each configured item is YES in the History Setup table
		For col = 0 To HistorySetupSavedData.Columns.Count - 1
			If HistorySetupSavedData.Rows(0)(col).ToString.ToUpper = "YES" Then cntr += 1
		Next
		' True only when both the saved setup's first row and the last collected setup's first row
		' have as many "YES" cells as there are selected items. For example, with 5 items, saved 5
		' and last 4 returns False, and a missing last setup also returns False.
		If cntr = m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False).Count Then
			If HistorySetupLastColectData Is Nothing Then
				' no last history setup data
				Return False
			Else
				cntr = 0
				For col = 0 To HistorySetupLastColectData.Columns.Count - 1
					If HistorySetupLastColectData.Rows(0)(col).ToString.ToUpper = "YES" Then cntr += 1
				Next
				If cntr = m_objHistoryViewItemsDefinition.SelectedItemsNamseList(False).Count Then
					' last history setup data end with success
					Return True
				Else
					Return False
				End If

			End If

		Else
			Return False
		End If


	End Function


	Public Overrides Function LoadChart(ByRef dg_table As datagridTable,
										file_path As String,
										form_title As String) As Boolean

		Dim dt As New DataTable
		' These three series are placed on the secondary Y axis.
		Dim columns_array As String() = {"Water", "Feed", "Level"}
		Dim vertical_lines As Boolean = False

		dt = dg_table.GetDataTable.Copy()
		m_objChart = New ZalviNo.Chart(dt, form_title, file_path, Me.TableCaption, 16, 0)
		m_objChart.Language = LangCollection
		m_objChart.ColsForAxisX = 2
		m_objChart.AxisYInterval = 0

		' Chart updating is turned off before InitializeChart and ShowChart.
		m_objChart.AllowUpdateChart = False
		m_objChart.InitializeChart()


		m_objChart.SetYAxisType(Dundas.Charting.WinControl.AxisType.Secondary, columns_array)

		m_objChart.ShowChart()

		Return True

	End Function

End Class
