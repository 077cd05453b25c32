' Reads the controller's last-24 history block into rows of a local history table, one row per
' record, and shows them in a grid and a chart. CopyData decodes each raw record into the queue,
' and AddReceivedRecordToDB later takes records from that queue and turns each into a formatted
' row. LoadRelatedTableData must run before rows are built, because the water column is scaled by
' a pulse value taken from the first related object. Each row's time is counted back one hour from
' the time given by the second related object.
#Region " Imports "
Imports DalnoMex
Imports SolnoLio
Imports System.Data
Imports ZalviNo
#End Region ' Imports

Public Class NewLast_24
	Inherits HistoryBaseClass

#Region " Data decleration "
	''' <summary>
	''' Field order and types must match the order in which CopyData reads the bytes, and the size
	''' of this structure sets the record size. Ammonia is read but never written to a row.
	''' </summary>
	Private Structure Last24Data
		Dim Temperature	As Single
		Dim Humidity As Single 
		Dim Water As Int16 
		Dim Feed As Single
		Dim Ammonia As Single
	End Structure
	''' <summary>
	''' Stays zero until LoadRelatedTableData runs, so any Water cell built before that shows 0.
	''' </summary>
	Dim m_intWaterPulse As Single
	Dim m_objTime As DateTime
	Dim m_intCounter As Int32
	''' <summary>
	''' Hours to subtract for the next row's time; it starts at 0 and rises by one for each GetTime
	''' call.
	''' </summary>
	Dim m_intTimeCounter As Int32

#End Region

#Region " Constructor "

	Public Sub New()
		_ShowColumnsHeader = True
		'decide struct size and record size
		m_objHistoryRecord = New Last24Data		' set the required structure in order to get the size need to be devided to match elements
		struct_size = sizeof(m_objHistoryRecord)
		m_strListDBTableColumnsNames.Remove("GrowthDay")
		DisposeObject(m_objHistoryRecord)
		m_strListDBTableColumnsNames.AddRange(New String() {"Time", "Temperature", "Humidity", "Water", "Feed"})
		m_intTableCommandID = Tablesi.History_Last24
		m_strTableName = "Last 24"

		CreateHistoryDBTable()

		select_last_row = True
		m_intRecordSize = struct_size
		' The controller buffer holds 24 records, so a record size of 20 bytes gives a 480-byte
		' buffer.
		m_intControllersHistoryBufferSizeInBytes = 24 * m_intRecordSize
		m_objTime = CDate("00:00")
		m_intCounter = 1
		m_intTimeCounter = 0
	End Sub

#End Region ' Constructor

#Region " Properties - overrides "

	Public Overrides Property PCTableIndex() As Int64
		Get
			Return MyBase.PCTableIndex
		End Get
		Set(ByVal value As Long)
			' The assigned value is ignored, and every read always starts from offset 0 of the
			' controller buffer.
			m_intCurrentPCIndex = 0

		End Set
	End Property
#End Region ' Properties - overrides

	''' <summary>
	''' Joins today's date with the time from the second related object, then subtracts the running
	''' hour counter. For example, with 14:30 the first three rows get 14:30, 13:30 and 12:30.
	''' </summary>
	Private Function GetTime() As DateTime
		Dim time As Object = _RelatedObjects(1).FotmatedTime()
		Dim strSplitDate As Object = DateTime.Now.ToString("yyyy/MM/dd")
		Dim dtSplitDateTime As DateTime = DateTime.Parse(strSplitDate & " " & time)
		m_objTime = Format(DateAdd(DateInterval.Hour, -m_intTimeCounter, dtSplitDateTime), "HH:mm")
		m_intTimeCounter += 1
		Return m_objTime
	End Function

	Protected Overrides Sub AddReceivedRecordToDB()
		'Get the record from the queue
		m_objQueueRecord = m_objRecordsQueue.Dequeue
		'Create new record to the DB table
		m_objTableRecordToAdd = m_dtObjTableDB.NewRow()

		'Add data to the cyrrent row 
		m_objTableRecordToAdd("RecordIndex") = increase(m_intCounter)
		m_objTableRecordToAdd("Time") = GetTime().ToString("HH:mm")
		m_objTableRecordToAdd("Temperature") = String.Format("{0:0.0}", Me.TempToView(m_objQueueRecord.Temperature, False))
		m_objTableRecordToAdd("Humidity") = String.Format("{0:0}", m_objQueueRecord.Humidity)
		' The raw pulse count is multiplied by the pulse factor, so 12 pulses at a factor of 1.5
		' give 18.
		m_objTableRecordToAdd("Water") = String.Format("{0:0}", m_objQueueRecord.Water * m_intWaterPulse)
		m_objTableRecordToAdd("Feed") = String.Format("{0:0}", m_objQueueRecord.Feed)

		'Add the new record to the DB table
		m_dtObjTableDB.Rows.Add(m_objTableRecordToAdd)
		DisposeObject(m_objQueueRecord)
		DisposeObject(m_objTableRecordToAdd)
	End Sub

	Protected Overrides Sub SetLanguageColumnsNames()
		m_strListLanguageColumnsNames.Clear()
		m_strKeyListLanguageColumnsNames.Clear()
		' Each column key is numbered by its position, so the Nth column in the list reads the
		' text for "Ac2_Last_24_Col" followed by N.
		For counter As Int32 = 0 To m_strListDBTableColumnsNames.Count - 1
			m_strListLanguageColumnsNames.Add(Language("Ac2_Last_24_Col" & counter).ToString)
		Next
		m_strKeyListLanguageColumnsNames.Add(m_strTableName, m_strListLanguageColumnsNames)
	End Sub

#Region " Copy data to buffer from structure "
	''' <summary>
	''' Reads the records of one block in sequence from the conversion buffer, starting at offset 1,
	''' and queues each one for AddReceivedRecordToDB. For each record it advances the PC index by
	''' one record size and lowers the count of records still to complete.
	''' </summary>
	Public Overrides Sub CopyData(ByVal data_direction As DalnoMex.DataDirection)
		Dim index As Int32 = 1

		For counter As Int32 = 0 To Me.m_intNofRecordsInBlock - 1
			m_objHistoryRecord = New Last24Data
			ElementConverter(conv_buf, m_objHistoryRecord.Temperature, data_direction, index, IsBigEndian)
			ElementConverter(conv_buf, m_objHistoryRecord.Humidity, data_direction, index, IsBigEndian)
			ElementConverter(conv_buf, m_objHistoryRecord.water, data_direction, index, IsBigEndian)
			ElementConverter(conv_buf, m_objHistoryRecord.Feed, data_direction, index, IsBigEndian)
			ElementConverter(conv_buf, m_objHistoryRecord.Ammonia, data_direction, index, IsBigEndian)
			'add next in system record address
			m_intCurrentPCIndex += m_intRecordSize
			m_intTotalNofRecordsToComplete -= 1

			m_objRecordsQueue.Enqueue(m_objHistoryRecord)
			DisposeObject(m_objHistoryRecord)
		Next


	End Sub
