' Collects a house's history tables into a per-house collect database, then writes them to text
' and Excel files. StartCollecting derives the target folder and file name, opens or creates the
' collect DB, picks the old or new route, and starts a thread that steps the inherited state
' machine until IDLE. The overrides take tables in list order: point at one, load its stored rows,
' merge the read rows into the collect DB and the XML history dataset, then advance. An abort
' request makes EndOfProccess go IDLE; each Excel save completes later through an event matched by
' workbook path.
Imports System.IO
Imports System.Text
Imports FarmNet.clsCollectExcelFilesManager
Imports DalnoMex
Imports DalnoMex.clsEventsManager
Imports SolnoLio

Public Class clsHistoryCollectManager
    Inherits clsHistoryTableReadManager
    Implements IDisposable

    Private m_objCollectDataBase As cVelvonoDB 'Special DB for collect that store only specific data
    Private m_dtInfoData As DataTable
    Private m_enumColletMode As CollectMode
    Private m_listObjCollectTables As List(Of Object)
    Private m_strCollectTargetFolder As String
    Private m_strCollectResultDBFileName As String
    ''' <summary>
    ''' Position in m_listObjCollectTables of the table being collected; StartProcess sets it to 0
    ''' and EndOfProccess advances it by one per finished table.
    ''' </summary>
    Private m_intCurrentCollectedTableIndex As Integer
    Private m_enumActiveLangauge As Lang
    ''' <summary>
    ''' Set by HandleAbortState after it has already merged the partial table, so EndOfProccess
    ''' skips its own UpdateCollectDB once for that table and clears the flag.
    ''' </summary>
    Private m_boolCollectProcessAborted As Boolean
    Private m_intNumberOfRowsBeforeCollect As SortedList(Of String, Integer)
    Private m_objDatasetExcelTables As DataSet
    Private m_strTargetExcelFile As String
    ''' <summary>
    ''' Set by HandleAbortCollectingRequest; unlike m_boolCollectProcessAborted it makes
    ''' EndOfProccess stop the whole collect and go IDLE without merging anything more.
    ''' </summary>
    Private m_boolAbortCollectProcess As Boolean
    Private m_boolOldHistoryControllersBL As Boolean = True 'Signals whether the controller type requires old type history view display
    Private m_objCollectPreferences As CollectPreferences
    ''' <summary>
    ''' Makes LoadHistoryDatabaseFromFile read the XML history file at most once per collect;
    ''' StartCollecting clears it after the collect DB is prepared.
    ''' </summary>
    Private m_objDatabaseLoaded As Boolean = False
    ''' <summary>
    ''' Farm folder name used under both the history folder and the collect target folder; only the
    ''' Boolean constructor reads it from configuration.
    ''' </summary>
    Private m_strFarmName As String

    Private WithEvents m_objCollectExcelFilesManager As clsCollectExcelFilesManager
    ''' <summary>
    ''' Maps a controller's ControlNumber to the workbook path last queued for it, so the completion
    ''' handler can name the house; every access is under m_objExcelSync.
    ''' </summary>
    Private m_listStrEXCELTask As Dictionary(Of Integer, String)

    Private m_intTotalRows As Integer
    Private m_intSvaedRowCounter As Integer
    Private m_intProgressBarValue As Integer

    ''' <summary>
    ''' Lock object pairing the write in SaveCollectResultsToTXTFiles with the lookup in
    ''' HandleSavingToEXCELComplete.
    ''' </summary>
    Private m_objExcelSync As New Object

    ''' <summary>
    ''' Leaves the timer, the farm name, the Excel manager, the task map and both event handlers
    ''' unset; only the Boolean constructor sets these up.
    ''' </summary>
    Public Sub New() 'Public constructor function
    End Sub

    Public Sub New(ByVal LogTheProcess As Boolean) 'Public constructor function

        ' The timer is stopped and the state set to IDLE, so nothing runs until StartCollecting
        ' moves the machine to its start state.
        Call m_objManagerTimer.Stop()
        m_objManagerTimer.Interval = 100
        Call _IDLE_STATE()

        m_boolLogProcess = LogTheProcess

        m_intNumberOfRowsBeforeCollect = New SortedList(Of String, Integer)

        m_strFarmName = config_set.global_set(config_set.comm_set.conn_type)
        m_objCollectExcelFilesManager = New clsCollectExcelFilesManager
        m_listStrEXCELTask = New Dictionary(Of Integer, String)

        ' Both handlers are attached here only; Dispose removes the abort handler.
        AddHandler m_objCollectExcelFilesManager.SavingEXCELComplete, AddressOf HandleSavingToEXCELComplete
        AddHandler EventManagerObj.AbortCollectingProcess, AddressOf HandleAbortCollectingRequest

    End Sub

    ''' <summary>
    ''' The error list is the whole collect's (every house's): the site makes a manager a collect.
    ''' </summary>
    Public ReadOnly Property ErrorExist() As Boolean
        Get
            If m_listObjErrors.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ''' <summary>
    ''' The live list is returned, not a copy.
    ''' </summary>
    Public ReadOnly Property Errors() As List(Of HistoryErrorObject)
        Get
            Return m_listObjErrors
        End Get
    End Property

    ''' <summary>
    ''' Runs on the caller's thread up to RunThread; all later work runs on the collect thread. The
    ''' order matters: the folder and file name must be set before PrepareDBForCollect opens the DB,
    ''' and the route flag PrepareDBForCollect sets must be known before
    ''' UpdateCollectedTablesObjectsWithDBIndexes runs. Table list items are used late-bound through
    ''' TableName, TableCmd and PCTableIndex.
    ''' </summary>
    Public Sub StartCollecting(controllerBeingCollected As cController, _
                               CollectTableList As List(Of Object), _
                               InfoData As DataTable, _
                               CollectPreferences As CollectPreferences, _
                               Optional ByVal ActiveLangauge As Lang = Lang.ENGLISH, _
                               Optional ByVal AutoCollectMode As Boolean = False)
        'Start the process of collecting power point table,
        'the user select the properties and history tables and 
        'import it to DB to store and manipulate

        m_objController = controllerBeingCollected
        m_objCollectPreferences = CollectPreferences
        m_enumActiveLangauge = ActiveLangauge

        m_enumColletMode = CollectMode.MANUAL
        If (AutoCollectMode) Then
            m_enumColletMode = CollectMode.AUTO
        End If

        ' A copy is renamed so the caller's table keeps its name; HouseGeneralInfo is the table
        ' name CreateNewCollectDB stores and UpdateInfoTable updates.
        m_dtInfoData = InfoData.Copy
        m_dtInfoData.TableName = "HouseGeneralInfo"

        WriteLoggerFile("HistoryCollectManager", "StartCollecting", m_objController.ControlNumber, , _
                        "START THE PROCESS OF COLLECTING TABLES (Collect Mode is " & m_enumColletMode.ToString & "): ", , True, True, , , True)

        m_listObjCollectTables = CollectTableList

        ' With an empty list nothing starts: no thread runs and
        ' CollectDone is not raised. StartProcess also depends on item 0 existing.
        If m_listObjCollectTables.Count = 0 Then Exit Sub

        ' Cleared before the run so an abort flag left from an earlier collect on this instance
        ' does not end this one at its first EndOfProccess.
        m_boolAbortCollectProcess = False

        Call _START_PROCESS()
        m_enumPreviousState = m_enumState
        ' An empty CollectTargetFolder sets the state to IDLE here, so the thread started below
        ' leaves its loop at the first check and raises CollectDone at once.
        Call SetCollcetTargetFolderAndFileName()

        Call PrepareDBForCollect()
        ' Cleared after PrepareDBForCollect, so the first LoadHistoryDatabaseFromFile call of this
        ' collect reads the XML file and replaces whatever dataset LoadLastCollectedDB may have
        ' filled.
        m_objDatabaseLoaded = False
        ' Has effect on the old route only: each stored TableIndex above 0 becomes the matching
        ' table object's PCTableIndex.
        Call UpdateCollectedTablesObjectsWithDBIndexes()

        ' The thread is started last, once all collect state is in place. It starts at
        ' START_PROCESS, so StartProcess points the collect at this house's first table.
        Call RunThread(AddressOf CollectProcessThread, False)
    End Sub

    ''' <summary>
    ''' Replaces the same-named table in the history dataset with a copy of the given one and writes
    ''' the whole dataset to the farm's XML file, the file LoadHistoryDatabaseFromFile reads.
    ''' Nothing is logged and ignored; write errors are logged, not thrown.
    ''' </summary>
    Public Overrides Sub SaveHistoryDB(ByVal HistoryTableDB As DataTable)

        If HistoryTableDB Is Nothing Then
            If m_objController IsNot Nothing Then
                WriteErrorToFile("clsHistoryTableReadManager", "SaveHistoryDB", m_objController.ControlNumber, _
                                 , "The Data base is empty")
            End If
            Exit Sub
        End If

        Try
            If m_objController IsNot Nothing Then
                WriteLoggerFile("clsHistoryTableReadManager", "SaveHistoryDB", m_objController.ControlNumber, _
                                , "Save table data (Number rows to save: " & HistoryTableDB.Rows.Count.ToString() + ")", , m_boolLogProcess)
            End If


            ' Removing first keeps one table per name, since DataSet.Tables.Add throws on a
            ' duplicate name.
            If m_dsObjPCHistoryTablesData.Tables.Contains(HistoryTableDB.TableName) Then
                m_dsObjPCHistoryTablesData.Tables.Remove(HistoryTableDB.TableName)
            End If
            m_dsObjPCHistoryTablesData.Tables.Add(HistoryTableDB.Copy)

            ' CreateDirectory leaves an existing folder as it is, so it can run on every save.
            My.Computer.FileSystem.CreateDirectory(HistoryFolder & m_strFarmName)
            m_dsObjPCHistoryTablesData.WriteXml(HistoryFolder & m_strFarmName & "\" & m_strControllerDBMasterSignature & ".xml")
        Catch ex As Exception
            If m_objController IsNot Nothing Then
                WriteErrorToFile("clsHistoryTableReadManager", "SaveHistoryDB", m_objController.ControlNumber, _
                                 , ex.ToString())
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Lets outside code record an error on this collect; CType to an enum does not check the
    ''' range, so the integer must already be a HistorErrors value.
    ''' </summary>
    Public Sub SetCollectError(ByVal ErrCode As Integer, ByVal ErrDescription As String)
        Call SetError(CType(ErrCode, HistorErrors), ErrDescription)
    End Sub

    ''' <summary>
    ''' Body of the collect thread: one state machine step per pass with a configured pause between
    ''' passes. The loop ends only when a step sets IDLE (the final save, an external abort, or an
    ''' empty target folder), and CollectDone carrying the ControlNumber is raised once it ends.
    ''' </summary>
    Private Sub CollectProcessThread()

        While (m_enumState <> HistoryProcessStates.IDLE)
            Call HistoryTableReadProcessStateMachine()
            Threading.Thread.Sleep(config_set.Preferences_set.general_set.CollectThreadSleepTime)
        End While

        WriteLoggerFile("HistoryCollectManager", "CollectProcessThread", m_objController.ControlNumber, _
                        , vbTab & vbTab & "END THE PROCESS OF COLLECTING TABLES - Notify the caller!", , True, True)

        EventManagerObj.Raise_Event(Events.CollectDone, m_objController.ControlNumber)

    End Sub

    ''' <summary>
    ''' First step of the machine. StartCollecting starts the machine only when the list has items,
    ''' so item 0 exists here; _NEXT_STATE hands on to the base sequence.
    ''' </summary>
    Protected Overrides Sub StartProcess()

        'Notify the UI that started the collect process
        m_intCurrentCollectedTableIndex = 0
        m_boolCollectProcessAborted = False
        m_strRequestedHistoryTable = m_listObjCollectTables(0).TableName

        Call EventManagerObj.Raise_Event(clsEventsManager.Events.CloseCollectBox)

        WriteLoggerFile("HistoryCollectManager", "StartProcess", m_objController.ControlNumber, _
                        m_listObjCollectTables(0).TableCmd, _
                        "START PROCESS OF COLLECTING TABLE: " & m_strRequestedHistoryTable, , True, True)

        Call _NEXT_STATE()

    End Sub

    ''' <summary>
    ''' Chooses the next state after pointing at the table: tables with related tables go to reading
    ''' those first, others straight to loading their stored data.
    ''' </summary>
    Protected Overrides Sub PrepareHistoryTableObject()

        Call SetReferenceToHistoryCommand()

        If CurrentHistoryTableHasRelatedTables() Then
            Call _READ_RELATED_TABLES()
        Else
            Call _LOAD_DATABASE()
        End If

        WriteLoggerFile("HistoryCollectManager", "PrepareHistoryTableObject", m_objController.ControlNumber, _
                        m_objTable.TableCmd, "Set pointer to: " & m_objTable.TableName, , True, True)

    End Sub

    Protected Overrides Sub LoadDataBaseToTableObject()

        ' A table the collect DB holds is read on from the index the DB stored (the old route,
        ' UpdateCollectedTablesObjectsWithDBIndexes) or the history file's (the new one), so the
        ' stored rows after the DB's last ones (read on screen since) are read again: the table takes
        ' the stored rows before them, and the history file's start is a record earlier for each.
        ' An exit during the collect disposes the collect DB (Dispose) while this thread runs on.
        Try
            If m_objCollectDataBase.TableExist(m_objTable.TableName) AndAlso m_dtObjPCHistoryTableData IsNot Nothing Then
                ' Highest RecordIndex in the collect DB's copy of the table, 0 when it has none.
                ' Example: stored indexes 5, 7 and 6 give 7, and each in-memory row above 7 is
                ' removed with m_intStoredTableIndex lowered by one per row.
                Dim dblLastCollected As Double = m_objCollectDataBase.GetOneColumnDataFromTable(m_objTable.TableName, "RecordIndex", 0, 0, True).Select(Function(v) Val(v)).DefaultIfEmpty(0).Max()
                ' ToList takes a snapshot, so rows can be removed from the table while the loop
                ' runs.
                For Each drStored As DataRow In m_dtObjPCHistoryTableData.Rows.Cast(Of DataRow)().Where(Function(r) Val(r("RecordIndex")) > dblLastCollected).ToList()
                    m_dtObjPCHistoryTableData.Rows.Remove(drStored)
                    m_intStoredTableIndex -= 1
                Next
            End If
            CType(m_objTable, cHistoryTable).TableDB = m_dtObjPCHistoryTableData
            ' A table the collect DB lacks is made of the whole table (UpdateCollectDB), stored rows and
            ' all, so its read starts after them as a history opened on screen does; on the new route a
            ' table the DB holds reads on from the house's history file too. An old controller's
            ' table (no master signature, nothing stored) on the new route reads on from the index the
            ' collect DB stored, as UpdateCollectedTablesObjectsWithDBIndexes gives it on the old route.
            If Not m_objCollectDataBase.TableExist(m_objTable.TableName) Then
                ReadOnFromStoredTable()
            ElseIf Not m_boolOldHistoryControllersBL Then
                ' Val of the empty result GetParamFromDT gives for a missing row is 0, so a table
                ' with no TabelsIndexes row reads on from index 0.
                If OldControllerHistoryBL() Then m_intStoredTableIndex = Val(GetParamFromDT("TableIndex", m_objCollectDataBase.GetTable("TabelsIndexes"), "TableCommandID = '" & m_objTable.TableCmd & "'"))
                ReadOnFromStoredTable()
            End If
        Catch ex As Exception
            ' The failure is only logged and the step still moves on, so the table is read with
            ' whatever TableDB it holds at that point.
            WriteErrorToFile("HistoryCollectManager", "LoadDataBaseToTableObject", CByte(0), , ex.ToString)
        End Try

        ' Records this table's column names per language in TabelsColumnsLanguages through
        ' AddTableColumnLanguageNames.
        If CType(m_objTable, cHistoryTable).TableLanguagesColumn IsNot Nothing Then
            Call AddTableColumnLanguageNames(CType(m_objTable, cHistoryTable).TableLanguagesColumn)
        End If

        Call _NEXT_STATE()


    End Sub

    ''' <summary>
    ''' Ends one table and picks the next. An external abort goes IDLE without saving; after
    ''' HandleAbortState the save already happened and is skipped; otherwise the table is merged
    ''' into the collect DB. Example with three tables: index 0 moves to 1, then to 2, and at 2 the
    ''' collect moves to the save-to-files state.
    ''' </summary>
    Protected Overrides Sub EndOfProccess()

        'SaveCollectResults To Controllers ( Mgr ) databases 
        If m_boolAbortCollectProcess Then
            m_boolAbortCollectProcess = False
            Call _IDLE_STATE()
            Exit Sub
        End If

        EventManagerObj.Raise_Event(Events.CollectUpdateTable, m_objTable.TableName & "," & m_objTable.TableLangaugeName)

        If Not m_boolCollectProcessAborted Then
            Call UpdateCollectDB()
        Else
            m_boolCollectProcessAborted = False
        End If

        If (m_intCurrentCollectedTableIndex < (m_listObjCollectTables.Count - 1)) Then
            m_intCurrentCollectedTableIndex += 1
            m_objTable = CType(m_listObjCollectTables(m_intCurrentCollectedTableIndex), cTable)
            m_strRequestedHistoryTable = m_objTable.TableName
            m_strRequestedHistoryTableLangauge = m_objTable.TableLangaugeName
            EventManagerObj.Raise_Event(Events.CollectStartTable, m_objTable.TableName & "," & m_objTable.TableLangaugeName)
            WriteLoggerFile("HistoryCollectManager", "EndOfProccess", m_objController.ControlNumber, _
                            m_objTable.TableCmd, "Set pointer to Next table: " & m_objTable.TableName, , True, True)
            ' Set directly, looping the machine back to the property-reading state for the table
            ' just selected.
            m_enumState = HistoryProcessStates.START_READ_CONTROLLER_DB_PROPERTY
        Else
            Call _SAVE_COLLECT_TO_FILES_STATE()
        End If

    End Sub

    ''' <summary>
    ''' Merges what has been read so far and marks it, so the following EndOfProccess does not merge
    ''' the same table a second time.
    ''' </summary>
    Protected Overrides Sub HandleAbortState()
        m_boolCollectProcessAborted = True
        m_enumState = HistoryProcessStates.END_OF_PROCESS
        Call UpdateCollectDB()

    End Sub

    ''' <summary>
    ''' Runs after the last table: gathers every collected table from the collect DB, writes text
    ''' files when chosen, and queues one workbook per house with the Excel manager, whose save ends
    ''' later in HandleSavingToEXCELComplete. Errors go to SetError, and the state goes IDLE either
    ''' way, which ends the collect thread loop.
    ''' </summary>
    Protected Overrides Sub SaveCollectResultsToTXTFiles()

        WriteLoggerFile("HistoryCollectManager", "SaveCollectResultsToTXTFiles", m_objController.ControlNumber, , _
                        " Save Collect To files", , True, True, , , True)

        Dim objDatasetCollectedTable As New DataSet

        Try
            For index = 0 To m_listObjCollectTables.Count - 1
                ' Each table as the collect DB holds it: the earlier collects' rows and this one's
                ' (the text file and the Excel sheet are written from the whole table). Tables that
                ' never reached the DB are left out of both outputs.
                Dim dtCollected As DataTable = m_objCollectDataBase.GetTable(m_listObjCollectTables(index).TableName)
                If dtCollected IsNot Nothing Then
                    ' The copy is taken before SaveCollectResultsToASCII runs. That call removes
                    ' the RecordIndex column from the table it gets, so the Excel dataset keeps
                    ' RecordIndex.
                    objDatasetCollectedTable.Tables.Add(dtCollected.Copy)
                    If (m_objCollectPreferences.CollectToAscii) Then
                        Call SaveCollectResultsToASCII(dtCollected)
                    End If
                End If
            Next

            If (m_objCollectPreferences.CollectToExcel) Then
                ' Kept for the completion handler, which runs after this method has returned, when
                ' the collect may have moved on to the next house: the house of each workbook.
                ' The workbook the manager saves and names again in its completion event.
                Dim strExcelFile As String = Me.m_strCollectTargetFolder & "EXCEL_Files\" & Me.m_strCollectResultDBFileName & ".xlsx"
                SyncLock m_objExcelSync
                    ' Keyed by ControlNumber, so a later collect of the same house overwrites its
                    ' entry; the handler finds the house by matching the file path.
                    m_listStrEXCELTask(m_objController.ControlNumber) = strExcelFile
                End SyncLock
                ' The message has the form EXCEL;control number;workbook path; with a trailing
                ' semicolon, the same form the completion handler raises.
                Call EventManagerObj.Raise_Event(Events.Collect_ProgressBarStartCollectToExcel, "EXCEL;" & m_objController.ControlNumber & ";" & _
                                     Me.m_strCollectTargetFolder & "EXCEL_Files\" & Me.m_strCollectResultDBFileName & ".xlsx;")

                If Not Directory.Exists(Me.m_strCollectTargetFolder & "EXCEL_Files") Then My.Computer.FileSystem.CreateDirectory(Me.m_strCollectTargetFolder & "EXCEL_Files")
                Me.m_objCollectExcelFilesManager.AddCollectResultForSaving(strExcelFile, objDatasetCollectedTable)
            End If
        Catch ex As Exception
            ' The message puts the class, the method, the control number, a line break and the
            ' exception text each in square brackets, separated by commas.
            Dim ErrMsg As String = String.Format("{0}{2}{1},{0}{3}{1},{0}{4}{1},{0}{5}{1},{0}{6}{1}", _
                                                 "[", _
                                                 "]", _
                                                 "HistoryCollectManager", _
                                                 "SaveCollectResultsToTXTFiles", _
                                                 m_objController.ControlNumber, _
                                                 vbNewLine, _
                                                 ex.ToString())
            SetError(HistorErrors.GeneralSaveCollectResultsToFilesError, ErrMsg)
        End Try

        Call _IDLE_STATE()
    End Sub

    ''' <summary>
    ''' Builds the target folder and the collect file name from the info table; both feed
    ''' PrepareDBForCollect and the text and Excel paths.
    ''' </summary>
    Private Sub SetCollcetTargetFolderAndFileName()

        m_strCollectTargetFolder = GetParamFromDT("CollectTargetFolder", m_dtInfoData)

        If (m_strCollectTargetFolder = "") Then
            m_enumState = HistoryProcessStates.IDLE
            Exit Sub
        End If

        ' Each name is the localized label from the Language lookup, an underscore and the value
        ' from the info table.
        Dim FlockName As String = (Language("COMMON_Flock1") & "_") & GetParamFromDT("FlockNumber", m_dtInfoData)
        Dim HouseName As String = Language("COMMON_House") & "_" & GetParamFromDT("HouseName", m_dtInfoData)

        Call SetCollectTargetFolder(FlockName, HouseName)
        Call SetCollectDBFileName(FlockName, HouseName)

    End Sub

    ''' <summary>
    ''' Example with folder C:\Data, farm F, flock Flock_3 and house House_2: the first branch gives
    ''' C:\Data\F\Flock_3\House_2\. A folder already holding \F\ gets only what it lacks: flock and
    ''' house when \Flock_3\ is missing, the house alone when only \House_2\ is missing. These
    ''' checks need a backslash after the name, so a folder ending in \House_2 still gets \House_2
    ''' appended.
    ''' </summary>
    Private Sub SetCollectTargetFolder(ByVal FlockNumber As String, ByVal HouseName As String)
        '
        'Description:       Set the directory that will be created to store the info
        '
        'Parameters:        Flock name and house name
        '
        'Returns:           None
        '

        'C:\FarmNet\Farm Name\FlockNumber\HouseName
        If (Not m_strCollectTargetFolder.Contains("\" & m_strFarmName & "\")) Then
            'when come from the service new option is "C:\Farmet\HouseInfoFoleder"
            m_strCollectTargetFolder &= "\" & m_strFarmName & "\" & FlockNumber & "\" & HouseName
        ElseIf (Environment.UserName = m_strFarmName) Then
            ' When the Windows user name equals the farm name, the flock and house checks below
            ' are skipped, and farm, flock and house are appended only when this Split gives
            ' exactly two parts.
            If (m_strCollectTargetFolder.Split(m_strFarmName).Length = 2) Then 'if we run from server the user name may not be the farm name, in this case ther must be F:\Farm\FarmName\Flock\House
                m_strCollectTargetFolder &= "\" & m_strFarmName & "\" & FlockNumber & "\" & HouseName
            End If
        ElseIf (Not m_strCollectTargetFolder.Contains("\" & FlockNumber & "\")) Then
            m_strCollectTargetFolder &= "\" & FlockNumber & "\" & HouseName
        ElseIf (Not m_strCollectTargetFolder.Contains("\" & HouseName & "\")) Then
            m_strCollectTargetFolder &= "\" & HouseName
        End If

        ' Ensures a trailing backslash, since every later path is built by appending a name
        ' straight onto this folder.
        If (m_strCollectTargetFolder.LastIndexOf("\") <> (m_strCollectTargetFolder.Length - 1)) Then _
            m_strCollectTargetFolder &= "\"

        WriteLoggerFile("HistoryCollectManager", "SetCollectTargetFolder", m_objController.ControlNumber, _
                        , "Set DB folder to: " & m_strCollectTargetFolder, , True, True)

    End Sub

    ''' <summary>
    ''' The two names are joined with no separator, e.g. Flock_3 and House_2 give Flock_3House_2,
    ''' used for the .RDB file and the workbook name.
    ''' </summary>
    Private Function SetCollectDBFileName(ByVal FlockNumber As String, ByVal HouseName As String) As String
        '
        'Description:       Set the name of the db, name that generated cause it include 
        '                   Flock number and house number
        '
        'Parameters:        Flock name and house name
        '
        'Returns:           The name of the file
        '

        m_strCollectResultDBFileName = FlockNumber & HouseName

        WriteLoggerFile("HistoryCollectManager", "SetCollectDBFileName", m_objController.ControlNumber, _
                        , "Set DB name to: " & m_strCollectResultDBFileName, , True, True)

        Return m_strCollectResultDBFileName

    End Function

    ''' <summary>
    ''' Loads the farm's XML history dataset once per collect and takes its HistoryTablesProperties
    ''' table as the property table. The flag is set before the read, so after a failed read later
    ''' calls in the same collect return at once; the failure is stored with SetError and rethrown
    ''' to the caller.
    ''' </summary>
    Protected Overrides Sub LoadHistoryDatabaseFromFile()

        Try

            If m_objDatabaseLoaded Then Exit Sub
            m_objDatabaseLoaded = True

            DisposeObject(m_dsObjPCHistoryTablesData)
            m_dsObjPCHistoryTablesData = New DataSet
            m_dsObjPCHistoryTablesData.ReadXml(HistoryFolder & m_strFarmName & "\" & m_strControllerDBMasterSignature & ".xml")

            m_dtObjPCHistoryTablesProperty = m_dsObjPCHistoryTablesData.Tables("HistoryTablesProperties")

        Catch ex As Exception
            Dim errmsg As String = String.Format("{0}{2}{1},{0}{3}{1},{0}{4}{1},{0}{5}{1},{0}{6}{1}", _
                                                 "[", _
                                                 "]", _
                                                 "HistoryCollectManager", _
                                                 "LoadTableDataAndPropertyFromFile", _
                                                 m_objController.ControlNumber, _
                                                 m_objTable.TableCmd, _
                                                 ex.ToString)
            SetError(HistorErrors.LoadHistoryDatabaseFromFileError, errmsg)
            Throw New Exception(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the collect DB for this house, creating its tables or refreshing its info row, copies
    ''' the file to Archive, then picks the route: new for controllers IsNewPPFamily accepts, old
    ''' otherwise, with the last collect's data loaded on the old route when the DB already existed.
    ''' </summary>
    Private Sub PrepareDBForCollect()
        Dim dbexist As Boolean = True
        Dim ControllerType_str As String
        Dim Controller_Version_str As String

        ' A DB left open by an earlier collect on this instance is disposed before the new one is
        ' opened.
        DisposeObject(m_objCollectDataBase)
        m_objCollectDataBase = New cVelvonoDB(m_strCollectTargetFolder, m_strCollectResultDBFileName & ".RDB")

        ' An invalid DB is only logged; the steps below still run against it.
        If (Not m_objCollectDataBase.IsValidDB) Then
            Call WriteLoggerFile("HistoryCollectManager", "PrepareDBForCollect", CByte(0), , _
                            m_objCollectDataBase.ErrorMessage, , False)

        End If


        If (Not m_objCollectDataBase.DBExist) Then
            Call CreateNewCollectDB()
            dbexist = False
        Else
            Call UpdateInfoTable()
        End If

        ' Runs after creation or update, so the single Archive copy is overwritten with the file
        ' as it stands before any table of this collect is merged.
        Call BackupExistCollectDB()

        ControllerType_str = GetParamFromDT("ControllerType", m_dtInfoData)
        Controller_Version_str = GetParamFromDT("ControllerVersion", m_dtInfoData).replace(".", "").ToString().Replace("r", "")
        ' Reset here because the field keeps its value from the previous collect on this instance.
        m_boolOldHistoryControllersBL = True

        If (IsNewPPFamily()) Then
            'PT new history view converter started to work from version 1-10-r46
            m_boolOldHistoryControllersBL = False
        ElseIf dbexist Then 'load the data of the last collect in case that the db file already exists
            Call LoadLastCollectedDB()
        End If

    End Sub

    ''' <summary>
    ''' Decides the new route from the info table's controller type and version. Dots and the letter
    ''' r are removed first: 3.10.r46 becomes 31046, whose first digit 3 and next two 10 pass the
    ''' 3-and-3 test; a first digit of 5 or more passes alone. And and Or do not short-circuit, so
    ''' the version is parsed for every type the first test rejects, and a version under three
    ''' characters makes Substring throw, as Enum.Parse does for an unknown type; neither is caught
    ''' here or in PrepareDBForCollect.
    ''' </summary>
    Private Function IsNewPPFamily() As Boolean
        Dim controllerTypeStr As String = CStr(GetParamFromDT("ControllerType", m_dtInfoData))
        Dim controllerVersion As String = GetParamFromDT("ControllerVersion", m_dtInfoData).replace(".", "").ToString().Replace("r", "")
        If controllerTypeStr = "PLATINUM_PLUS_2_23" Then
            controllerTypeStr = "PLATINUM_PLUS"
        End If

        Dim typeOfController As ControllerType
        typeOfController = CType(System.Enum.Parse(typeOfController.GetType, controllerTypeStr), ControllerType)

        If typeOfController = ControllerType.PLATINUM_PLUS_BROOD Or (typeOfController >= ControllerType.RLB_A And typeOfController <= ControllerType.RLB_E) Then
            Return True
        ElseIf typeOfController = ControllerType.PLATINUM_PLUS_2_23 And (Val(controllerVersion.Substring(0, 1)) >= 3 And Val(controllerVersion.Substring(1, 2)) >= 3 Or Val(controllerVersion.Substring(0, 1)) >= 5) Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' File.Copy with True overwrites the previous Archive copy; it throws if the .RDB file is not
    ''' in the target folder.
    ''' </summary>
    Private Sub BackupExistCollectDB()

        System.IO.Directory.CreateDirectory(m_strCollectTargetFolder & "Archive")

        System.IO.File.Copy(m_strCollectTargetFolder & m_strCollectResultDBFileName & ".RDB", m_strCollectTargetFolder & "Archive" & "\" & m_strCollectResultDBFileName & ".RDB", True)

    End Sub

    ''' <summary>
    ''' Lays out a new collect DB: the index table, the column-language table, the HouseGeneralInfo
    ''' table from the info data, and one index row per collected table with TableIndex 0 and an
    ''' empty column list. Any failure is logged and rethrown as a plain exception naming this
    ''' method, which ends StartCollecting before the thread starts.
    ''' </summary>
    Private Sub CreateNewCollectDB()

        Try

            System.IO.Directory.CreateDirectory(m_strCollectTargetFolder)
            m_objCollectDataBase.CreateTable("TabelsIndexes", _
                                             New List(Of String) From {"TableCommandID", _
                                                                       "TableVersion", _
                                                                       "TableName", _
                                                                       "TableLangaugeName", _
                                                                       "TableIndex", _
                                                                       "TableColumns"})

            m_objCollectDataBase.CreateTable("TabelsColumnsLanguages", _
                                             New List(Of String) From {"TableName", _
                                                                       "TableColumnLanguages"})

            m_objCollectDataBase.CreateTable(m_dtInfoData)

            For index As Integer = 0 To m_listObjCollectTables.Count - 1
                m_objCollectDataBase.InsertData("TabelsIndexes", _
                                                New String() {m_listObjCollectTables(index).TableCmd, _
                                                              m_listObjCollectTables(index).Table_Version, _
                                                              m_listObjCollectTables(index).TableName, _
                                                              m_listObjCollectTables(index).TableLangaugeName, _
                                                              0, _
                                                              ""})
            Next
        Catch ex As Exception
            WriteErrorToFile("HistoryCollectManager", "CreateNewCollectDB", m_objController.ControlNumber, , _
                             ex.ToString)
            Throw New Exception("HistoryCollectManager>CreateNewCollectDB")
        End Try

    End Sub
    ''' <summary>
    ''' Refreshes the stored HouseGeneralInfo row of an existing DB: the table-name and key-name
    ''' lists are merged with SetTheLongestList using a comma, and the results plus this collect's
    ''' date and time are written back. A missing or empty info table is only logged, and the stored
    ''' lists then stay empty strings for the merge.
    ''' </summary>
    Private Sub UpdateInfoTable()
        Dim info_update_query As String
        Dim ref_query As String
        Dim existing_languages_str As String
        Dim new_languages_str As String
        Dim existing_keys_str As String
        Dim new_keys_str As String
        Dim collect_date_str As String
        Dim resultObjTable As DataTable

        'tables / languages names
        info_update_query = GetParamFromDT("CollectedTablesLanguageNames", m_dtInfoData)
        'keys names
        ref_query = GetParamFromDT("CollectedTablesKeyNames", m_dtInfoData)
        existing_languages_str = ""
        existing_keys_str = ""
        new_languages_str = ""
        new_keys_str = ""

        collect_date_str = GetParamFromDT("CollectDateAndTime", m_dtInfoData)

        ' resultObjTable is filled by this call and read only when it returns True.
        If (m_objCollectDataBase.GetSpecificColumnDataFromTable("HouseGeneralInfo", New List(Of String) From {"CollectedTablesLanguageNames", "CollectedTablesKeyNames"}, resultObjTable)) Then
            If resultObjTable.Rows.Count > 0 Then
                existing_keys_str = resultObjTable.Rows(0).Item("CollectedTablesKeyNames")
                existing_languages_str = resultObjTable.Rows(0).Item("CollectedTablesLanguageNames")
            Else
                WriteErrorToFile("HistoryCollectManager", "UpdateInfoTable", m_objController.ControlNumber, _
                             , "HouseGeneralInfo Is Empty")

            End If
        Else
            WriteErrorToFile("HistoryCollectManager", "UpdateInfoTable", m_objController.ControlNumber, _
                             , "HouseGeneralInfo Is not exist")
        End If

        Try
            SetTheLongestList(info_update_query, existing_languages_str, new_languages_str, ",")
            SetTheLongestList(ref_query, existing_keys_str, new_keys_str, ",")

        Catch ex As Exception
            WriteErrorToFile("HistoryCollectManager", "UpdateInfoTable", m_objController.ControlNumber, _
                              , "Error In setting the lists:" + vbNewLine + ex.ToString)

        End Try


        Try
            m_objCollectDataBase.UpdateTable("HouseGeneralInfo", _
                                             New List(Of String) From {"CollectedTablesLanguageNames", _
                                                                       "CollectedTablesKeyNames", _
                                                                       "CollectDateAndTime"}, _
                                             New List(Of String) From {new_languages_str, _
                                                                       new_keys_str, _
                                                                       collect_date_str})
        Catch ex As Exception
            WriteErrorToFile("HistoryCollectManager", "UpdateInfoTable", m_objController.ControlNumber,
                             , "Failed to update HouseGeneralInfo:" + vbNewLine + ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Joins the first key's language names with commas and adds a TabelsColumnsLanguages row for
    ''' the table when QueryTable returns False. Example: names A, empty, B give A,B, since a comma
    ''' goes in only when both the name and the text so far are non-empty; languageNames starts as
    ''' Nothing, which VB compares equal to an empty string, so no comma leads.
    ''' </summary>
    Private Sub AddTableColumnLanguageNames(ByVal TableColumnLanguageNames As SortedList(Of String, List(Of String)))
        Dim tableName As String
        Dim languageNames As String
        Dim objDatatableColumnLanguages As DataTable

        ' Single quotes are doubled so the name can sit inside the quoted QueryTable filter below.
        tableName = TableColumnLanguageNames.Keys(0).Replace("'", "''")
        For count As Integer = 0 To TableColumnLanguageNames.Item(tableName).Count - 1
            If (TableColumnLanguageNames.Item(tableName)(count) <> "" And _
                languageNames <> "") Then _
             languageNames &= ","
            languageNames &= TableColumnLanguageNames.Item(tableName)(count)
        Next

        Try
            WriteLoggerFile("HistoryCollectManager", "AddTableColumnLanguageNames", CByte(0), , _
                              "Save table " & tableName & " Column Language Names", , m_boolLogProcess)
            If Not m_objCollectDataBase.QueryTable("TabelsColumnsLanguages", _
                                                    New List(Of String) From {"TableColumnLanguages"}, _
                                                    "TableName = '" & tableName & "'", objDatatableColumnLanguages) Then

                m_objCollectDataBase.InsertData("TabelsColumnsLanguages", _
                                                New String() {tableName, _
                                                              languageNames})
            End If
        Catch ex As Exception
            WriteErrorToFile("HistoryCollectManager", "AddTableColumnLanguageNames", CByte(0), , _
                        ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Merges the table just read into the history dataset and the collect DB, then stores its
    ''' PCTableIndex in TabelsIndexes. A DB without the table gets the whole table; a DB whose
    ''' column count differs has it rebuilt by IsControllerTableEqualPCTable; otherwise only the
    ''' rows in AddedIndexes are written, each replacing any stored row with the same RecordIndex.
    ''' Any error is logged and skips the rest of the merge.
    ''' </summary>
    Private Sub UpdateCollectDB()

        Try
            If (CType(m_objTable, cHistoryTable).TableDB Is Nothing) Then Exit Sub ' there is history tables that update from the MGR db and no need to update the collect db

            Dim objDT As DataTable = CType(m_objTable, cHistoryTable).TableDB.Copy()
            Dim AddedIndexes As List(Of Object) = CType(m_objTable, cHistoryTable).AddedIndexes
            Dim TotalRowsBefere As Object = 0

            EventManagerObj.Raise_Event(Events.UpdateNumberOfCollectedRows, m_objTable.TableName & "," & m_objTable.TableLangaugeName)
            If m_dsObjPCHistoryTablesData.Tables.Contains(objDT.TableName) Then
                TotalRowsBefere = m_dsObjPCHistoryTablesData.Tables(objDT.TableName).Rows.Count
                m_dsObjPCHistoryTablesData.Tables.Remove(objDT.TableName)
            End If

            ' The dataset now holds this read's copy, which CheckRelatedTableData and
            ' SaveHistoryDB use afterwards.
            m_dsObjPCHistoryTablesData.Tables.Add(objDT.Copy)

            m_objController.UpdateSensorsReadAfterCollect(objDT.Copy, Nothing, m_objTable.TableHistorySignature)

            If Not m_objCollectDataBase.TableExist(objDT.TableName) Then

                WriteLoggerFile("HistoryCollectManager", "UpdateCollectDB", m_objController.ControlNumber, _
                                m_objTable.TableCmd, "Create table in the DB for: " + m_objTable.TableName + " and Insert new " + objDT.Rows.Count.ToString + " rows into the DB", , True, True)

                m_objCollectDataBase.CreateTable(objDT.Copy)
            Else
                WriteLoggerFile("HistoryCollectManager", "UpdateCollectDB", m_objController.ControlNumber, _
                                m_objTable.TableCmd, "Total Rows Collected from: " + m_objTable.TableName + ": " + objDT.Rows.Count.ToString, , True, True)
                ' Column counts alone decide; on a mismatch the DB table is rebuilt from the read
                ' and the per-row loop below is skipped.
                If IsControllerTableEqualPCTable(objDT.Copy) Then
                    ' For old-format History View entries this stores them by day and time and
                    ' empties AddedIndexes, so the loop below, which converts each entry to an
                    ' Integer, never meets a day and time pair.
                    HandleOldPPHistoryViewFormat(objDT.Copy, AddedIndexes)
                    Dim objRows() As DataRow
                    Dim addedRowsLog As String

                    Dim NumOfFormat As Integer
                    addedRowsLog = vbNewLine + vbTab + vbTab + vbTab + "Rows added for:" + m_objTable.TableName + vbNewLine + _
                            vbTab + vbTab + vbTab + "================================================" + vbNewLine

                    If m_objTable.TableName.Contains("View") Then
                        addedRowsLog += vbTab + vbTab + vbTab + "  Index  |  Day  |  Time  |  New Index" & vbNewLine
                        ' Negative widths left-align the third log column: 4 characters for views,
                        ' 40 for alarms and 5 otherwise, so a view's format item becomes {2,-4}.
                        NumOfFormat = -4
                    ElseIf m_objTable.TableName.Contains("Alarm") Then
                        addedRowsLog += vbTab + vbTab + vbTab + "  Index  |                Alarm Message                |  Alarm Day  |  New Index" & vbNewLine
                        NumOfFormat = -40
                    Else
                        addedRowsLog += vbTab + vbTab + vbTab + "  Index  |  Day  |  Value  |  New Index" & vbNewLine
                        NumOfFormat = -5
                    End If

                    For Each NewIndex As Integer In AddedIndexes
                        ' objRows(0) throws when no read row has that RecordIndex, and the outer
                        ' catch then skips the rest of the merge, TabelsIndexes included.
                        objRows = objDT.Select("RecordIndex = '" & NewIndex & "'")
                        addedRowsLog &= vbTab + vbTab + vbTab & String.Format("  {0,-5}  |  {1,-3}  |  {2," & NumOfFormat & "}  |  {3}  {4}", _
                                                                                            objRows(0).Item(0), objRows(0).Item(1), _
                                                                                            objRows(0).Item(2), NewIndex, vbNewLine)
                        If GetParamFromDT("RecordIndex", m_objCollectDataBase.GetTable(objDT.TableName), "RecordIndex = '" & NewIndex & "'").ToString <> "" Then
                            'there may be double indexes in a new history romm if there are 75 rows added to a full table due to partial reset 
                            m_objCollectDataBase.DeleteFromTable(objDT.TableName, "RecordIndex = '" & NewIndex & "'")
                        End If
                        m_objCollectDataBase.InsertData(objRows(0))
                    Next
                    WriteLoggerFile("HistoryCollectManager", "UpdateCollectDB", m_objController.ControlNumber, _
                                    m_objTable.TableCmd, addedRowsLog, , True, True)

                End If
            End If

            objDT = Nothing

            ' objDT now holds the TabelsIndexes table, so the column list built below is that
            ' table's own column names, e.g. the six CreateNewCollectDB gave it, joined with
            ' commas.
            objDT = m_objCollectDataBase.GetTable("TabelsIndexes")
            If (m_boolCollectProcessAborted) Then Debug.WriteLine("ABORT COLLECT")

            WriteLoggerFile("HistoryCollectManager", "UpdateCollectDB", m_objController.ControlNumber, _
                                                                        m_objTable.TableCmd, _
                                                                        "Update the index of the: " + m_objTable.TableName + " new index: " & CType(m_objTable, cHistoryTable).PCTableIndex, , True, True)

            Dim ColumnNameStr As String = Nothing
            For j As Integer = 0 To objDT.Columns.Count - 1
                ' ColumnNameStr starts as Nothing, which VB compares equal to an empty string, so
                ' the first name gets no leading comma.
                If ColumnNameStr <> "" Then ColumnNameStr &= ","
                ColumnNameStr &= objDT.Columns.Item(j).ColumnName
            Next
            ' The row is found by TableCommandID. A table with no row gets a new one; otherwise
            ' its TableIndex and column list are overwritten (an empty column list is not saved,
            ' and the next collect's DB would have no TableColumns column to update).
            If GetParamFromDT("TableName", objDT, "TableCommandID = '" & CStr(m_objTable.TableCmd) & "'") = "" Then
                m_objCollectDataBase.InsertData("TabelsIndexes", _
                                                New String() {CStr(m_objTable.TableCmd), _
                                                              m_objTable.Table_Version, _
                                                              m_objTable.TableName, _
                                                              m_objTable.TableLangaugeName, _
                                                              CType(m_objTable, cHistoryTable).PCTableIndex, _
                                                              ColumnNameStr})
            Else
                m_objCollectDataBase.UpdateTable("TabelsIndexes", _
                                                 New List(Of String) From {"TableIndex", _
                                                                           "TableColumns"}, _
                                                 New List(Of String) From {CType(m_objTable, cHistoryTable).PCTableIndex, _
                                                                           ColumnNameStr}, _
                                                                           "TableCommandID = '" & CStr(m_objTable.TableCmd) & "'")

            End If

            EventManagerObj.Raise_Event(Events.CollectTableUpdated, m_objTable.TableName & "," & m_objTable.TableLangaugeName)
        Catch ex As Exception
            WriteErrorToFile("", "", CByte(0), _
                      , ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Compares only the column counts of the read table and the DB table. On a mismatch it swaps
    ''' the dataset table for the read one and drops and recreates the DB table from it, so rows
    ''' stored by earlier collects are replaced by this read's rows. Tables.Remove finds the table
    ''' because UpdateCollectDB added it just before.
    ''' </summary>
    Private Function IsControllerTableEqualPCTable(ByVal CollectedTableData As DataTable) As Boolean
        If (CollectedTableData.Columns.Count = m_objCollectDataBase.GetTable(CollectedTableData.TableName).Columns.Count) Then
            Return True
        Else
            WriteLoggerFile("HistoryCollectManager", "UpdateCollectDB", m_objController.ControlNumber, _
                                      m_objTable.TableCmd, m_objTable.TableName + " Database (" + m_objCollectDataBase.GetTable(CollectedTableData.TableName).Columns.Count.ToString + "columns) Is Different from the Data Collected from Controller (" + CollectedTableData.Columns.Count.ToString + " rows)", , True, True)
            m_dsObjPCHistoryTablesData.Tables.Remove(CollectedTableData.TableName)
            m_dsObjPCHistoryTablesData.Tables.Add(CollectedTableData.Copy)
            m_objCollectDataBase.DeleteTable(CollectedTableData.TableName)
            m_objCollectDataBase.CreateTable(CollectedTableData.Copy)
            Return False
        End If
    End Function
    Private Sub HandleOldPPHistoryViewFormat(ByVal CollectedTableData As DataTable, _
                                          ByVal AddedRowsIndexes As List(Of Object))
        Dim addedIndex As Object
        Dim objRows() As DataRow = Nothing

        ' Runs only for a "History View" on the old history view format, whose added entries are
        ' pairs (item 0 is the day and item 1 is the time), on either route: the 2.23's view keeps
        ' that format on the firmware IsNewPPFamily sends the new way (3.3 on).
        If (Not TypeOf AddedRowsIndexes.FirstOrDefault() Is List(Of String) OrElse CollectedTableData.TableName <> "History View") Then Exit Sub

        WriteLoggerFile("HistoryCollectManager", "HandleOldPPHistoryViewFormat", m_objController.ControlNumber, _
                                      m_objTable.TableCmd, "", , True, True)

        For Each addedIndex In AddedRowsIndexes
            Dim addedRowLogLine As String = String.Format("The New Data added is ==> Day:,{0}, Time:,{1}", addedIndex(0), addedIndex(1))
            ' Column 1 is matched to the day and column 2 to the time; for columns named Day and
            ' Time, an entry of 12 and 08:00 gives [Day] = '12' AND Time = '08:00'.
            Dim dayAndTimeFilter As String = "[" & CollectedTableData.Columns(1).ColumnName & "] = '" & addedIndex(0) & "' AND " & CollectedTableData.Columns(2).ColumnName & " = '" & addedIndex(1) & "'"

            WriteLoggerFile("HistoryCollectManager", "UpdateCollectDB", m_objController.ControlNumber,
                            m_objTable.TableCmd, addedRowLogLine, , True, True)

            objRows = CollectedTableData.Select(dayAndTimeFilter)

            ' An entry with no matching read row changes nothing; a match replaces any stored row
            ' with that day and time, so each pair is stored once.
            If objRows.Length > 0 Then
                If GetParamFromDT("RecordIndex", m_objCollectDataBase.GetTable(CollectedTableData.TableName), dayAndTimeFilter).ToString <> "" Then
                    m_objCollectDataBase.DeleteFromTable(CollectedTableData.TableName, dayAndTimeFilter)
                End If

                m_objCollectDataBase.InsertData(objRows(0))
            End If
        Next
        ' Stored by day and time: the record index loop of UpdateCollectDB has none of them left.
        AddedRowsIndexes.Clear()

    End Sub

    ''' <summary>
    ''' Returns the check of the first related table found in the history dataset: on the old route
    ''' against the dataset alone, on the new route against the dataset and the collect DB. A
    ''' related table missing from the collect DB, or from the dataset while the main table is
    ''' missing too, is created in the DB from the related object's TableDB and the loop goes on;
    ''' missing from the dataset while the main table is there gives False. An empty list or a loop
    ''' that only adds gives True; any exception gives False.
    ''' </summary>
    Protected Overrides Function CheckRelatedTableData() As Boolean
        'Check type: 
        'Check if the related table already exist in the DB
        'Check if the last index that collected per power point 
        'equal to the top index in the db  

        Try
            Dim realtedTableDbNames As List(Of String) = CType(m_objTable, cHistoryTable).RelatedTableDBTableNames
            For i As Integer = 0 To realtedTableDbNames.Count - 1
                If (m_dsObjPCHistoryTablesData.Tables.Contains(realtedTableDbNames.Item(i))) Then
                    If m_boolOldHistoryControllersBL Then
                        Return CType(m_objTable, cHistoryTable).VerifyRelatedTableData(m_dsObjPCHistoryTablesData.Tables.Item(realtedTableDbNames.Item(i)))
                    ElseIf m_objCollectDataBase.TableExist(realtedTableDbNames.Item(i)) Then
                        Return CType(m_objTable, cHistoryTable).VerifyRelatedTableData(m_dsObjPCHistoryTablesData.Tables.Item(realtedTableDbNames.Item(i)), m_objCollectDataBase.GetTable(realtedTableDbNames.Item(i)))
                    Else
                        AddTableToDB(CType(CType(m_objTable, cHistoryTable).RelatedObjects(i), cHistoryTable).TableDB.Copy)
                    End If
                Else
                    If m_dsObjPCHistoryTablesData.Tables.Contains(m_objTable.TableName) Then
                        Return False
                    Else
                        'add the missing history table to the DB 
                        AddTableToDB(CType(CType(m_objTable, cHistoryTable).RelatedObjects(i), cHistoryTable).TableDB.Copy)
                    End If
                End If

            Next

            Return True


        Catch ex As Exception
            WriteErrorToFile("HistoryCollectManager", "CheckRelatedTableData", CByte(0), , _
                        ex.ToString)
            Return False
        End Try
    End Function
    Private Sub AddTableToDB(ByVal table As DataTable)
        m_objCollectDataBase.CreateTable(table)
    End Sub
    Private Sub LoadLastCollectedDB()
        'Function purpose:
        'load the data from the last collect to the data set object, 
        'The reason is that sometimes there are tables with related tables,
        'The new index of the current table determined by columns of related tables.
        'That's why the data need to be loaded from the orginal data base

        Dim tableName As String = ""
        Dim lastIndex As Integer
        Dim savedTable As DataTable

        m_dtObjPCHistoryTablesProperty = m_objCollectDataBase.GetTable("TabelsIndexes")
        m_dtObjPCHistoryTablesProperty.TableName = "TabelsIndexes"
        DisposeObject(m_dsObjPCHistoryTablesData)
        m_dsObjPCHistoryTablesData = New DataSet
        For iTable As Integer = 0 To m_listObjCollectTables.Count - 1
            tableName = m_listObjCollectTables(iTable).TableName
            ' Val of the empty result for a table with no index row is 0.
            lastIndex = Val(GetParamFromDT("TableIndex", m_dtObjPCHistoryTablesProperty, "TableName='" & tableName & "'"))
            If (m_objCollectDataBase.TableExist(tableName)) Then
                savedTable = m_objCollectDataBase.GetTable(tableName)
                ' Exit Sub ends the loop for every later table too, so tables after an empty one
                ' are not loaded into the dataset.
                If savedTable Is Nothing Then Exit Sub 'there is no existing db for the collect target
                If savedTable.Rows.Count = 0 Then Exit Sub 'there is no existing db for the collect target
                If (Not tableName.Contains("History View") And Not tableName.Contains("Alarm") And Not tableName.Contains("Event")) Then ''for power point 1 -5 days but no need for intervals cause the interval are always one 
                    ' The DB delete uses the stored index while the in-memory drop takes the last
                    ' row by position, so both count on the last row carrying that index.
                    If (savedTable.Columns.Contains("RecordIndex")) Then m_objCollectDataBase.DeleteFromTable(tableName, "RecordIndex=" & Val(lastIndex)) 'delete the last row in DB cause of there may be several changes in the last index, the last day and the one before the last day of history
                    savedTable.Rows.RemoveAt(savedTable.Rows.Count - 1)
                End If
                savedTable.TableName = m_listObjCollectTables(iTable).TableName
                ' Copies go into the fresh dataset under the collect table's name, where
                ' SetReferenceToHistoryCommand and CheckRelatedTableData look them up.
                m_dsObjPCHistoryTablesData.Tables.Add(savedTable.Copy)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Only the exact status "OK" counts as success; anything else shows the error message for the
    ''' house of the saved workbook.
    ''' </summary>
    Private Sub HandleSavingToEXCELComplete(ByVal ComplitionStatus As String, ByVal EXCELFileFullName As String)
        Dim intHouseNumber As Integer
        SyncLock m_objExcelSync
            ' First throws when no entry holds this path.
            intHouseNumber = m_listStrEXCELTask.First(Function(house) house.Value = EXCELFileFullName).Key
        End SyncLock

        If (ComplitionStatus <> "OK") Then
            UpdateMainScreenMessage("Saving house " + intHouseNumber.ToString + " collected data ERROR", True, Color.Red.ToArgb, Color.LightGray.ToArgb, True)
        Else
            ' The progress message has the same EXCEL;house;path; form as the start message.
            Call EventManagerObj.Raise_Event(Events.Collect_ProgressBarUpdate, "EXCEL;" & intHouseNumber & ";" & EXCELFileFullName & ";")
        End If
    End Sub

    ''' <summary>
    ''' Returns the named column of the first row matching the filter, or an empty string when
    ''' nothing matches, the value is DBNull, or anything throws (the error is logged). An empty
    ''' filter selects every row, so the first row's value comes back; callers treat an empty string
    ''' as absent, and Val turns it into 0.
    ''' </summary>
    Private Function GetParamFromDT(ByVal ParamColumnName As String, _
                                    ByVal objDT As DataTable, _
                                    Optional ByVal filter As String = "") As Object
        Dim ObjRows() As DataRow

        Try
            ObjRows = objDT.Select(filter)
            If (Not IsNothing(ObjRows)) Then
                If ObjRows.Length = 0 Then Return ""
                If IsDBNull(ObjRows(0).Item(ParamColumnName)) Then Return ""
            Else
                Return ""
            End If
            Return ObjRows(0).Item(ParamColumnName)

        Catch ex As Exception
            WriteErrorToFile("HistoryCollectManager", "GetParamFromDT", m_objController.ControlNumber, _
                              , "While trying to receive the " + ParamColumnName + " from " + objDT.TableName + vbNewLine + ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Points m_objTable at the current list item, pulls into the dataset from the collect DB any
    ''' related tables this table saves to the DB and the dataset still lacks, and prepares the
    ''' table object for reading. Only the first table raises CollectStartTable here; EndOfProccess
    ''' raises it for the others as it advances.
    ''' </summary>
    Protected Overrides Sub SetReferenceToHistoryCommand()
        Dim objTable As DataTable

        m_objTable = CType(m_listObjCollectTables.Item(m_intCurrentCollectedTableIndex), cTable)

        If (CType(m_objTable, cHistoryTable).SaveRelatedTableToDB) Then
            For index As Integer = 0 To CType(m_objTable, cHistoryTable).RelatedTableDBTableNames.Count - 1
                If Not m_dsObjPCHistoryTablesData.Tables.Contains(CType(m_objTable, cHistoryTable).RelatedTableDBTableNames(index)) Then
                    objTable = m_objCollectDataBase.GetTable((CType(m_objTable, cHistoryTable).RelatedTableDBTableNames(index)))
                    If Not (objTable Is Nothing) Then
                        objTable.TableName = CType(m_objTable, cHistoryTable).RelatedTableDBTableNames(index)
                        m_dsObjPCHistoryTablesData.Tables.Add(objTable)
                    End If
                End If
            Next
        End If

        CType(m_objTable, cHistoryTable).StartReadProcess()
        If (m_intCurrentCollectedTableIndex = 0) Then EventManagerObj.Raise_Event(Events.CollectStartTable, m_objTable.TableName & "," & m_objTable.TableLangaugeName)
        CType(m_objTable, cHistoryTable).CurrentControllerTableIndex = m_intControllerIndex
        If m_objTable.ToString.Contains("Alarm") Then CType(m_objTable, cHistoryTable).AlarmLangCollection = Language_Alarm


    End Sub

    ''' <summary>
    ''' On the old route only, copies each TableIndex above 0 from the property table into the table
    ''' object found by TableCommandID; 0, a missing row, or a missing or column-less property table
    ''' leaves the object's own PCTableIndex. When the DB existed, LoadLastCollectedDB filled the
    ''' property table from TabelsIndexes.
    ''' </summary>
    Private Sub UpdateCollectedTablesObjectsWithDBIndexes()

        If (m_dtObjPCHistoryTablesProperty Is Nothing) Then Exit Sub
        If m_dtObjPCHistoryTablesProperty.Columns.Count = 0 Then Exit Sub

        If (m_boolOldHistoryControllersBL) Then
            Dim objRows() As DataRow
            For index As Integer = 0 To m_listObjCollectTables.Count - 1
                objRows = m_dtObjPCHistoryTablesProperty.Select("TableCommandID='" & m_listObjCollectTables(index).TableCmd & "'")
                If objRows.Length > 0 Then
                    If (Val(objRows(0).Item("TableIndex")) > 0) Then
                        m_listObjCollectTables(index).PCTableIndex = Val(objRows(0).Item("TableIndex"))
                    End If
                End If
            Next
        End If
    End Sub



    ''' <summary>
    ''' Writes one collected table to the TEXT_Files folder as a text file named after the table,
    ''' with column names as a header and each value padded with spaces to its header's width. A new
    ''' file is written line by line; an existing one is read, trimmed, extended in memory and
    ''' rewritten whole. The closing progress event is raised even after an error.
    ''' </summary>
    Private Sub SaveCollectResultsToASCII(ByVal CollectedTableData As DataTable)
        Dim seperator As String = m_objCollectPreferences.Seperator
        Dim i, j, i_adding_spaces As Integer
        Dim filecontent As String
        Dim added_spaces As String
        Dim SaveFileEncoding = Encoding.UTF8
        Dim ColumnsLength() As Integer
        Dim FilePath As String = m_strCollectTargetFolder & "TEXT_Files\" & CollectedTableData.TableName & ".txt"
        Dim List As New List(Of String)
        Dim boolFileExist As Boolean = File.Exists(FilePath)
        Dim lastLine As Integer = 0

        Try

            If CollectedTableData.Columns.Contains("RecordIndex") Then CollectedTableData.Columns.Remove("RecordIndex")
            My.Computer.FileSystem.CreateDirectory(m_strCollectTargetFolder & "TEXT_Files")
            WriteLoggerFile("HistoryCollectManager", "SaveCollectResultsToASCII", m_objController.ControlNumber, _
                            , " Save Collect To ASCII file:" & FilePath, , True, True)

            ' Code page 1255 for Hebrew, UTF-8 otherwise; an existing file is read with the same
            ' choice.
            If (m_enumActiveLangauge = Lang.HEBREW) Then
                SaveFileEncoding = Encoding.GetEncoding(1255)
            Else
                SaveFileEncoding = Encoding.UTF8
            End If

            EventManagerObj.Raise_Event(Events.Collect_ProgressBarStartCollectToExcel, "ASCII")

            ' For an existing file, the last data line is dropped and rewriting starts from that
            ' row. This works only if file line k+1 holds table row k, with exactly one header line.
            ' Example: header plus 10 data lines gives 11 lines; after the removal 10 remain,
            ' lastLine is 9, and table rows 9 onward are written again. The file of a table with no
            ' rows holds its header alone, which stays: rows from 0 on are written after it.
            If boolFileExist Then
                List.AddRange(File.ReadAllLines(FilePath, SaveFileEncoding))
                If List.Count > 1 Then List.RemoveAt(List.Count - 1)
                lastLine = List.Count - 1
            End If
            If lastLine < 0 Then lastLine = 0
            ReDim ColumnsLength(CollectedTableData.Columns.Count - 1)

            ' Columns whose name contains controllertype are left out of both header and rows, and
            ' their width stays 0.
            For i = 0 To CollectedTableData.Columns.Count - 1
                If Not CollectedTableData.Columns.Item(i).ColumnName.ToLower.Contains("controllertype") Then
                    If (CollectedTableData.Columns.Item(i).ColumnName.ToLower = "date") Then
                        If Not boolFileExist Then File.AppendAllText(FilePath, "   " & CollectedTableData.Columns.Item(i).ColumnName & "   " & seperator, SaveFileEncoding)
                    Else
                        If Not boolFileExist Then File.AppendAllText(FilePath, CollectedTableData.Columns.Item(i).ColumnName & seperator, SaveFileEncoding)
                    End If
                    ColumnsLength(i) = CollectedTableData.Columns.Item(i).ColumnName.Length
                    ' A date header is padded with three spaces on each side, hence the extra 6 in
                    ' its width.
                    If (CollectedTableData.Columns.Item(i).ColumnName.ToLower = "date") Then ColumnsLength(i) += 6
                End If
            Next

            If Not boolFileExist Then File.AppendAllText(FilePath, vbNewLine, SaveFileEncoding)
            filecontent = ""
            For i = lastLine To CollectedTableData.Rows.Count - 1
                filecontent = ""
                For j = 0 To CollectedTableData.Columns.Count - 1
                    If Not CollectedTableData.Columns.Item(j).ColumnName.ToLower.Contains("controllertype") Then
                        added_spaces = ""
                        ' A DBNull value is not Nothing, so it passes this check and is written as
                        ' empty text padded to width.
                        If Not CollectedTableData.Rows(i).Item(j) Is Nothing Then
                            ' Example: header Temp gives width 4, so value 7 gets three spaces and
                            ' 21.5 none; longer values are written whole, not cut.
                            For i_adding_spaces = 0 To ColumnsLength(j) - CollectedTableData.Rows(i).Item(j).ToString.Length - 1
                                added_spaces = added_spaces & " "
                            Next
                            filecontent &= CollectedTableData.Rows(i).Item(j).ToString & added_spaces & seperator
                        End If
                    End If
                Next

                If Not boolFileExist Then
                    File.AppendAllText(FilePath, filecontent & vbNewLine, SaveFileEncoding)
                Else
                    List.Add(filecontent)
                End If

                Try


                Catch e As DivideByZeroException
                    WriteErrorToFile("HistoryCollectManager", "SaveCollectResultsToASCII", m_objController.ControlNumber, _
                                      , "On Save Collect To ASCII {1} file:" & FilePath & vbNewLine & e.ToString)
                End Try


            Next

            ' An existing file is written back whole from List: the header and kept lines, then
            ' the rows just formatted.
            If (boolFileExist) Then File.WriteAllLines(FilePath, List.ToArray, SaveFileEncoding)

        Catch ex As Exception
            Dim ErrMsg As String = String.Format("{0}{2}{1},{0}{3}{1},{0}{4}{1},{0}{5}{1},{0}{6}{1}", _
                                                 "[", _
                                                 "]", _
                                                 "HistoryCollectManager", _
                                                 "SaveCollectResultsToASCII", _
                                                 m_objController.ControlNumber, _
                                                 " On Save Collect To ASCII {2} file:" & FilePath & vbNewLine, _
                                                 ex.ToString())
            SetError(HistorErrors.SaveCollectResultsToASCIIError, ErrMsg)
        End Try

        EventManagerObj.Raise_Event(Events.Collect_ProgressBarUpdate, "ASCII")
    End Sub

    ''' <summary>
    ''' Handler for the event manager's abort event: sets the flag that makes EndOfProccess stop the
    ''' whole collect, then starts the inherited abort process.
    ''' </summary>
    Private Sub HandleAbortCollectingRequest()

        WriteLoggerFile("clsHistoryTableReadManager", "HandleAbortCollectingRequest", CByte(0), _
                        , "Receive request for aborting collect process", , True, True)

        m_boolAbortCollectProcess = True
        Call _ABORT_PROCESS()
    End Sub

    ''' <summary>
    ''' True only for the names HistoryTablesProperties and HouseInfo.
    ''' </summary>
    Private Function InfoTable(ByVal Table As DataTable) As Boolean

        If (Table.TableName <> "HistoryTablesProperties" And Table.TableName <> "HouseInfo") Then Return False
        Return True

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If

            RemoveHandler EventManagerObj.AbortCollectingProcess, AddressOf HandleAbortCollectingRequest

            Call FreeObject()
            DisposeObject(m_objCollectDataBase)
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' In this class the mode appears only in the start log line of StartCollecting.
    ''' </summary>
    Private Enum CollectMode As Integer
        AUTO = 0
        MANUAL = 1
    End Enum

End Class
