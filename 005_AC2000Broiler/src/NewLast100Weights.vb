#Region " Imports "
Imports DalnoMex
Imports SolnoLio
Imports System.Data
Imports ZalviNo
#End Region ' Imports

''' <summary>
''' Each of the two scales keeps a 128-slot ring of Int16 weights plus a write index. Up to 100 of
''' the latest nonzero reads per scale are shown.
''' </summary>
Public Class NewLast100Weights
	Inherits cAC2000Table

#Region " Data decleration "

	''' <summary>
	''' Add throws on a repeated scale, so each scale can be loaded only once per instance.
	''' </summary>
	Dim m_listIntWeightsReads As New SortedList(Of SCALES, List(Of Single))
	''' <summary>
	''' Indexed by SCALES value, so SCALE_1 and SCALE_2 must be 0 and 1. An index of 0 means the
	''' scale has no data.
	''' </summary>
	Dim m_intScalesIndexes(1) As Byte
	Private Const NOF_READ As Byte = 100
	''' <summary>
	''' "And 127" wraps slot numbers, which depends on this size being 128.
	''' </summary>
	Const READ_BUFFER_SIZE As Byte = 128

	'Column indexes
	Dim m_intWeightCounterColumn(1) As Byte
	''' <summary>
	''' Scale 1 uses columns 0-1 and scale 2 uses columns 2-3. This matches the four columns set in
	''' SetRowsAndColsNum.
	''' </summary>
	Dim m_intWeightReadsColumn(1) As Byte

#End Region ' Declaration

#Region " Constructor "
	Public Sub New()
		MyBase.New()

		MyBase.m_intTableCommandID = Tablesi.Last100Weights
		'decide struct size and record size
		struct_size = 2
		' Each element is an Int16, which is 2 bytes.
		MyBase.m_intRecordSize = struct_size

		'Set graph flag
		m_boolUseGraph = True

		'Set colomn indexes
		m_intWeightCounterColumn(0) = 0
		m_intWeightReadsColumn(0) = 1
		m_intWeightCounterColumn(1) = 2
		m_intWeightReadsColumn(1) = 3
	End Sub

#End Region

#Region " Copy data to buffer from structure "

	Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
		Dim index As Int32
		Dim arrintWeightsReads(READ_BUFFER_SIZE - 1) As Int16

		index = 1
		Try
			For counter As Int32 = 0 To READ_BUFFER_SIZE - 1
				ElementConverter(conv_buf, arrintWeightsReads(counter), data_direction, index, IsBigEndian)
			Next

			ElementConverter(conv_buf, m_intScalesIndexes(0), data_direction, index, IsBigEndian)
			If m_intScalesIndexes(0) > 0 Then
				SortWeightsReads(arrintWeightsReads, SCALES.SCALE_1)
			End If

			' The buffer is reused, so scale 1 must be copied into its list before these reads
			' overwrite it.
			For counter As Int32 = 0 To READ_BUFFER_SIZE - 1
				ElementConverter(conv_buf, arrintWeightsReads(counter), data_direction, index, IsBigEndian)
			Next

			ElementConverter(conv_buf, m_intScalesIndexes(1), data_direction, index, IsBigEndian)
			If m_intScalesIndexes(1) > 0 Then
				SortWeightsReads(arrintWeightsReads, SCALES.SCALE_2)
			End If

		Catch ex As exception
			' The inner exception text is kept inside the new message.
			Throw New Exception("Last 100 weight, CopyData:" & vbCrLf & ex.ToString)
		End Try
	End Sub

	''' <summary>
	''' Get the weightsArray and the last scaleIndex
	''' and sort counter dates, remove 0 and get only a table of 100 values
	''' </summary>
	Private Sub SortWeightsReads(ByVal WeightsReads() As Int16, ByVal Scale As SCALES)
		Dim arrintWeightsRecords As New List(Of Single)
		'place pointer to latest programmed records
		Dim intIndex As Byte = m_intScalesIndexes(Scale) - 1
		Dim counter As Int32 = 1
		While True
			' Zero slots are skipped. A raw 2350 becomes 2.35 before unit conversion.
			If WeightsReads(intIndex And 127) > 0 Then
				arrintWeightsRecords.Add(Me.WeightToViewNoFormat(WeightsReads(intIndex And 127) / 1000))
			End If
			If intIndex = 0 Then Exit While
			intIndex -= 1
			counter += 1
			' At most 100 slots are visited. A write index of 5 visits slots 4..0; an index of 130
			' visits 129..30, which wraps to slots 1, 0, 127..30.
			If counter > NOF_READ Then Exit While
		End While

		'set the table total rows to max number of weight reads
		If arrintWeightsRecords.Count > Me.m_intTableTotalRows Then m_intTableTotalRows = arrintWeightsRecords.Count
		m_listIntWeightsReads.Add(Scale, arrintWeightsRecords)
	End Sub

