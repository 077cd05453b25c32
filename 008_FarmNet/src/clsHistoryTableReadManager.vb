' Reads one history table from a controller and merges it with a per-controller XML database on
' disk, stepped by a state machine that a 10 ms Windows Forms timer advances once per tick.
' GetTable sets START_PROCESS and starts the timer. Each tick runs the handler for the current
' state; handlers move the state on, and reads from the controller run on background threads that
' advance the state when they finish. The flow reads the DB property table (index and signatures),
' opens or creates the XML database named by the master signature, prepares the history table
' object, reads related tables when there are any, then reads blocks until the table reports it is
' done and its saving has finished. Any step can call _ABORT_PROCESS, which the tick turns into
' the abort state; errors gather in m_listObjErrors, and SaveHistoryDB is the public entry that
' stores a DataTable into the database and rewrites its file.
Imports System.Threading
Imports DalnoMex
Imports SolnoLio

Public Class clsHistoryTableReadManager
#Region "Class Fields"

	''' <summary>
	''' Passed as the log switch to the WriteLoggerFile calls for routine steps; the start and abort
	''' log lines pass True instead.
	''' </summary>
	Protected m_boolLogProcess As Boolean

	Protected m_objController As cController

	''' <summary>
	''' Current step; moved by +1 in _NEXT_STATE or set directly by the underscore helpers, both
	''' from the timer tick and from the read threads.
	''' </summary>
	Protected m_enumState As HistoryProcessStates
	Protected m_enumPreviousState As HistoryProcessStates

	''' <summary>
	''' Windows Forms timer: its ticks run on the UI thread, which is where the handlers update
	''' forms and show message boxes.
	''' </summary>
	Protected WithEvents m_objManagerTimer As New System.Windows.Forms.Timer

	''' <summary>
	''' Whole history database of one controller, read from and written to
	''' HistoryFolder\&lt;conn_type&gt;\&lt;master signature&gt;.xml; a new one starts with the
	''' HistoryTablesProperties and HouseInfo tables, and stored history tables are added by name.
	''' </summary>
	Protected m_dsObjPCHistoryTablesData As DataSet
	''' <summary>
	''' HistoryTablesProperties table: one row per history table with Name, Signature,
	''' ReadRelatedTable, RelatedData and, in files that have the column, CreationDate.
	''' </summary>
	Protected m_dtObjPCHistoryTablesProperty As DataTable
	''' <summary>
	''' Stored rows of the requested table, taken out of the dataset while the read runs; Nothing
	''' when the file has no such table or the table was reset.
	''' </summary>
	Protected m_dtObjPCHistoryTableData As DataTable

	''' <summary>
	''' Requested table name; also the key of its table in the dataset and of its row in the
	''' property table.
	''' </summary>
	Protected m_strRequestedHistoryTable As String
	''' <summary>
	''' Display name that SetError puts in place of "$" in error texts.
	''' </summary>
	Protected m_strRequestedHistoryTableLangauge As String

	''' <summary>
	''' Controller's current table index from the property table; 0 aborts the read and keeps
	''' EndOfProccess from loading the table on screen.
	''' </summary>
	Protected m_intControllerIndex As ULong

	''' <summary>
	''' Table signature as text, compared with the Signature column of the property table; its
	''' numeric form below is handed to the history table object.
	''' </summary>
	Protected m_strTableSignature As String
	Protected m_intTableSignature As UInteger
	Protected m_objTable As Solnolio.cTable
	''' <summary>
	''' Names the XML database file; the literal "EMPTY" marks a controller without a master
	''' signature (see OldControllerHistoryBL).
	''' </summary>
	Protected m_strControllerDBMasterSignature As String

	''' <summary>
	''' Errors recorded by SetError, in order; HandleAbortState shows the description of the last
	''' one.
	''' </summary>
	Protected m_listObjErrors As New List(Of HistoryErrorObject)
	''' <summary>
	''' Set by _ABORT_PROCESS from any thread; checked at the end of each tick, which then switches
	''' to ABORT_HISTORY_READ_PROCESS.
	''' </summary>
	Private m_boolAbortProcess As Boolean

	''' <summary>
	''' True once LoadTableData found at least one stored row; an abort then ends normally with the
	''' stored data instead of an error message.
	''' </summary>
	Private m_boolTableHasMoreThenOneRow As Boolean = False
	''' <summary>
	''' RecordIndex of the last stored row; 0 means no stored rows and makes ReadOnFromStoredTable
	''' leave the table object as it is.
	''' </summary>
	Protected m_intStoredTableIndex As Long

#End Region