#End Region

#Region " Prepare Grid for display "
	Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
		Try
			'make the table read only
			dg_display.TheDataGrid.ReadOnly = True
			Dim index As Int32
			For index = 0 To Me.m_intTableTotalColumns - 1
				' This expects the language name list to have at least as many entries as the grid
				' has columns. Otherwise the exception is caught and the method returns False.
				dg_display.TheDataGrid.Columns(index).HeaderText = Me.m_strListLanguageColumnsNames(index)
				dg_display.ColumnAlignment(index) = DataGridViewContentAlignment.MiddleCenter
			Next
			dg_display.TheCaption.RightToLeft = Windows.Forms.RightToLeft.No
			If Language.CurrentSelectedLanguage = Lang.Hebrew Then dg_display.TheCaption.RightToLeft = Windows.Forms.RightToLeft.Yes
			'make the table read only
			dg_display.TheDataGrid.ReadOnly = True
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

#End Region

	Public Overrides Sub LoadRelatedTableData()
		' Sets the pulse factor that AddReceivedRecordToDB uses to scale the Water column.
		m_intWaterPulse = _RelatedObjects(0).WaterPulse
	End Sub

	''' <summary>
	''' Loading relevant chart
	''' </summary>
	Public Overrides Function LoadChart(ByRef dg_table As datagridTable,
																			ByVal file_path As String,
																			ByVal form_title As String) As Boolean
		Dim dtDataTable As New DataTable
		dtDataTable = dg_table.GetDataTable.Copy

		m_objChart = New ZalviNo.Chart(dtDataTable,
																			 form_title,
																			 file_path,
																			 Me.TableCaption,
																			 7,
																			 0)
		m_objChart.Language = Me.LangCollection
		m_objChart.AllowUpdateChart = False
		m_objChart.ShowUpToMax = True
		m_objChart.InitializeChart()
		m_objChart.ShowChart()

		Return True
	End Function

End Class
