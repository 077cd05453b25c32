' Provides the shared machinery for tables whose history records are read from a controller and
' collected into a DataTable. A read starts with StartReadProcess, which raises
' m_boolReadingInProcess, and ProcessReceivedBlockOfData then hands each received block to
' CopyData while that flag is up. DequeueData is run as a thread method: it drains
' m_objRecordsQueue through the subclass's AddReceivedRecordToDB until the flag is down and the
' queue is empty. It then passes m_dtObjTableDB to the save delegate. StopProcess lowers the flag,
' and InitializeTable wires it to the application-end and abort events, so either event lets the
' dequeue loop finish once the queue drains.
Imports DalnoMex
Partial Public MustInherit Class cHistoryTable
    Inherits cTable

#Region "Declarations"
#Region "Protected Variables"
    Protected m_objHistoryRecord As Object
    Protected m_objQueueRecord As Object
    Protected m_objTableRecordToAdd As DataRow
    Protected m_dtObjTableDB As DataTable
    Protected m_strTableSignature As String
    ''' <summary>
    ''' Holds the last record index known to the PC; the PCTableIndex setter stores one less than
    ''' the value given, and the TableDB setter can overwrite it with the last row's RecordIndex.
    ''' </summary>
    Protected m_intCurrentPCIndex As Long
    Protected m_intTotalNofRecordsToComplete As Integer
    Protected m_intTotalNofRecords As Integer = 0
    Protected m_intNofRecordsInBlockSizeInBytes As Integer
    Protected m_intNofRecordsInBlock As Integer
    Protected m_intCurrentControllerIndex As Long
    ''' <summary>
    ''' Read by DequeueData on its own thread and changed by StartReadProcess and StopProcess; while
    ''' it is True the dequeue loop keeps polling even when the queue is empty.
    ''' </summary>
    Protected m_boolReadingInProcess As Boolean = False
    ''' <summary>
    ''' Optional callback that receives the finished DataTable; when it is Nothing,
    ''' SaveHistoryTableDatabase saves nothing.
    ''' </summary>
    Protected m_actionObjSaveHistoryTableDatabase As Action(Of DataTable)
    Protected m_boolLogReadHistory As Boolean = False
    Protected m_boolIsBreeder As Boolean = False
    ''' <summary>
    ''' Column list used by CreateHistoryDBTable, where RecordIndex is the one column typed as
    ''' UInt32; the grid, row count and chart code all remove or subtract RecordIndex, so it must
    ''' stay in this list.
    ''' </summary>
    Protected m_strListDBTableColumnsNames As New List(Of String)(New String() {"GrowthDay", "RecordIndex"})
    ''' <summary>
    ''' Drained by DequeueData, whose loop only ends once this queue is empty and reading has
    ''' stopped.
    ''' </summary>
    Protected m_objRecordsQueue As Queue(Of Object)
    ''' <summary>
    ''' Raised at the start of DequeueData and lowered when it ends, normally or by exception;
    ''' DoneSavingData reports its inverse.
    ''' </summary>
    Protected m_boolDequeueThreadIsRunning As Boolean = False
    Protected m_strKeyListLanguageColumnsNames As New SortedList(Of String, List(Of String))
    Protected m_strListLanguageColumnsNames As New List(Of String)
    Protected m_intListAddedIndexes As New List(Of Object)
    Protected m_intControllerIndexAtFirstBufferEntry As Integer = 0
    Protected m_intCalcGrowthDayAtControllerBufferFirstEntry As Integer = 0
    ''' <summary>
    ''' Consulted by the TableDB setter: only when True does loading a non-empty History View table
    ''' move m_intCurrentPCIndex to its last RecordIndex.
    ''' </summary>
    Protected m_boolControllerBufferSpin As Boolean
    Protected m_boolIsColumnOrderSetByMetadata As Boolean = False
    Protected m_strListOrganiseColumnsToIgnore As New List(Of String)
#End Region

#End Region

#Region "Abstract Methods"
    Protected MustOverride Sub SetLanguageColumns()
    ''' <summary>
    ''' DequeueData calls this whenever the queue holds at least one item; if an override does not
    ''' shrink the queue, the dequeue loop never ends.
    ''' </summary>
    Protected MustOverride Sub AddReceivedRecordToDB()
#End Region

#Region "Properties"

    Public Property TotalNofRecordsToComplete As Integer
        Get
            Return m_intTotalNofRecordsToComplete
        End Get
        Set(ByVal intVal As Integer)
            m_intTotalNofRecordsToComplete = intVal
        End Set
    End Property

    Public ReadOnly Property AddedIndexes As List(Of Object)
        Get
            Return m_intListAddedIndexes
        End Get
    End Property

    Public ReadOnly Property HistoryReadingInProcess As Boolean
        Get
            Return m_boolReadingInProcess
        End Get
    End Property

    Public ReadOnly Property TableLanguagesColumn As SortedList(Of String, List(Of String))
        Get
            ' An empty language map is reported as Nothing rather than as an empty collection, so
            ' callers must check for Nothing.
            If m_strKeyListLanguageColumnsNames.Count > 0 Then
                Return m_strKeyListLanguageColumnsNames
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns True if the thread is active
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DequeueThreadIsRunning As Boolean
        Get
            Return m_boolDequeueThreadIsRunning
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the SaveHistoryTableDatabase Function
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveHistoryTableDatabaseFunction As Action(Of DataTable)
        Get
            Return m_actionObjSaveHistoryTableDatabase
        End Get
        Set(ByVal objAction As Action(Of DataTable))
            m_actionObjSaveHistoryTableDatabase = objAction
        End Set
    End Property
    ''' <summary>
    ''' Gets the tablet signature in bytes unique for every table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable ReadOnly Property TableSignature As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the history buffers Start Index
    ''' </summary>
    ''' <value>Current start buffer index</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property CurrentControllerTableIndex As Long
        Get
            Return m_intCurrentControllerIndex
        End Get
        Set(ByVal intVal As Long)
            m_intCurrentControllerIndex = intVal
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the history Table current PC index
    ''' </summary>
    ''' <value>Current PC start index</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property PCTableIndex As Long
        Get
            Return m_intCurrentPCIndex
        End Get
        Set(ByVal intVal As Long)
            ' Stores one less than the value given: setting 10 makes the getter return 9.
            m_intCurrentPCIndex = intVal - 1
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DataTable whic holds the DB
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property TableDB As DataTable
        Get
            Return m_dtObjTableDB
        End Get
        Set(ByVal objTableDB As DataTable)
            ' A null table, or one with no columns, is ignored and the current table stays in
            ' place.
            If objTableDB IsNot Nothing Then
                If objTableDB.Columns.Count > 0 Then

                    ' The previous table is passed to Utilities.DisposeObject before the new one
                    ' is stored.
                    Utilities.DisposeObject(m_dtObjTableDB)

                    m_dtObjTableDB = objTableDB

                    'if the table type is History Setup, leave it the normal way
                    If m_dtObjTableDB.TableName = "History Setup" Then
                        'do nothing
                        Exit Property
                    ElseIf m_dtObjTableDB.Rows.Count > 0 Then
                        If m_dtObjTableDB.TableName = "History View" And m_boolControllerBufferSpin = True Then 'if the read action was done only from the controller
                            ' Unlike the PCTableIndex setter, this assigns the last row's
                            ' RecordIndex directly with no minus one: a last RecordIndex of 250
                            ' makes PCTableIndex return 250.
                            m_intCurrentPCIndex = m_dtObjTableDB.Rows(m_dtObjTableDB.Rows.Count - 1).Item("RecordIndex")
                        End If
                    End If

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether to save the history table logging data 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LogReadHistory As Boolean
        Get
            Return m_boolLogReadHistory
        End Get
        Set(ByVal bool_log_read As Boolean)
            m_boolLogReadHistory = bool_log_read
        End Set
    End Property
    Public Property IsBreeder() As Boolean
        Get
            Return m_boolIsBreeder
        End Get
        Set(ByVal value As Boolean)
            m_boolIsBreeder = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the table class  the Alarm Lang language collection
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Property AlarmLangCollection As MyCol
        Set(ByVal myCol As MyCol)
            'Do nothing
        End Set
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns False unless overridden; RelatedTableDBTableNames below likewise returns Nothing by
    ''' default.
    ''' </summary>
    Public Overridable ReadOnly Property SaveRelatedTableToDB As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overridable ReadOnly Property RelatedTableDBTableNames As List(Of String)
        Get
            Return Nothing
        End Get
    End Property

    Public Property boolIsBreeder As Object
#End Region

#Region "Events Methods"

    Public Overridable Sub LoadAlarmsFile(ByVal SelectedLanguage As Lang, ByVal FullFileName As String)
    End Sub

    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects) 'parent first

        ' Both events route to StopProcess, which only lowers the reading flag; Remove_Handler
        ' detaches these same two handlers.
        AddHandler _EventManager.ApplicationEndRequest, AddressOf StopProcess
        AddHandler _EventManager.AbortCollectingProcess, AddressOf StopProcess
        ' The subclass language hook runs last, after the base initialization and the event
        ' wiring.
        SetLanguageColumns()
    End Sub

#End Region

#Region "Methods"
    Public Sub New()
        ' The queue exists from construction, so DequeueData and Dispose use it without creating
        ' it first.
        m_objRecordsQueue = New Queue(Of Object)

        m_intCurrentPCIndex = 0
        m_boolUseGraph = True
        IsHistoryTable = True
    End Sub


    Public Sub StartReadProcess()
        Utilities.WriteLoggerFile("cHistoryTable", "StartReadProcess", m_intControllerID, m_intTableCommandID, "START READ PROCESS", 0, m_boolLogReadHistory, False, "", False, m_boolLogReadHistory)
        ' Must be raised before blocks arrive; otherwise ProcessReceivedBlockOfData skips them,
        ' and DequeueData leaves its loop as soon as the queue is empty.
        m_boolReadingInProcess = True
    End Sub

    Public Function DoneReadProcess() As Boolean
        Return Not m_boolReadingInProcess
    End Function

    Public Function DoneSavingData() As Boolean
        ' Reports False while DequeueData is running, including while a call is still waiting for
        ' the lock.
        If m_boolDequeueThreadIsRunning Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub ProcessReceivedBlockOfData()
        'convert the data into datatable
        If DoneReadProcess() Then Exit Sub

        ' Blocks that arrive before StartReadProcess or after StopProcess are dropped by the early
        ' exit above.
        Utilities.WriteLoggerFile("cHistoryTable", "ProcessReceivedBlockOfData", m_intControllerID, m_intTableCommandID, "C O N V E R T   the received block from bytes array to datatable format", 0, m_boolLogReadHistory, False, "", False, False)
        Try
            CopyData(DataDirection.CONTROLLER_TO_PC) 'this will fill the m_dtObjTableToDB for current block record
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message is the full text of the
            ' original, so callers see the original type and stack only as text.
            Throw New Exception(ex.ToString)
        Finally

        End Try

    End Sub

    Public Overrides Sub ConvertDataFromStructureToDataTable(ByRef dg_table As datagridTable)
        'LOAD THE DataTable PROPERTY FROM THE GRID STRUCTURE

        'FIRST SET THE COLUMNS NAMES TO BE THE COLUMNS NAMES IN THE LANGUAGE FILE
        'SET THE TABLE BKGROUND SHEET FOR PC<---> CONTROLLER COMMUNICATION
        Dim dtWithrecordIndexColumn As DataTable = m_dtObjTableDB.Copy
        ' Only the copy loses RecordIndex, while m_dtObjTableDB keeps it;
        ' DataColumnCollection.Remove throws ArgumentException if the column is absent.
        dtWithrecordIndexColumn.Columns.Remove("RecordIndex")
        dg_table.Copy(dtWithrecordIndexColumn.Copy)
    End Sub

    Public Overrides Sub SetRowsAndColsNum()
        m_intTableTotalRows = m_dtObjTableDB.Rows.Count
        ' One column is left out to match the grid, which receives the table without RecordIndex:
        ' a table of 3 columns gives 2.
        m_intTableTotalColumns = m_dtObjTableDB.Columns.Count - 1
    End Sub

    Public Overridable Sub LoadRelatedTableData()

    End Sub
    Public Overridable Function VerifyRelatedTableData(ByVal RelatedTableData As Object, Optional ByVal RelatedTableSavedData As Data.DataTable = Nothing) As Boolean
        Return True
    End Function

    Public Overrides Function LoadChart(ByRef dg_table As datagridTable, ByVal file_path As String, ByVal form_title As String) As Boolean
        ' The chart, like the grid, works from a copy without RecordIndex, leaving m_dtObjTableDB
        ' untouched.
        Dim dt As DataTable = m_dtObjTableDB.Copy
        dt.Columns.Remove("RecordIndex")
        Dim objChart As New ZalviNo.Chart(dt, My.Application.Info.Title & ", " & Language("COMMON_House") & ":" & m_intControllerID, "", m_strTableLangaugeName, 50, 0)
        objChart.Language = Language
        objChart.AllowUpdateChart = False
        objChart.AxisYInterval = 0

        objChart.InitializeChart()
        objChart.ShowChart()
        ' Reports True once the chart is shown; a failure surfaces as an exception instead.
        Return True
    End Function

    ''' <summary>
    ''' Set the Transfer Data state of the table to false
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StopProcess()
        m_boolReadingInProcess = False
    End Sub

    Protected Overridable Sub CreateHistoryDBTable()
        Utilities.WriteLoggerFile("cHistoryTable", "CreateHistoryDBTable", m_intControllerID, m_intTableCommandID, "clear table DB and and build it column structure", 0, m_boolLogReadHistory, False, "", False, False)
        ' Starts a fresh table named m_strTableName and builds its columns from
        ' m_strListDBTableColumnsNames.
        m_dtObjTableDB = New DataTable(m_strTableName)

        For Each strColumnName As String In m_strListDBTableColumnsNames
            Dim objColumnDataType As Type = Type.GetType("System.String") 'all other columns are strings
            If strColumnName = "RecordIndex" Then objColumnDataType = Type.GetType("System.UInt32") 'the only column that is not string

            Dim objColumn As DataColumn = New DataColumn(strColumnName, objColumnDataType)

            Try
                ' A duplicate name makes Columns.Add throw DuplicateNameException, which is
                ' swallowed, so the first column of that name is kept.
                m_dtObjTableDB.Columns.Add(objColumn)
            Catch ex As Exception
                'NO PROBLEM CARRY ON, COLUMN ALREADY CREATED!
            End Try

        Next

    End Sub

    Protected Overridable Sub SaveHistoryTableDatabase()
        'if the progress percentage is Table100CompletedPercent then save the DB table to the main disk
        Utilities.WriteLoggerFile("cHistoryTable", "SaveHistoryTableDatabase", m_intControllerID, m_intTableCommandID, "Call the delegate sub in order to save the complete db to the disk", 0, m_boolLogReadHistory, False, "", False, False)
        Try
            If m_actionObjSaveHistoryTableDatabase IsNot Nothing Then
                ' The delegate receives the live table, not a copy.
                m_actionObjSaveHistoryTableDatabase(m_dtObjTableDB)
            End If
        Catch ex As Exception
            ' Rethrowing keeps the original exception and stack for DequeueData's handler, which
            ' logs it.
            Throw
        End Try
    End Sub

    Protected Overridable Function AllRecordsReceived() As Boolean
        ' CalculatedRecords runs first on every call, and the answer then depends only on
        ' m_intTotalNofRecordsToComplete being exactly 0.
        CalculatedRecords()

        If m_intTotalNofRecordsToComplete = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub DequeueData() 'this is a thread method
        ' The flag is raised before the lock is taken, so DoneSavingData reports False even while
        ' a second call is waiting.
        If Not m_boolDequeueThreadIsRunning Then m_boolDequeueThreadIsRunning = True
        ' Locking on the instance makes concurrent DequeueData calls run one after another.
        SyncLock Me
            Try
                ' The Integer count counts as True when it is non-zero, so the loop continues
                ' while reading is on or any item remains, sleeping 1 ms on each pass.
                While m_boolReadingInProcess Or m_objRecordsQueue.Count
                    If m_objRecordsQueue.Count > 0 Then AddReceivedRecordToDB()
                    Threading.Thread.Sleep(1)
                End While
                ' Runs once, after the last queued item is handled and reading has stopped.
                SaveHistoryTableDatabase()
                m_boolDequeueThreadIsRunning = False
            Catch ex As Exception
                ' On failure the rest of the queue is discarded, the error is logged and the save
                ' is skipped.
                If m_objRecordsQueue IsNot Nothing Then m_objRecordsQueue.Clear()
                Utilities.WriteErrorToFile("DequeueData", Me.GetType.Name, 0, 0, ex.ToString, 0, False, "", False)
                m_boolDequeueThreadIsRunning = False
            End Try

        End SyncLock

    End Sub

#End Region

#Region "OverRides"
    Public Overrides Sub CopyData(ByVal data_direction As DataDirection)

    End Sub

    '******************************************************************************************************************************
    '* Procedure name : PrepareGridForDisplay
    '* Procedure description : The procedure Prepare the grid for display by preparing the display structur size and column legth
    '* (PC[datagridDisplay] <--> Controller[HistoryTable])
    '* Parameters : 
    '* Parameter Name	        Parameter Type 		        Parameter Use	            Parameter Description
    '* dg_display		        datagridDisplay	            Write & Read	            The datagridDisplayobject to save
    '******************************************************************************************************************************
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean

    End Function

    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

    End Sub
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)

    End Sub
    Public Overrides Sub Remove_Handler()
        Try
            RemoveHandler _EventManager.ApplicationEndRequest, AddressOf StopProcess
            RemoveHandler _EventManager.AbortCollectingProcess, AddressOf StopProcess
        Catch

        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Base cleanup runs first and is always passed True, whatever disposing holds.
        MyBase.Dispose(True)
        GC.SuppressFinalize(Me)
        ' Detaching the handlers stops the event manager from calling StopProcess on this instance
        ' after disposal.
        Remove_Handler()
        Try
            ' Each collection is cleared and then handed to Utilities.DisposeObject; any exception
            ' silently ends the cleanup, and the collections after it are left as they are.
            Utilities.DisposeObject(m_actionObjSaveHistoryTableDatabase)

            m_strListDBTableColumnsNames.Clear()
            Utilities.DisposeObject(m_strListDBTableColumnsNames)

            m_objRecordsQueue.Clear()
            Utilities.DisposeObject(m_objRecordsQueue)

            m_strKeyListLanguageColumnsNames.Clear()
            Utilities.DisposeObject(m_strKeyListLanguageColumnsNames)

            m_strListLanguageColumnsNames.Clear()
            Utilities.DisposeObject(m_strListLanguageColumnsNames)

            m_intListAddedIndexes.Clear()
            Utilities.DisposeObject(m_intListAddedIndexes)
        Catch
        End Try

    End Sub
#End Region

End Class