#Region "State Mashine"

	''' <summary>
	''' _NEXT_STATE adds 1 to the state, so the order of these values is the flow:
	''' START_READ_CONTROLLER_DB_PROPERTY (2) becomes READING (3) when its thread starts and DONE
	''' (4) when it finishes. Reordering or inserting values changes which handler runs next.
	''' </summary>
	Protected Enum HistoryProcessStates
		IDLE = 0
		START_PROCESS = 1
		START_READ_CONTROLLER_DB_PROPERTY = 2
		READING_CONTROLLER_DB_PROPERTY = 3
		READING_CONTROLLER_DB_PROPERTY_DONE = 4
		ANALAYZE_DB_PROPERTY_DATA = 5
		PREPARE_FOR_READ_HISTORY_TABLE = 6
		START_READ_CONTROLLER_HISTORY_RELATED_TABLE = 7
		READING_CONTROLLER_HISTORY_RELATED_TABLE = 8
		READING_CONTROLLER_HISTORY_RELATED_TABLE_DONE = 9
		LOAD_DATABASE_TO_TABLE_OBJECT = 10
		START_READ_CONTROLLER_HISTORY_TABLE_BLOCK = 11
		READING_CONTROLLER_HISTORY_TABLE_BLOCK = 12
		READING_CONTROLLER_HISTORY_TABLE_BLOCK_DONE = 13
		WAIT_FOR_SAVING_DATA_TO_COMPLETE = 14
		END_OF_PROCESS = 15
		SAVE_COLLECT_RESULTS_TO_FILES = 16
		ABORT_HISTORY_READ_PROCESS = 17
	End Enum

	''' <summary>
	''' Each name, through ToString, completes the language key COMMON_COLLEC_ERROR_MSG_&lt;name&gt;
	''' that SetError looks up, so a renamed value needs a matching text entry.
	''' </summary>
	Protected Enum HistorErrors
		HistoryTableReadFailed
		HistoryTableReadError
		HistoryTableDoneError
		HistoryTableBlockProcessingError
		PropertyTableReadFailed
		PropertyTableReadError
		PropertyTableDoneError
		PropertyTableMissingIndex
		PropertyTableMissingMasterSignature
		PropertyTableMissingTableSignature
		PropertyTableProcessResultError
		RelatedTablesReadFaild
		RelatedTablesReadError
		RelatedTablesHistorySetupDiff
		LoadHistoryDatabaseFromFileError
		LoadTableDataError
		GeneralSaveCollectResultsToFilesError
		SaveCollectResultsToASCIIError
		SaveCollectResultsToExcelError
		GeneralError
		ArchivingDatabaseError
		ResetExistDatabaseError
		CreateNewDatabaseError
	End Enum

#End Region

#Region "Class Implementation"

	''' <summary>
	''' Sets up nothing: the controller stays Nothing, the timer keeps its default interval and the
	''' state is the enum default, IDLE.
	''' </summary>
	Public Sub New()

	End Sub

	Public Sub New(ByVal controller As cController, ByVal LogTheProcess As Boolean)
		m_objController = controller

		' Timer stays stopped and the machine idle until GetTable; the 10 ms interval sets how
		' often the machine steps and polls the read threads.
		m_objManagerTimer.Stop()
		m_objManagerTimer.Interval = 10
		_IDLE_STATE()
		m_boolLogProcess = LogTheProcess
	End Sub

	''' <summary>
	''' Returns the enum's numeric value, e.g. 12 while a block is being read.
	''' </summary>
	Public Overridable ReadOnly Property HistoryProcessState As Integer
		Get
			Return m_enumState
		End Get
	End Property

	''' <summary>
	''' Starts a read of one table. Ticks come through the Windows Forms message loop, so when this
	''' runs on the UI thread the first step runs only after the table names below are stored.
	''' </summary>
	Public Sub GetTable(ByVal HistoryTableName As String, ByVal HistoryLangaugeTable As String)
		Utilities.WriteLoggerFile("HistoryTableManager", "GetTable", m_objController.ControlNumber, 0, vbTab & vbTab & "START THE PROCESS OF LOADING TABLE: " & HistoryTableName, 0, True, True, "", False, True)

		' Per-run flags are cleared so values from an earlier read don't steer this one.
		m_boolAbortProcess = False
		m_boolTableHasMoreThenOneRow = False
		_START_PROCESS()
		m_enumPreviousState = m_enumState
		m_objManagerTimer.Start()
		m_strRequestedHistoryTable = HistoryTableName
		m_strRequestedHistoryTableLangauge = HistoryLangaugeTable
	End Sub

	''' <summary>
	''' Stores a DataTable into the database and rewrites the whole XML file. A table already in the
	''' dataset under the same name is replaced, "History Setup" first going through
	''' HandleHistorySetupTable. A copy is added, so the caller's table doesn't join this dataset.
	''' Any failure, including a dataset that is still Nothing, is only written to the error file.
	''' </summary>
	Public Overridable Sub SaveHistoryDB(ByVal HistoryTableDB As DataTable)
		If HistoryTableDB Is Nothing Then 'Sometimes the time clocks are missing
			Utilities.WriteErrorToFile("clsHistoryTableReadManager", "SaveHistoryDB", m_objController.ControlNumber, 0, "The Data base is empty", 0, False, "", False)
			Exit Sub
		End If

		Try
			Utilities.WriteLoggerFile("clsHistoryTableReadManager", "SaveHistoryDB", m_objController.ControlNumber, 0, "Save table data (Number rows to save: " & HistoryTableDB.Rows.Count & ")", 0, m_boolLogProcess, False, "", False, False)

			If m_dsObjPCHistoryTablesData.Tables.Contains(HistoryTableDB.TableName) Then
				If (HistoryTableDB.TableName = "History Setup") Then
					HandleHistorySetupTable(HistoryTableDB)
				Else
					m_dsObjPCHistoryTablesData.Tables.Remove(HistoryTableDB.TableName)
				End If
			End If
			m_dsObjPCHistoryTablesData.Tables.Add(HistoryTableDB.Copy)
			' CreateDirectory leaves an existing folder as it is, so it runs before every write.
			My.Computer.FileSystem.CreateDirectory(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type))
			m_dsObjPCHistoryTablesData.WriteXml(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & ".xml")
		Catch ex As Exception
			Utilities.WriteErrorToFile("clsHistoryTableReadManager", "SaveHistoryDB", m_objController.ControlNumber, 0, ex.ToString, 0, False, "", False)

		End Try
	End Sub

#End Region