#End Region ' Copy data to buffer from structure

#Region " Grid Display "

	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		If m_intTableTotalRows = 0 Then
			MessageBox.Show(Language("NoHistoryToView"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
			Return False
		End If

		'make the table read only
		dg_display.TheDataGrid.ReadOnly = True

		For index As Int32 = 0 To Me.m_intTableTotalColumns - 1
			dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
		Next
		dg_display.TheCaption.RightToLeft = Windows.Forms.RightToLeft.No
		If Language.CurrentSelectedLanguage = Lang.Hebrew Then dg_display.TheCaption.RightToLeft = Windows.Forms.RightToLeft.Yes

		dg_display.TheDataGrid.Columns(0).HeaderText = Language("AC2_Last_100_Weight_Count1").ToString()
		dg_display.TheDataGrid.Columns(1).HeaderText = Language("Scale") & " 1"
		dg_display.TheDataGrid.Columns(2).HeaderText = Language("AC2_Last_100_Weight_Count2").ToString()
		dg_display.TheDataGrid.Columns(3).HeaderText = Language("Scale") & " 2"
		'make the table read only
		dg_display.TheDataGrid.ReadOnly = True

		' Counters are shown as integers and weights with three decimals.
		dg_display.ColumnFormat(0) = "{0:0}"
		dg_display.ColumnFormat(1) = "{0:0.000}"
		dg_display.ColumnFormat(2) = "{0:0}"
		dg_display.ColumnFormat(3) = "{0:0.000}"

		Return True
	End Function

#End Region ' Grid Display

	Public Overrides Sub SetRowsAndColsNum()
		Me.m_intTableTotalColumns = 4
	End Sub

	Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
		'exit if no data is in the table
		If m_intTableTotalRows = 0 Then Exit Sub

		LoadScaleWeighsRadToGrid(dg_table, SCALES.SCALE_1)
		LoadScaleWeighsRadToGrid(dg_table, SCALES.SCALE_2)
	End Sub

	''' <summary>
	''' Get Scale index and fill relevant columns
	''' </summary>
	Private Sub LoadScaleWeighsRadToGrid(ByRef dg_table As datagridTable, ByVal scale As SCALES)
		Dim intIndex As Int16 = 0
		Dim intCounter As Int16 = NOF_READ
		'exit if no data is in this scale
		If m_intScalesIndexes(scale) = 0 Then Exit Sub
		intCounter = m_listIntWeightsReads(scale).Count
		' this scale is available load table
		For intIndex = 0 To m_listIntWeightsReads(scale).Count - 1
			'set reads counter
			dg_table(intIndex, m_intWeightCounterColumn(scale), -1) = intCounter
			' set the reads data
			dg_table(intIndex, m_intWeightReadsColumn(scale), -1) = m_listIntWeightsReads(scale)(intIndex)
			' Counts down, so 3 reads in rows 0, 1, 2 are numbered 3, 2, 1, with the newest read
			' getting the highest number.
			intCounter -= 1
		Next
	End Sub

	''' <summary>
	''' Loading relevant chart
	''' </summary>
	Public Overrides Function LoadChart(ByRef dg_table As datagridTable,
																			ByVal file_path As String,
																			ByVal form_title As String) As Boolean
		Dim dtDataTable As New DataTable
		' The chart works on a copy, so it cannot change the grid's table.
		dtDataTable = dg_table.GetDataTable.Copy

		m_objChart = New ZalviNo.Chart(dtDataTable,
																			 form_title,
																			 file_path,
																			 Me.TableCaption,
																			 42,
																			 0)
		m_objChart.Language = Me.LangCollection
		m_objChart.AllowUpdateChart = False
		m_objChart.ShowUpToMax = True
		m_objChart.InitializeChart()
		m_objChart.ShowChart()

		Return True
	End Function

End Class