#Region "Read PC Property"

	''' <summary>
	''' Timer tick handler; one state step per tick, on the UI thread.
	''' </summary>
	Private Sub ReaderTimer(sender As Object, e As System.EventArgs) Handles m_objManagerTimer.Tick
		HistoryTableReadProcessStateMachine()

	End Sub

	''' <summary>
	''' One step of the machine. The timer is stopped first so a slow handler (file I/O, message
	''' boxes) can't be re-entered by another tick. READING_* states have no handler: the tick just
	''' waits for the background thread to advance the state.
	''' </summary>
	Protected Sub HistoryTableReadProcessStateMachine()

		m_objManagerTimer.Stop()
		m_enumPreviousState = m_enumState

		Select Case m_enumState
			Case HistoryProcessStates.START_PROCESS
				StartProcess()
			Case HistoryProcessStates.START_READ_CONTROLLER_DB_PROPERTY
				HistoryStartReadDBPropertyState()
			Case HistoryProcessStates.READING_CONTROLLER_DB_PROPERTY
			Case HistoryProcessStates.READING_CONTROLLER_DB_PROPERTY_DONE
				ReadDBPropertyDone()
			Case HistoryProcessStates.ANALAYZE_DB_PROPERTY_DATA
				ProcessHistoryPropertyTableReadResults()
			Case HistoryProcessStates.PREPARE_FOR_READ_HISTORY_TABLE
				' The property table object is disposed here, before PrepareHistoryTableObject has
				' the controller supply the history table object.
				Utilities.DisposeObject(m_objTable)
				PrepareHistoryTableObject()
			Case HistoryProcessStates.START_READ_CONTROLLER_HISTORY_RELATED_TABLE
				RunThread(AddressOf ReadHistoryTableRelatedData, True)
			Case HistoryProcessStates.READING_CONTROLLER_HISTORY_RELATED_TABLE
			Case HistoryProcessStates.READING_CONTROLLER_HISTORY_TABLE_BLOCK
			Case HistoryProcessStates.READING_CONTROLLER_HISTORY_RELATED_TABLE_DONE
				ReadRelatedTableDone()
			Case HistoryProcessStates.LOAD_DATABASE_TO_TABLE_OBJECT
				LoadDataBaseToTableObject()
			Case HistoryProcessStates.START_READ_CONTROLLER_HISTORY_TABLE_BLOCK
				' The dequeue thread starts only when not already running and doesn't advance the
				' state; the block read thread does, to READING_CONTROLLER_HISTORY_TABLE_BLOCK.
				If Not DirectCast(m_objTable, cHistoryTable).DequeueThreadIsRunning Then
					RunThread(AddressOf DirectCast(m_objTable, cHistoryTable).DequeueData, False)
				End If
				RunThread(AddressOf ReadHistoryTableBlockOfData)
			Case HistoryProcessStates.READING_CONTROLLER_HISTORY_TABLE_BLOCK_DONE
				ProcessReceivedBlockOfData()
			Case HistoryProcessStates.WAIT_FOR_SAVING_DATA_TO_COMPLETE
				WaitForSaveDataToFinish()
			Case HistoryProcessStates.END_OF_PROCESS
				EndOfProccess()
			Case HistoryProcessStates.SAVE_COLLECT_RESULTS_TO_FILES
				SaveCollectResultsToTXTFiles()
			Case HistoryProcessStates.ABORT_HISTORY_READ_PROCESS
				If Not m_objTable Is Nothing Then
					Utilities.WriteLoggerFile("HistoryTableManager", "GetTable", m_objController.ControlNumber, m_objTable.TableCmd, vbTab & vbTab & "ABORT THE PROCESS OF LOADING TABLE: " & m_strRequestedHistoryTable, 0, True, True, "", False, True)
				End If
				HandleAbortState()
				' Flag cleared after handling so the check below doesn't send the machine back
				' into the abort state.
				m_boolAbortProcess = False
		End Select

		' IDLE after a handler means the run is over: status and end event go out and the datasets
		' are freed; the timer stays stopped until the next GetTable.
		If m_enumState = HistoryProcessStates.IDLE Then
			Table_Status(130) 'End of read data from controller
			EventManagerObj.Raise_Event(clsEventsManager.Events.HISTORY_TABLE_READ_PROCESS_END, Nothing)
			FreeObject()
		ElseIf Me.GetType().Name = "clsHistoryTableReadManager" Then
			m_objManagerTimer.Start()
		End If

		' Checked after the handler, so an abort raised during this step or by a read thread takes
		' effect on the next tick and overrides any state the handler set.
		If m_boolAbortProcess Then
			m_enumState = HistoryProcessStates.ABORT_HISTORY_READ_PROCESS
		End If
	End Sub

	''' <summary>
	''' First step: mySite.ThreadsStop, a READ table status, the settings tab page cleared, then
	''' START_PROCESS (1) becomes START_READ_CONTROLLER_DB_PROPERTY (2).
	''' </summary>
	Protected Overridable Sub StartProcess()
		mySite.ThreadsStop()

		Table_Status(DalnoMex.DataDirection.READ)

		g_frmMainForm.ClearSettingTablesTabPage()
		_NEXT_STATE()
	End Sub

	''' <summary>
	''' The controller call is expected to put the property table object into m_objTable, since
	''' ReadDBPropertyDone casts it to HistoryPropertyBaseTable; the read runs on a thread and the
	''' state moves to READING_CONTROLLER_DB_PROPERTY.
	''' </summary>
	Protected Overridable Sub HistoryStartReadDBPropertyState()

		m_objController.SetReferenceToHistoryDBPropertyCommand(m_objTable, m_strRequestedHistoryTable)

		RunThread(AddressOf ReadHistoryDBPropertyDataFromController, True)

	End Sub

	''' <summary>
	''' Runs on a background thread. Success moves READING_CONTROLLER_DB_PROPERTY to its DONE value;
	''' failures and exceptions only set the abort flag, which the next tick acts on.
	''' </summary>
	Public Overridable Sub ReadHistoryDBPropertyDataFromController()
		Try
			If TypeOf Me Is clsHistoryCollectManager Then
				EventManagerObj.Raise_Event(clsEventsManager.Events.CONTROLLER_DB_PROPERTY_READ_START, Nothing)
			End If

			If m_objTable Is Nothing Then
				_ABORT_PROCESS()
			End If

			If m_objTable.ReadData(m_objController.ControlNumber, 0US) Then
				_NEXT_STATE()
			Else
				SetError(HistorErrors.PropertyTableReadFailed, "")
				_ABORT_PROCESS()
			End If

			If TypeOf Me Is clsHistoryCollectManager Then
				EventManagerObj.Raise_Event(clsEventsManager.Events.CONTROLLER_DB_PROPERTY_READ_DONE, Nothing)
			End If
		Catch ex As Exception
			' Builds a bracketed, comma-separated detail line, e.g. for controller 5:
			' [clsHistoryTableReadManager],[ReadHistoryDBPropertyDataFromController],[5],[newline],[exception
			' text].
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "ReadHistoryDBPropertyDataFromController", _
										   m_objController.ControlNumber, _
										   vbCrLf, _
										   ex.ToString)

			SetError(HistorErrors.PropertyTableReadError, strError)
			_ABORT_PROCESS()
		End Try
	End Sub

	''' <summary>
	''' Takes the master signature, table index and table signature from the property table object.
	''' Index 0 always aborts. An "EMPTY" signature aborts unless OldControllerHistoryBL holds:
	''' master "EMPTY" on a cControl_403 aborts as a missing master signature, master "EMPTY" on any
	''' other controller type goes on as an old controller, and a filled master with an "EMPTY"
	''' table signature aborts as a missing table signature.
	''' </summary>
	Private Sub ReadDBPropertyDone()
		Try

			m_objTable.CopyData(DataDirection.READ)
			Dim attr As datagridTable = Nothing
			m_objTable.ConvertDataFromStructureToDataTable(attr)

			m_strControllerDBMasterSignature = CType(m_objTable, HistoryPropertyBaseTable).GetSignature(SignatureType.MASER)
			m_intControllerIndex = CType(m_objTable, HistoryPropertyBaseTable).CurrentControllerTableIndex
			If m_intControllerIndex > 0 Then
				Utilities.WriteLoggerFile("clsHistoryTableReadManager", "ReadDBPropertyDone", m_objController.ControlNumber, m_objTable.TableCmd, "Controller index = " & m_intControllerIndex.ToString, 0, True, False, "", False, False)
			End If
			m_strTableSignature = CType(m_objTable, HistoryPropertyBaseTable).GetSignature(SignatureType.TABLE)
			m_intTableSignature = CType(m_objTable, HistoryPropertyBaseTable).GetSignatureNumberPresentation(SignatureType.TABLE)
			' The controller is updated before the checks below, so it gets the values even when
			' the read then aborts.
			m_objController.UpdateDBProperties(m_intControllerIndex, m_strControllerDBMasterSignature)


			If m_intControllerIndex = 0 Then
				SetError(HistorErrors.PropertyTableMissingIndex, "")
				_ABORT_PROCESS()
				Utilities.WriteLoggerFile("clsHistoryTableReadManager", "ReadDBPropertyDone", m_objController.ControlNumber, m_objTable.TableCmd, "Controller index = 0", 0, True, False, "", False, False)
				Exit Sub
			Else
				If (m_strControllerDBMasterSignature = "EMPTY" Or m_strTableSignature = "EMPTY") And Not OldControllerHistoryBL() Then
					If m_strControllerDBMasterSignature = "EMPTY" Then
						SetError(HistorErrors.PropertyTableMissingMasterSignature, "Signature received: " & CType(m_objTable, HistoryPropertyBaseTable).GetSignature(SignatureType.MASER))
					Else
						SetError(HistorErrors.PropertyTableMissingTableSignature, "Signature received: " & CType(m_objTable, HistoryPropertyBaseTable).GetSignature(SignatureType.TABLE))
					End If

					_ABORT_PROCESS()

					Utilities.WriteLoggerFile("clsHistoryTableReadManager", "ReadDBPropertyDone", m_objController.ControlNumber, m_objTable.TableCmd, "Controller index = 0", 0, True, False, "", False, False)
					Exit Sub
				Else
					_NEXT_STATE()
				End If
			End If
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "ReadDBPropertyDone", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.PropertyTableDoneError, strError)
			_ABORT_PROCESS()
		End Try
	End Sub

	''' <summary>
	''' Opens the XML database for the master signature. Old controllers skip the file lookup: the
	''' state goes straight to PREPARE_FOR_READ_HISTORY_TABLE and a new in-memory database is built
	''' only if none is loaded. Otherwise an existing file is loaded and checked, or a new one is
	''' created, and the state goes 5 to 6. Helpers that record their own error and rethrow leave
	''' two errors, the last being PropertyTableProcessResultError.
	''' </summary>
	Private Sub ProcessHistoryPropertyTableReadResults()
		' Reset so rows and index of a previous table don't carry into this one when the file has
		' none for it.
		m_dtObjPCHistoryTableData = Nothing
		m_intStoredTableIndex = 0
		Dim boolRes As Boolean = False
		If OldControllerHistoryBL() Then
			m_enumState = HistoryProcessStates.PREPARE_FOR_READ_HISTORY_TABLE
			If m_dsObjPCHistoryTablesData Is Nothing Then
				Try
					SetupNewDatabase()
				Catch ex As Exception
					_ABORT_PROCESS()
				End Try
			End If
		Else
			Try
				If DBMasterSignatureExist() Then
					HandleDBExist()
				Else
					SetupNewDatabase()
				End If

				_NEXT_STATE()
			Catch ex As Exception
				Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "ProcessHistoryPropertyTableReadResults", _
										   m_objController.ControlNumber, _
										   vbCrLf, _
										   ex.ToString)

				SetError(HistorErrors.PropertyTableProcessResultError, strError)
				_ABORT_PROCESS()
			End Try
		End If
	End Sub

#End Region

#Region "Read"

	''' <summary>
	''' Replaces m_objTable with the requested history table object (the casts below expect a
	''' cHistoryTable) and gives it the stored rows, possibly Nothing, and the numeric table
	''' signature. Next: related tables first when there are any; otherwise old controllers go
	''' straight to block reading and the others through LOAD_DATABASE_TO_TABLE_OBJECT.
	''' </summary>
	Protected Overridable Sub PrepareHistoryTableObject()

		SetReferenceToHistoryCommand()
		CType(m_objTable, cHistoryTable).TableDB = m_dtObjPCHistoryTableData
		m_objTable.TableHistorySignature = m_intTableSignature

		If CurrentHistoryTableHasRelatedTables() Then
			_READ_RELATED_TABLES()
		Else
			If OldControllerHistoryBL() Then
				m_enumState = HistoryProcessStates.START_READ_CONTROLLER_HISTORY_TABLE_BLOCK
			Else
				_LOAD_DATABASE()
			End If

		End If

	End Sub

	''' <summary>
	''' Background thread: success moves READING_CONTROLLER_HISTORY_RELATED_TABLE to its DONE value;
	''' failure sets the abort flag.
	''' </summary>
	Public Overridable Sub ReadHistoryTableRelatedData()
		Try
			If m_objTable.ReadRelatedTables() Then
				_NEXT_STATE()
			Else
				SetError(HistorErrors.RelatedTablesReadFaild, "")
				_ABORT_PROCESS()
			End If
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "ReadHistoryTableRelatedData", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.RelatedTablesReadError, strError)
			_ABORT_PROCESS()
		End Try
	End Sub

	''' <summary>
	''' For new-style controllers each related object gets a copy of its stored table from the
	''' dataset, so work on it leaves the dataset's table unchanged; related tables missing from the
	''' file keep what they have. CheckRelatedTableData runs only when the table asks to save
	''' related tables, and a False answer aborts.
	''' </summary>
	Private Sub ReadRelatedTableDone()
		If CurrentHistoryTableHasRelatedTables() And Not OldControllerHistoryBL() Then
			Dim dtRelatedTable As DataTable
			Dim strRelatedTableName As String
			For intEnum As Integer = 0 To m_objTable.RelatedObjects.Count - 1
				strRelatedTableName = m_objTable.RelatedObjects(intEnum).TableName
				If m_dsObjPCHistoryTablesData.Tables.Contains(strRelatedTableName) Then
					dtRelatedTable = m_dsObjPCHistoryTablesData.Tables(strRelatedTableName).Copy
					CType(m_objTable.RelatedObjects(intEnum), cHistoryTable).TableDB = dtRelatedTable
				End If
			Next
		End If

		If CType(m_objTable, cHistoryTable).SaveRelatedTableToDB Then
			If CheckRelatedTableData() = False Then
				Dim strError As String = String.Format("{0}{2}{1}," & _
											   "{0}{3}{1}," & _
											   "{0}{4}{1}," & _
											   "{0}{5}{1}," & _
											   "{0}{6}{1}", _
											   "[", _
											   "]", _
											   "clsHistoryTableReadManager", _
											   "ReadRelatedTableDone", _
											   m_objController.ControlNumber, _
											   "", _
											   "")

				SetError(HistorErrors.RelatedTablesHistorySetupDiff, strError)

				_ABORT_PROCESS()
				Exit Sub
			End If
		End If

		' Runs for old controllers too, once the related objects hold whatever data they have;
		' then 9 becomes LOAD_DATABASE_TO_TABLE_OBJECT (10).
		CType(m_objTable, cHistoryTable).LoadRelatedTableData()
		_NEXT_STATE()
	End Sub

	''' <summary>
	''' The table object already got this stored table in PrepareHistoryTableObject; it is handed
	''' over again only if the row counts differ. With no stored table nothing is set and the object
	''' reads from its own start. Then 10 becomes START_READ_CONTROLLER_HISTORY_TABLE_BLOCK (11).
	''' </summary>
	Protected Overridable Sub LoadDataBaseToTableObject()
		If (Not m_dtObjPCHistoryTableData Is Nothing) Then
			If Not CType(m_objTable, cHistoryTable).TableDB.Rows.Count = m_dtObjPCHistoryTableData.Rows.Count Then
				CType(m_objTable, cHistoryTable).TableDB = m_dtObjPCHistoryTableData
			End If
			ReadOnFromStoredTable()
		End If

		_NEXT_STATE()
	End Sub

	''' <summary>
	''' The read starts at the stored table's index, its last record's (a dropped last row is read
	''' again), as the collect's starts at the index it stored: the table takes it before the
	''' controller's index, from which it counts the records to read.
	''' </summary>
	Protected Sub ReadOnFromStoredTable()
		' Index 0, meaning no stored rows, leaves the table object's own start index and record
		' count untouched.
		If m_intStoredTableIndex > 0 Then
			With CType(m_objTable, cHistoryTable)
				.PCTableIndex = m_intStoredTableIndex
				.TotalNofRecordsToComplete = 0
				.CurrentControllerTableIndex = m_intControllerIndex
			End With
		End If
	End Sub

	''' <summary>
	''' True when the database file for the current master signature exists; an I/O exception
	''' records GeneralError and answers False, which leads to a new database.
	''' </summary>
	Private Function DBMasterSignatureExist() As Boolean
		Try
			Return My.Computer.FileSystem.FileExists(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & ".xml")
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "DBMasterSignatureExist", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.GeneralError, strError)
			Return False
		End Try
	End Function

	''' <summary>
	''' Normal end: the table is shown only for a non-zero controller index, the table object is
	''' disposed, and the state returns to IDLE, which the dispatcher turns into the end event and
	''' FreeObject.
	''' </summary>
	Protected Overridable Sub EndOfProccess()
		If m_intControllerIndex > 0 Then
			m_objController.LoadHistoryTableOnScreen(m_objTable)
		End If

		Utilities.DisposeObject(m_objTable)

		EventManagerObj.Raise_Event(clsEventsManager.Events.HISTORY_TABLE_READ_DONE, Nothing)

		_IDLE_STATE()
	End Sub

	''' <summary>
	''' Does nothing in this class; the SAVE_COLLECT_RESULTS_TO_FILES state only does work through
	''' an override.
	''' </summary>
	Protected Overridable Sub SaveCollectResultsToTXTFiles()

	End Sub

	''' <summary>
	''' Called by the dispatcher once a run reaches IDLE, so the next GetTable reloads or rebuilds
	''' the database.
	''' </summary>
	Protected Sub FreeObject()
		If (Not m_dsObjPCHistoryTablesData Is Nothing) Then
			m_dsObjPCHistoryTablesData.Clear()
		End If
		Utilities.DisposeObject(m_dsObjPCHistoryTablesData)
		Utilities.DisposeObject(m_dtObjPCHistoryTablesProperty)
		Utilities.DisposeObject(m_dtObjPCHistoryTableData)

	End Sub

	''' <summary>
	''' A matching signature keeps the stored rows for reading on; a changed signature archives them
	''' and starts the table afresh in the same database.
	''' </summary>
	Private Sub HandleDBExist()
		LoadHistoryDatabaseFromFile()

		If CompareTableSignature() Then
			LoadTableData()
		Else
			Utilities.WriteLoggerFile("clsHistoryTableReadManager", "HandleDBExist", m_objController.ControlNumber, m_objTable.TableCmd, "The " & m_objTable.ToString & " table has a new signature that do not exist on the current database", 0, m_boolLogProcess, False, "", False, False)
			ResetTableDataInExistDatabase()
		End If
	End Sub

	''' <summary>
	''' Replaces the dataset with the file's contents and takes the requested table out of it into
	''' m_dtObjPCHistoryTableData, so LoadTableData finds it there rather than in the dataset.
	''' Errors are recorded and rethrown to ProcessHistoryPropertyTableReadResults, which aborts.
	''' </summary>
	Protected Overridable Sub LoadHistoryDatabaseFromFile()
		Try
			Utilities.DisposeObject(m_dsObjPCHistoryTablesData)
			m_dsObjPCHistoryTablesData = New DataSet()
			m_dsObjPCHistoryTablesData.ReadXml(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & ".xml")
			m_dtObjPCHistoryTablesProperty = m_dsObjPCHistoryTablesData.Tables("HistoryTablesProperties")
			If m_dsObjPCHistoryTablesData.Tables.Contains(m_strRequestedHistoryTable) Then
				m_dtObjPCHistoryTableData = m_dsObjPCHistoryTablesData.Tables(m_strRequestedHistoryTable)
				m_dsObjPCHistoryTablesData.Tables.Remove(m_strRequestedHistoryTable)
			End If
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "LoadTableDataAndPropertyFromFile", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.LoadHistoryDatabaseFromFileError, strError)
			Throw New System.Exception(ex.ToString())
		End Try
	End Sub

	''' <summary>
	''' Compares the stored signature of the requested table with the controller's. A table not yet
	''' listed gets a new property row with the current signature, with a creation time only if the
	''' file has that column, and counts as a match, as on the first read of a table in an existing
	''' file.
	''' </summary>
	Private Function CompareTableSignature() As Boolean
		Try

			Dim strSignature As String = ""
			If m_dtObjPCHistoryTablesProperty.Select("Name='" & m_strRequestedHistoryTable & "'").Length > 0 Then
				strSignature = m_dtObjPCHistoryTablesProperty.Select("Name='" & m_strRequestedHistoryTable & "'")(0)("Signature")
			Else
				If m_dtObjPCHistoryTablesProperty.Columns.Contains("CreationDate") Then
					m_dtObjPCHistoryTablesProperty.Rows.Add(m_strRequestedHistoryTable, m_strTableSignature, True, "", Now.ToString)
				Else
					m_dtObjPCHistoryTablesProperty.Rows.Add(m_strRequestedHistoryTable, m_strTableSignature, True, "")
				End If
				strSignature = m_strTableSignature
			End If

			If strSignature = m_strTableSignature Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "PCTableDBSignatureMatchControllerTableSignatue", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.GeneralError, strError)
			Throw New System.Exception(ex.ToString())
		End Try
	End Function

	''' <summary>
	''' For every table but "History Setup", records whether stored rows exist and the RecordIndex
	''' of the last one, which ReadOnFromStoredTable later hands to the table object. The flag is
	''' set before the last row may be dropped, so one stored row still sets it though the table
	''' then goes in empty.
	''' </summary>
	Private Sub LoadTableData()
		Try
			If m_dsObjPCHistoryTablesData.Tables.Contains(m_strRequestedHistoryTable) Then
				m_dtObjPCHistoryTableData = m_dsObjPCHistoryTablesData.Tables(m_strRequestedHistoryTable)
				m_dsObjPCHistoryTablesData.Tables.Remove(m_strRequestedHistoryTable)
			End If

			If Not m_dtObjPCHistoryTableData Is Nothing Then
				If m_strRequestedHistoryTable <> "History Setup" Then
					m_boolTableHasMoreThenOneRow = False
					If m_dtObjPCHistoryTableData.Rows.Count > 0 Then
						m_boolTableHasMoreThenOneRow = True
						m_intStoredTableIndex = m_dtObjPCHistoryTableData.Rows(m_dtObjPCHistoryTableData.Rows.Count - 1)("RecordIndex")
						' Apart from "Alarm" and "Event" tables, which read on after their index,
						' the last stored row is dropped before the data is handed to the table
						' object, as its table reads that record again. For example, 5 stored rows
						' go in as 4.
						If Not m_strRequestedHistoryTable.Contains("Alarm") And _
						Not m_strRequestedHistoryTable.Contains("Event") Then

							m_dtObjPCHistoryTableData.Rows.RemoveAt(m_dtObjPCHistoryTableData.Rows.Count - 1)

						End If
					End If
				End If
			End If


		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "LoadRequestedHistoryTableDataFromPC", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.LoadTableDataError, strError)
			Throw New System.Exception(ex.ToString())
		End Try
	End Sub

	''' <summary>
	''' An exception, e.g. no table object, records GeneralError and answers True, which sends
	''' PrepareHistoryTableObject to the related-table read.
	''' </summary>
	Protected Function CurrentHistoryTableHasRelatedTables() As Boolean
		Try
			Return m_objTable.RelatedObjects.Count > 0
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "TableRequireRelatedData", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.GeneralError, strError)
			Return True
		End Try

	End Function

	''' <summary>
	''' Archive before clearing: the archive writes m_dtObjPCHistoryTableData, which the clear then
	''' sets to Nothing.
	''' </summary>
	Private Sub ResetTableDataInExistDatabase()
		ArchiveOldSignatureData()
		ClearTableDataAndPropertyFromExistDatabase()
	End Sub

	''' <summary>
	''' Writes the stored rows to HistoryFolder\Archive\&lt;conn_type&gt;\&lt;master&gt;_&lt;table
	''' name&gt;_&lt;signature&gt;.xml, the signature being the one read from the property table
	''' object; with no stored rows nothing is written.
	''' </summary>
	Private Sub ArchiveOldSignatureData()
		Dim strSignature As String
		Try
			strSignature = CType(m_objTable, HistoryPropertyBaseTable).GetSignature(SignatureType.TABLE)

			Dim dtPCHistoryTableDataNow As DataTable = m_dtObjPCHistoryTableData
			If dtPCHistoryTableDataNow Is Nothing Then
				Exit Sub
			End If
			Utilities.WriteLoggerFile("clsHistoryTableReadManager", "SaveExistPCTableInArchive", m_objController.ControlNumber, m_objTable.TableCmd, "Archive the table " & m_objTable.ToString() & " old data ", 0, m_boolLogProcess, False, "", False, False)

			My.Computer.FileSystem.CreateDirectory(HistoryFolder & "Archive\" & config_set.global_set(config_set.comm_set.conn_type))
			dtPCHistoryTableDataNow.WriteXml(HistoryFolder & "Archive\" & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & "_" & m_objTable.TableName & "_" & strSignature & ".xml")
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "SaveExistPCTableInArchive", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.ArchivingDatabaseError, strError)
			Throw New System.Exception(ex.ToString())

		End Try
	End Sub

	''' <summary>
	''' Drops the table from the dataset and replaces its property row with one carrying the
	''' controller's signature, ReadRelatedTable True and empty RelatedData. The Select(...)(0) row
	''' exists because this runs only after CompareTableSignature found a row with a different
	''' signature.
	''' </summary>
	Private Sub ClearTableDataAndPropertyFromExistDatabase()
		Try
			Utilities.WriteLoggerFile("clsHistoryTableReadManager", "ClearPCHistoryTableDataAndProperty", m_objController.ControlNumber, m_objTable.TableCmd, "Clear the old data of the table from the current controller database", 0, m_boolLogProcess, False, "", False, False)
			If m_dsObjPCHistoryTablesData.Tables.Contains(m_strRequestedHistoryTable) Then
				m_dsObjPCHistoryTablesData.Tables.Remove(m_strRequestedHistoryTable)
			End If
			m_dtObjPCHistoryTableData = Nothing
			Dim tableRow As DataRow = m_dtObjPCHistoryTablesProperty.Select("Name='" & m_strRequestedHistoryTable & "'")(0)
			m_dtObjPCHistoryTablesProperty.Rows.Remove(tableRow)
			Dim drNew As DataRow = m_dtObjPCHistoryTablesProperty.NewRow()
			drNew("Signature") = m_strTableSignature
			drNew("ReadRelatedTable") = True
			drNew("RelatedData") = ""
			If m_dtObjPCHistoryTablesProperty.Columns.Contains("CreationDate") Then
				drNew("CreationDate") = Now.ToString
			End If
			drNew("Name") = m_strRequestedHistoryTable
			m_dtObjPCHistoryTablesProperty.Rows.Add(drNew)
			m_dsObjPCHistoryTablesData.Tables.Remove(m_dtObjPCHistoryTablesProperty.TableName)
			m_dsObjPCHistoryTablesData.Tables.Add(m_dtObjPCHistoryTablesProperty)
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "ClearPCHistoryTableDataAndProperty", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.ResetExistDatabaseError, strError)
			Throw New System.Exception(ex.ToString())
		End Try
	End Sub

	''' <summary>
	''' Gate for related-table data when SaveRelatedTableToDB is set; this base version always
	''' passes, and False aborts with RelatedTablesHistorySetupDiff.
	''' </summary>
	Protected Overridable Function CheckRelatedTableData() As Boolean
		Return True
	End Function

	''' <summary>
	''' Builds a fresh database with a property row for the requested table and a HouseInfo row
	''' (conn_type setting as farm name, controller number as HouseID, its NameItem as house name,
	''' remote fields empty). The file is written only when none exists; an existing file stays
	''' until SaveHistoryDB writes this dataset over it.
	''' </summary>
	Private Sub SetupNewDatabase()
		Dim dtPCHouseInfo As DataTable
		Dim strTableName As String = m_objTable.TableName
		Try
			Utilities.WriteLoggerFile("clsHistoryTableReadManager", "StartNewHouseHistoryDB", m_objController.ControlNumber, m_objTable.TableCmd, "Table Controller Index: " & CStr(m_intControllerIndex), 0, m_boolLogProcess, False, "", False, False)
			Utilities.DisposeObject(m_dsObjPCHistoryTablesData)
			m_dsObjPCHistoryTablesData = New DataSet()
			m_dtObjPCHistoryTablesProperty = New DataTable("HistoryTablesProperties")
			m_dtObjPCHistoryTablesProperty.Columns.AddRange(New DataColumn() {New DataColumn("Name", System.Type.GetType("System.String")), _
																		New DataColumn("Signature", System.Type.GetType("System.String")), _
																		New DataColumn("ReadRelatedTable", System.Type.GetType("System.Boolean")), _
																		New DataColumn("RelatedData", System.Type.GetType("System.String")), _
																		New DataColumn("CreationDate", System.Type.GetType("System.String"))})
			m_dtObjPCHistoryTablesProperty.Rows.Add(m_strRequestedHistoryTable, m_strTableSignature, True, "", Now.ToString)
			m_dsObjPCHistoryTablesData.Tables.Add(m_dtObjPCHistoryTablesProperty)

			dtPCHouseInfo = New DataTable("HouseInfo")
			dtPCHouseInfo.Columns.AddRange(New DataColumn() {New DataColumn("LocalFarmName", System.Type.GetType("System.String")), _
															 New DataColumn("CreationDate", System.Type.GetType("System.String")), _
															 New DataColumn("HouseID", System.Type.GetType("System.UInt16")), _
															 New DataColumn("HouseName", System.Type.GetType("System.String")), _
															 New DataColumn("RemoteFarmName", System.Type.GetType("System.String")), _
															 New DataColumn("RemoteFarmID", System.Type.GetType("System.String"))})
			dtPCHouseInfo.Rows.Add(config_set.global_set(config_set.comm_set.conn_type), Now.ToString, m_objController.ControlNumber, m_objController.NameItem, DBNull.Value, DBNull.Value)
			m_dsObjPCHistoryTablesData.Tables.Add(dtPCHouseInfo)

			If Not My.Computer.FileSystem.FileExists(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & ".xml") Then
				My.Computer.FileSystem.CreateDirectory(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type))
				m_dsObjPCHistoryTablesData.WriteXml(HistoryFolder & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & ".xml")
			End If
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "SetupNewDatabase", _
										   m_objController.ControlNumber, _
										   m_objTable.TableCmd, _
										   ex.ToString)

			SetError(HistorErrors.CreateNewDatabaseError, strError)
			Throw New System.Exception(ex.ToString())
		End Try


	End Sub

	''' <summary>
	''' With a "History View" table present, the count of "YES" cells (any case) in the setup's
	''' first row must equal the view's column count minus 1, e.g. 6 against a 7-column view keeps
	''' the view. A mismatch saves the whole dataset under the same file name in the Archive folder
	''' and drops the view. The old setup table is then removed for SaveHistoryDB to add the new
	''' one; an empty setup table throws on Rows(0), which SaveHistoryDB logs.
	''' </summary>
	Private Sub HandleHistorySetupTable(ByVal HistoryTableDB As DataTable)

		If m_dsObjPCHistoryTablesData.Tables.Contains("History View") Then
			Dim intRowSelectedCounter As Integer = 0
			For intColCounter As Integer = 0 To HistoryTableDB.Columns.Count - 1
				If HistoryTableDB.Rows(0)(intColCounter).ToString.ToUpper = "YES" Then
					intRowSelectedCounter += 1
				End If
			Next

			If intRowSelectedCounter <> m_dsObjPCHistoryTablesData.Tables("History View").Columns.Count - 1 Then
				Utilities.WriteLoggerFile("BasePlatinumController", "SaveHistoryDB", m_objController.ControlNumber, 0, "History Setup has being change and it is now different then the one exist in the DB. Save the old Setup in the archive and start a new saving. ", 0, True, False, "", False, True)
				My.Computer.FileSystem.CreateDirectory(HistoryFolder & "Archive\" & config_set.global_set(config_set.comm_set.conn_type))
				m_dsObjPCHistoryTablesData.WriteXml(HistoryFolder & "Archive\" & config_set.global_set(config_set.comm_set.conn_type) & "\" & m_strControllerDBMasterSignature & ".xml")
				m_dsObjPCHistoryTablesData.Tables.Remove("History View")
			End If
		End If
		m_dsObjPCHistoryTablesData.Tables.Remove(HistoryTableDB.TableName)

	End Sub

	''' <summary>
	''' Background thread for one block; the state set here matches what RunThread already set, and
	''' success moves it on to READING_CONTROLLER_HISTORY_TABLE_BLOCK_DONE.
	''' </summary>
	Private Sub ReadHistoryTableBlockOfData()
		Try
			m_enumState = HistoryProcessStates.READING_CONTROLLER_HISTORY_TABLE_BLOCK

			If m_objTable.ReadData(m_objController.ControlNumber, 0US) Then
				_NEXT_STATE()
			Else
				SetError(HistorErrors.HistoryTableReadFailed, "")
				_ABORT_PROCESS()
			End If
		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "HistoryTableReadManager", _
										   "ReadHistoryTableBlockOfData", _
										   m_objController.ControlNumber, _
										   vbCrLf, _
										   ex.ToString)

			SetError(HistorErrors.HistoryTableReadError, strError)
			_ABORT_PROCESS()
		End Try
	End Sub

	''' <summary>
	''' Hands the received block to the table object. When it reports the read complete, a collect
	''' manager gets 100 percent progress (array {0, 100}) and the state goes 13 to
	''' WAIT_FOR_SAVING_DATA_TO_COMPLETE (14); otherwise back to
	''' START_READ_CONTROLLER_HISTORY_TABLE_BLOCK for the next block.
	''' </summary>
	Private Sub ProcessReceivedBlockOfData()
		Try
			CType(m_objTable, cHistoryTable).ProcessReceivedBlockOfData()

			Dim intProgress(1) As Integer
			intProgress(0) = 0
			intProgress(1) = 100

			If CType(m_objTable, cHistoryTable).DoneReadProcess() Then
				If TypeOf Me Is clsHistoryCollectManager Then
					EventManagerObj.Raise_Event(clsEventsManager.Events.READ_PROGRESS_CHANGE, intProgress)
				End If

				If TypeOf Me Is clsHistoryCollectManager Then
					EventManagerObj.Raise_Event(clsEventsManager.Events.CONTROLLER_DB_PROPERTY_READ_START, Nothing)
				End If

				_NEXT_STATE()
			Else
				_GET_NEXT_BLOCK()
			End If

		Catch ex As Exception
			Dim strError As String = String.Format("{0}{2}{1}," & _
										   "{0}{3}{1}," & _
										   "{0}{4}{1}," & _
										   "{0}{5}{1}," & _
										   "{0}{6}{1}", _
										   "[", _
										   "]", _
										   "clsHistoryTableReadManager", _
										   "ProcessReceivedBlockOfData", _
										   m_objController.ControlNumber, _
										   vbCrLf, _
										   ex.ToString)

			SetError(HistorErrors.HistoryTableBlockProcessingError, strError)
			_ABORT_PROCESS()
		End Try

	End Sub

	''' <summary>
	''' Polled each tick until the table object reports its saving done, then END_OF_PROCESS.
	''' </summary>
	Private Sub WaitForSaveDataToFinish()
		If CType(m_objTable, cHistoryTable).DoneSavingData() Then
			_PROCESS_FINISHED()
		End If
	End Sub

	''' <summary>
	''' True for a controller whose master signature is "EMPTY", except the cControl_403 type; such
	''' controllers skip the XML file lookup, the signature checks and the related-table copy.
	''' </summary>
	Protected Function OldControllerHistoryBL() As Boolean
		Return m_strControllerDBMasterSignature = "EMPTY" And _
			m_objController.GetType().Name <> "cControl_403"
	End Function

#End Region

	''' <summary>
	''' Overridable hook through which PrepareHistoryTableObject gets the history table object from
	''' the controller.
	''' </summary>
	Protected Overridable Sub SetReferenceToHistoryCommand()

		m_objController.SetReferenceToHistoryCommand(m_objTable, m_strRequestedHistoryTable)

	End Sub

	''' <summary>
	''' Picks how an aborted read ends. Stored rows exist: finish normally with them and no message.
	''' The table object holds received rows: show the last error or the no-data text, stop the
	''' table and wait for its saving. Neither: show the message and finish. Tables whose type name
	''' contains "SiloEvents" get no message box.
	''' </summary>
	Protected Overridable Sub HandleAbortState()

		If m_boolTableHasMoreThenOneRow Then
			_PROCESS_FINISHED()
		ElseIf SomeDataReceivedFromController() Then
			If m_objTable Is Nothing OrElse Not m_objTable.GetType().Name.Contains("SiloEvents") Then
				If m_listObjErrors.Count = 0 Then
					MessageBox.Show(Language("COMMON_NoDataToDisplay"), My.Application.Info.ProductName)
				Else
					MessageBox.Show(m_listObjErrors(m_listObjErrors.Count - 1).ErrorDescription, My.Application.Info.ProductName)
				End If
			End If

			CType(m_objTable, cHistoryTable).StopProcess()
			_WAIT_FOR_SAVING_DATA_TO_COMPLETE()
		Else
			If m_listObjErrors.Count = 0 Then
				If m_objTable Is Nothing OrElse Not m_objTable.GetType().Name.Contains("SiloEvents") Then
					MessageBox.Show(Language("COMMON_NoDataToDisplay"), My.Application.Info.ProductName)
				End If
				_IDLE_STATE()
			Else
				If m_objTable Is Nothing OrElse Not m_objTable.GetType().Name.Contains("SiloEvents") Then
					MessageBox.Show(m_listObjErrors(m_listObjErrors.Count - 1).ErrorDescription, My.Application.Info.ProductName)
				End If
			End If
			_PROCESS_FINISHED()
		End If

		If m_enumState <> HistoryProcessStates.END_OF_PROCESS And m_enumState <> HistoryProcessStates.WAIT_FOR_SAVING_DATA_TO_COMPLETE Then
			EventManagerObj.Raise_Event(clsEventsManager.Events.HISTORY_TABLE_READ_DONE, Nothing)
		End If
	End Sub

	''' <summary>
	''' Any exception, such as a missing table object or one that isn't a cHistoryTable, counts as
	''' no data; old controllers never count as having data.
	''' </summary>
	Private Function SomeDataReceivedFromController() As Boolean
		Dim boolRes As Boolean = False

		Try
			If OldControllerHistoryBL() Then
				Return False
			ElseIf CType(m_objTable, cHistoryTable).TableDB.Rows.Count > 0 Then
				Return True
			Else
				Return False
			End If

		Catch ex As Exception
			Return False
		End Try

		Return boolRes
	End Function

#Region "Other"

	''' <summary>
	''' AdvancedState moves the state to the matching READING_* value before the thread starts, so
	''' the next tick waits instead of starting a second thread; the thread's own _NEXT_STATE then
	''' reaches the DONE value. Background threads don't keep the process alive on exit.
	''' </summary>
	Protected Sub RunThread(ByVal ThreadSub As System.Threading.ThreadStart, Optional ByVal AdvancedState As Boolean = True)
		If AdvancedState Then
			_NEXT_STATE()
		End If
		Dim t As New Threading.Thread(ThreadSub)
		t.IsBackground = True
		t.Start()
	End Sub

	''' <summary>
	''' Relies on the enum order, e.g. READING_CONTROLLER_HISTORY_TABLE_BLOCK (12) + 1 =
	''' READING_CONTROLLER_HISTORY_TABLE_BLOCK_DONE (13).
	''' </summary>
	Protected Sub _NEXT_STATE()
		m_enumState += 1
	End Sub

	Protected Sub _LOAD_DATABASE()
		m_enumState = HistoryProcessStates.LOAD_DATABASE_TO_TABLE_OBJECT
	End Sub

	Protected Sub _READ_RELATED_TABLES()
		m_enumState = HistoryProcessStates.START_READ_CONTROLLER_HISTORY_RELATED_TABLE
	End Sub

	''' <summary>
	''' Only raises the flag; the state changes at the end of the current tick, so code after this
	''' call in the same method still runs.
	''' </summary>
	Protected Sub _ABORT_PROCESS()
		m_boolAbortProcess = True
	End Sub

	Protected Sub _WAIT_FOR_SAVING_DATA_TO_COMPLETE()
		m_enumState = HistoryProcessStates.WAIT_FOR_SAVING_DATA_TO_COMPLETE
	End Sub

	Protected Sub _GET_NEXT_BLOCK()
		m_enumState = HistoryProcessStates.START_READ_CONTROLLER_HISTORY_TABLE_BLOCK
	End Sub

	Protected Sub _PROCESS_FINISHED()
		m_enumState = HistoryProcessStates.END_OF_PROCESS
	End Sub

	Protected Sub _START_PROCESS()
		m_enumState = HistoryProcessStates.START_PROCESS
	End Sub

	Protected Sub _IDLE_STATE()
		m_enumState = HistoryProcessStates.IDLE
	End Sub

	Protected Sub _SAVE_COLLECT_TO_FILES_STATE()
		m_enumState = HistoryProcessStates.SAVE_COLLECT_RESULTS_TO_FILES
	End Sub

	''' <summary>
	''' Records an error for the user with the state at the time and the controller index. The user
	''' text comes from the language key COMMON_COLLEC_ERROR_MSG_&lt;code&gt; with each "$" replaced
	''' by the table's language name and a space; e.g. PropertyTableMissingIndex uses
	''' COMMON_COLLEC_ERROR_MSG_PropertyTableMissingIndex.
	''' </summary>
	Protected Sub SetError(ByVal ErrorCode As HistorErrors, Optional ByVal ErrorDescription As String = "")
		Dim err As HistoryErrorObject
		err = New HistoryErrorObject
		err.CollectState = m_enumState.ToString
		err.ErrorCode = ErrorCode
		err.ErrorDescription = Language("COMMON_COLLEC_ERROR_MSG_" & ErrorCode.ToString).ToString.Replace("$", m_strRequestedHistoryTableLangauge & " ")
		err.HouseID = CInt(m_intControllerIndex)
		If Not m_objController Is Nothing Then
			err.HouseName = m_objController.NameItem
		End If
		err.Table = m_strRequestedHistoryTable
		m_listObjErrors.Add(err)
		' Only the passed technical detail goes to the error file, not the translated text.
		Utilities.WriteErrorToFile("", "", 0, 0, ErrorDescription, 0, False, "", False)
	End Sub

#End Region

End Class
