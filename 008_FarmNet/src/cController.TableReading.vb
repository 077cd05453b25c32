' Reads a controller table and shows it in the main form's grid, and also reports relay counts and
' main-screen values for this controller. All tables share one tables configurator: the preference
' methods fill it, and each InitializeTable call reads it under whatever TableName was last
' assigned. InitializeRequestedTableObject sets up the related tables first and then the requested
' table in modGlobals. PrepareToShowTable then resets the grid. StartReadTableProcess runs
' ReadDataFromController on a background thread, and that thread reports back only through
' m_enumReadingTableProcessState. ReadDataDone turns the raw data into grid rows and sets the
' layout.
Imports Ralsator.modConsts
Imports DalnoMex.Utilities

Partial Public MustInherit Class cController
    REM ///////////////////////////////////////////////////////////////////////////////////////////////////////////////
    REM Internal variables
    REM ///////////////////////////////////////////////////////////////////////////////////////////////////////////////

#Region "Sensors"
#End Region

    ''' <summary>
    ''' Walks the Relays values from from_relay to to_relay by index_step, and counts those present
    ''' in _RelaysLayout whose status is on. If no relay in the range is present, it returns "- -
    ''' -". If some are present but none are on, it returns the "off" text. Otherwise it returns the
    ''' "on" text or the count, as return_on_off_string asks. Example: 3 to 7 step 2 checks 3, 5 and
    ''' 7; if 5 is absent, 3 is on and 7 is off, the result is "1". A start past the end with a
    ''' positive step checks nothing and gives "- - -".
    ''' </summary>
    Protected Overridable Function count_active_relays(from_relay As Short, to_relay As Short, Optional index_step As Short = 1, Optional return_on_off_string As Boolean = False) As String
        Dim intActiveRelays As Short = 0
        Dim enumRelay As Relays
        Dim intRelayIndex As Integer
        ' Kept apart from the count so that "none in the layout" and "all off" give different
        ' results.
        Dim blnNoRelays As Boolean = True

        For enumRelay = CType(from_relay, Relays) To CType(to_relay, Relays) Step CType(index_step, Relays)
            ' RelayIndex gives -1 for a relay that is not in the layout, so that relay is neither
            ' counted nor able to clear blnNoRelays.
            intRelayIndex = RelayIndex(_RelaysLayout, enumRelay)
            If intRelayIndex > -1 Then
                blnNoRelays = False
                If m_objMainScreen.is_relay_status_on(intRelayIndex) Then intActiveRelays += 1S
            End If
        Next

        If blnNoRelays Then
            Return "- - -"
        ElseIf intActiveRelays = 0 Then
            Return CStr(modGlobals.Language("COMMON_off_on0"))
        ElseIf return_on_off_string Then
            Return CStr(modGlobals.Language("COMMON_off_on1"))
        Else
            Return intActiveRelays.ToString()
        End If
    End Function

    ''' <summary>
    ''' Looks the value up by key for this controller number and converts it to text with CStr.
    ''' </summary>
    Public Function GetMainScreenItemValueByKey(MainScreenKey As DalnoMex.MainScreenParametersKeys) As String
        Return CStr(m_objMainScreenParametersManager.GetItemValueByKey(MainScreenKey, m_intControllerNumber))
    End Function

    ''' <summary>
    ''' Starts the reconnect count at one second and stamps the read-error time as now.
    ''' </summary>
    Public Sub SignReconnectTime()
        m_intSecondselpsedFromReconnectStartTime = 1
        m_objTimeOfMainScreenReadError = Now
    End Sub

    ''' <summary>
    ''' Only restamps the read-error time; the elapsed-seconds counter keeps its value.
    ''' </summary>
    Public Sub CheckTimeToStartReconnectProcess()
        m_objTimeOfMainScreenReadError = Now
    End Sub

    ''' <summary>
    ''' Copies the per-controller communication settings into the shared configurator, which every
    ''' table picks up when it is initialized with it.
    ''' </summary>
    Public Overridable Sub InitTablePreferencesBasicData()
        m_objTablesConfigurator.CommunicationMessageAssembly = m_objCommincationMessageAssembly
        m_objTablesConfigurator.IsBigEndian = _IsBigEndian
        m_objTablesConfigurator.IsWriteOffLineMode = _IsWriteOffLineMode
        m_objTablesConfigurator.ControllerID = m_intControllerNumber
    End Sub

    ''' <summary>
    ''' Copies the current user, growth, language, relay and ventilation values into the
    ''' configurator. An exception is logged but not rethrown, so properties after the failing one
    ''' keep their earlier values.
    ''' </summary>
    Public Overridable Sub InitiateTablePreferences()
        Try
            m_objTablesConfigurator.CurrentUserPassword = PasswordLevel
            m_objTablesConfigurator.GrowthDay = m_intGrowthDay
            m_objTablesConfigurator.LangCollection = m_objLanguageControl
            m_objTablesConfigurator.RelaysLayout = _RelaysLayout
            m_objTablesConfigurator.RelayStatus = _RelaysStatus
            m_objTablesConfigurator.TargetPressure = m_floatTargetPressure
            m_objTablesConfigurator.VentMode = VentMode
            m_objTablesConfigurator.EventManager = modGlobals.EventManagerObj
        Catch ex As Exception
            WriteErrorToFile("Controller", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Initializes each non-null entry of _TableRelatedObjectList under its own table name, then
    ''' initializes that entry's RelatedObjects. The entries are late-bound, so each one needs
    ''' tablename, InitializeTable and RelatedObjects members.
    ''' </summary>
    Public Overridable Sub InitiateRelatedTable()
        ' Each loop pass overwrites the configurator's TableName, so the caller's name is saved
        ' here and put back at the end.
        Dim strCurrentTableName As String = CStr(m_objTablesConfigurator.TableName)

        If _TableRelatedObjectList IsNot Nothing Then
            If _TableRelatedObjectList.Count > 0 Then
                For i As Integer = 0 To _TableRelatedObjectList.Count - 1
                    If _TableRelatedObjectList(i) IsNot Nothing Then
                        m_objTablesConfigurator.TableName = _TableRelatedObjectList(i).tablename
                        _TableRelatedObjectList(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList(i).RelatedObjects)
                        ' RelatedObjects must cast to a non-null List(Of Object), because the
                        ' overload reads its Count straight away.
                        InitiateRelatedTable(CType(_TableRelatedObjectList(i).RelatedObjects, List(Of Object)))
                    End If
                Next
            End If
            m_objTablesConfigurator.TableName = strCurrentTableName
        End If
    End Sub

    ''' <summary>
    ''' Same work as InitiateRelatedTable, but for every list stored in
    ''' m_listRelaytedTablesForCollectedTable, fetched entry by entry through its Keys. TableName is
    ''' not put back, so afterwards it holds the last related table's name.
    ''' </summary>
    Public Overridable Sub InitiateRelatedTableForCollect()
        Dim listRelatedTables As List(Of Object)

        If m_listRelaytedTablesForCollectedTable.Count > 0 Then
            For i As Integer = 0 To m_listRelaytedTablesForCollectedTable.Count - 1
                listRelatedTables = m_listRelaytedTablesForCollectedTable(m_listRelaytedTablesForCollectedTable.Keys(i))
                For j As Integer = 0 To listRelatedTables.Count - 1
                    m_objTablesConfigurator.TableName = listRelatedTables(j).tablename
                    listRelatedTables(j).InitializeTable(m_objTablesConfigurator, listRelatedTables(j).RelatedObjects)
                    InitiateRelatedTable(CType(listRelatedTables(j).RelatedObjects, List(Of Object)))
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Goes one level deep, with no further recursion. Each item receives the whole sibling list as
    ''' its related objects, not its own RelatedObjects. An empty list does nothing.
    ''' </summary>
    Public Overridable Sub InitiateRelatedTable(RelatedTablesList As List(Of Object))
        If RelatedTablesList.Count > 0 Then
            For i As Integer = 0 To RelatedTablesList.Count - 1
                m_objTablesConfigurator.TableName = RelatedTablesList(i).tablename
                RelatedTablesList(i).InitializeTable(m_objTablesConfigurator, RelatedTablesList)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: the related tables are initialized first, because the requested table is
    ''' then initialized with _TableRelatedObjectList. The configurator's TableName is set to
    ''' m_strHistoryTableRequestedKey just before the requested table's InitializeTable call.
    ''' </summary>
    Public Sub InitializeRequestedTableObject(ByRef _TableObj As SolnoLio.cTable, RequestedTableLangaugeName As String)
        modGlobals.SetTableObj = Nothing
        ' The Set window goes with its table (a table opened, a collect's table): it closes on its own thread.
        If set_form IsNot Nothing AndAlso set_form.IsHandleCreated Then set_form.BeginInvoke(New MethodInvoker(AddressOf set_form.Close))
        ' The language collection is switched to the configured language before any table is
        ' initialized, so captions come out in that language.
        CType(m_objLanguageControl, DalnoMex.MyCol).CurrentSelectedLanguage = modGlobals.config_set.global_set.languageIndex
        InitiateRelatedTable()

        ' The ToString text is matched by substring; only tables whose text contains HistoryAlarm
        ' or SiloEvents get the alarm language collection.
        If _TableObj.ToString().Contains("HistoryAlarm") Then m_objTablesConfigurator.AlarmLangCollection = modGlobals.Language_Alarm
        If _TableObj.ToString().Contains("SiloEvents") Then m_objTablesConfigurator.AlarmLangCollection = modGlobals.Language_Alarm

        ' An empty name keeps the table's own caption; any other name replaces both the
        ' configurator caption and the table's language name.
        If RequestedTableLangaugeName <> "" Then
            m_objTablesConfigurator.TableCaption = RequestedTableLangaugeName
            _TableObj.TableLangaugeName = RequestedTableLangaugeName
        End If

        m_objTablesConfigurator.TableName = m_strHistoryTableRequestedKey
        _TableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
        _TableObj.SetDateFormat()
    End Sub

    ''' <summary>
    ''' Stops the site threads and marks the table direction as from-controller. For the listed
    ''' controller types it disables the Set button. It then builds a new grid data holder over
    ''' dt_tables and a new grid display.
    ''' </summary>
    Public Overridable Sub PrepareToShowTable()
        modGlobals.mySite.ThreadsStop()
        modMain.Table_Status(DalnoMex.DataDirection.FromController)

        If m_enumControllerType = DalnoMex.ControllerType.PlatinumPlus Or m_enumControllerType = DalnoMex.ControllerType.AC2000Broiler Or m_enumControllerType = DalnoMex.ControllerType.AC2000Breeder Or m_enumControllerType = DalnoMex.ControllerType.Platinum Or m_enumControllerType = DalnoMex.ControllerType.PlatinumPigs Then modGlobals.g_frmMainForm.btnSet.Enabled = False

        modGlobals.g_frmMainForm.ClearSettingTablesTabPage()
        m_dtObjTableData = New DalnoMex.datagridTable
        m_dtObjTableData.Initialize(modGlobals.g_frmMainForm.dt_tables)
        m_oblDataGridDisplay = New DalnoMex.datagridDisplay(modGlobals.g_frmMainForm.dogGrid, modGlobals.g_frmMainForm.lblSettingGridHeader, modGlobals.dogFormat1)
        ' Rows and columns are both cleared, so the next table builds its schema from empty.
        m_dtObjTableData.GetDataTable.Rows.Clear()
        m_dtObjTableData.GetDataTable.Columns.Clear()
    End Sub

    ''' <summary>
    ''' The size command is created and initialized once, then reused for every table by pointing it
    ''' at this table's command and controller. After a successful read a size of zero is rejected,
    ''' and any other size is stored in Table.TableSize. Every failure is logged and gives False.
    ''' </summary>
    Protected Overridable Function GetCommandSize(ByRef Table As SolnoLio.cTable) As Boolean
        Try
            If m_objGetSizeCommand Is Nothing Then
                m_objGetSizeCommand = New SolnoLio.cCommandSize
                m_objGetSizeCommand.InitializeTable(m_objTablesConfigurator, Nothing)
            End If

            m_objGetSizeCommand.TableCmd = Table.TableCmd
            m_objGetSizeCommand.ControllerID = m_intControllerNumber

            If m_objGetSizeCommand.ReadData(m_intControllerNumber, 0) Then
                m_objGetSizeCommand.CopyData(DalnoMex.DataDirection.FromController)
                If m_objGetSizeCommand.RequestedTableSize = 0 Then Throw New Exception("Table size 0")
                Table.TableSize = m_objGetSizeCommand.RequestedTableSize
                Return True
            End If

            Throw New Exception("Read Command " & Table.TableCmd.ToString() & " (Table: " & Table.TableCaption & ") Size Failed")
        Catch ex As Exception
            ' The log text depends on RequestedTableSize as it stands after the failure: zero
            ' gives the short message, anything else the full exception.
            If m_objGetSizeCommand.RequestedTableSize = 0 Then
                WriteErrorToFile("cController", "GetCommandSize", m_intControllerNumber, m_objGetSizeCommand.TableCmd, "Table Size = 0", 0, False, "", False)
            Else
                WriteErrorToFile("cController", "GetCommandSize", m_intControllerNumber, m_objGetSizeCommand.TableCmd, ex.ToString(), 0, False, "", False)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same read as GetCommandSize except that a size of zero is not rejected: it is copied into
    ''' the table and the function returns True.
    ''' </summary>
    Protected Overridable Function GetCommandSizeAlarm(ByRef Table As SolnoLio.cTable) As Boolean
        Try
            If m_objGetSizeCommand Is Nothing Then
                m_objGetSizeCommand = New SolnoLio.cCommandSize
                m_objGetSizeCommand.InitializeTable(m_objTablesConfigurator, Nothing)
            End If

            m_objGetSizeCommand.TableCmd = Table.TableCmd
            m_objGetSizeCommand.ControllerID = m_intControllerNumber

            If m_objGetSizeCommand.ReadData(m_intControllerNumber, 0) Then
                m_objGetSizeCommand.CopyData(DalnoMex.DataDirection.FromController)
                Table.TableSize = m_objGetSizeCommand.RequestedTableSize
                Return True
            End If

            Throw New Exception("Read Command " & Table.TableCmd.ToString() & " (Table: " & Table.TableCaption & ") Size Failed")
        Catch ex As Exception
            WriteErrorToFile("cController", "GetCommandSizeAlarm", m_intControllerNumber, m_objGetSizeCommand.TableCmd, ex.ToString(), 0, False, "", False)
            Return False
        End Try
    End Function

    Public Sub StartReadTableProcess()
        WriteLoggerFile("cController", "StartReadTableProcess", 0, 0, "", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
        modGlobals.g_frmMainForm.btnSet.Enabled = EnableDisableTablesSetpointBtn("")

        ' Dropping the reference does not stop a previous thread; it only lets a new one be
        ' created in its place.
        If modGlobals.g_objPortCommThread IsNot Nothing Then modGlobals.g_objPortCommThread = Nothing
        ' The read runs off the UI thread and reports its result only through
        ' m_enumReadingTableProcessState.
        modGlobals.g_objPortCommThread = New Threading.Thread(New Threading.ThreadStart(AddressOf ReadDataFromController))
        m_enumReadingTableProcessStage = DalnoMex.ReadingTableProcessStage.Start
        ' As a background thread it cannot keep the process alive after the application exits.
        modGlobals.g_objPortCommThread.IsBackground = True
        m_enumDataDirection = DalnoMex.DataDirection.FromController
        ' The timer is started before the thread, so it is already running when the read begins.
        modGlobals.ApplicationTimersClassObj.ReadingControllerTableTimer.Start()
        modGlobals.g_objPortCommThread.Start()

        RemoveMainTableGridCellClickEventHandlers(modGlobals.g_frmMainForm.dogGrid)
    End Sub

    ''' <summary>
    ''' Sets the state to READING_DATA on entry and ends in READING_DATA_DONE or
    ''' READING_DATA_FAILED. When the table asks for it, the size is read first and a failed size
    ''' read aborts the whole read.
    ''' </summary>
    Public Overridable Sub ReadDataFromController()
        Try
            m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.READING_DATA

            If modGlobals.TableObj.ReadTableSizeFromController Then
                WriteLoggerFile("cController", "ReadDataFromController", 0, 0, "Get Command size.", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                If Not GetCommandSize(modGlobals.TableObj) Then Throw New Exception("Failed To Read Command Size.")
            End If

            WriteLoggerFile("cController", "ReadDataFromController", 0, 0, "", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)

            If modGlobals.TableObj Is Nothing Then m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.READING_DATA_FAILED

            ' OrElse skips the related tables when the main read fails, so both reads must succeed
            ' for DONE.
            If Not modGlobals.TableObj.ReadData(m_intControllerNumber, 0) OrElse Not modGlobals.TableObj.ReadRelatedTables() Then
                m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.READING_DATA_FAILED
                WriteLoggerFile("cController", "ReadDataFromController", ControlNumber, modGlobals.TableObj.TableCmd, "READING_DATA_FAILED", 0, False, False, "", False, False)
            Else
                m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.READING_DATA_DONE
                WriteLoggerFile("cController", "ReadDataFromController", ControlNumber, modGlobals.TableObj.TableCmd, "READING_DATA_DONE", 0, False, False, "", False, False)
            End If
        Catch ex As Exception
            m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.READING_DATA_FAILED
            ' The error is logged only when a table object exists; the state is set to failed
            ' either way.
            If modGlobals.TableObj IsNot Nothing Then WriteErrorToFile("cController", "ReadDataFromController", ControlNumber, modGlobals.TableObj.TableCmd, ex.ToString(), 0, False, "", False)
        End Try
    End Sub

    ''' <summary>
    ''' Tables shown with set parameters go to ReadSetDataDone instead. Otherwise, on a successful
    ''' conversion the GUI layout is applied and the refresh timer starts for refreshing tables. On
    ''' a failed conversion the page is cleared and the state becomes SHOW_DATA_FAILED.
    ''' </summary>
    Public Overridable Sub ReadDataDone()
        WriteLoggerFile("cController", "ReadDataDone", 0, 0, "", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)

        If _DisplayTableSetParameters Then
            ReadSetDataDone()
        Else
            Try
                modMain.ShowCommStatus("", 3, Color.Green)
                ' The "#" in the language text becomes the quoted table name. For example, "Table
                ' # received" with the name Heat becomes "Table  'Heat'  received".
                modGlobals.mySite.UpdateStatusBar(modGlobals.Language("COMMON_ReceiveTableOK").ToString().Replace("#", " '" & modGlobals.TableObj.TableLangaugeName & "' "), Color.Green, 1)
                modGlobals.mySite.UpdateStatusBar(CStr(modGlobals.Language("COMMON_SystemConnect")), Color.Green, 200)

                modGlobals.g_frmMainForm.PrepareForShowControllerTableData(m_dtObjTableData.GetDataTable)
                ' The caption font name, size and style are each chosen by the current connection
                ' type.
                m_oblDataGridDisplay.Initialize(modGlobals.config_set.font_set.TableCaption_FontName(modGlobals.config_set.comm_set.conn_type), CInt(modGlobals.config_set.font_set.TableCaption_FontSize(modGlobals.config_set.comm_set.conn_type)), modGlobals.config_set.font_set.TableCaption_FontStyle(modGlobals.config_set.comm_set.conn_type))

                If modGlobals.TableObj.ShowDownGrid Then modGlobals.TableObj.UpdateLowerGridMethod = AddressOf modGlobals.g_frmMainForm.UpdateDownGrid

                WriteLoggerFile("cController", "ReadDataDone", 0, 0, "Start Convert Data", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                If ConvertTableRawDataToGridView(False) Then
                    WriteLoggerFile("cController", "ReadDataDone", 0, 0, "Set GUI Layout", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                    SetGUILayout()
                    If modGlobals.TableObj.RefreshTable Then modGlobals.ApplicationTimersClassObj.m_timerRefreshTables.Start()
                Else
                    modGlobals.g_frmMainForm.ClearSettingTablesTabPage()
                    m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.SHOW_DATA_FAILED
                End If

                ' Runs after both a successful and a failed conversion; only an exception skips
                ' it.
                modMain.Table_Status(130)
            Catch ex As Exception
                m_enumReadingTableProcessState = DalnoMex.ReadWriteTablesStates.SHOW_DATA_FAILED
                WriteErrorToFile("cController", "ReadDataDone", ControlNumber, modGlobals.TableObj.TableCmd, ex.ToString(), 0, False, "", False)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies the raw bytes into the table structure, then fills the datatable, binds the grid and
    ''' prepares the grid display. Each stage has its own Try, so the log names the stage that
    ''' failed, and any failure returns False. When ForNewHistory is set, the copy is skipped, and
    ''' rows and columns are added only for SpecialHistoryTable types.
    ''' </summary>
    Private Function ConvertTableRawDataToGridView(Optional ForNewHistory As Boolean = False) As Boolean
        Dim blnResult As Boolean = True

        Try
            Try
                WriteLoggerFile("cController", "ConvertTableRawDataToGridView", 0, 0, "Copy Data", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                If Not ForNewHistory Then modGlobals.TableObj.CopyData(DalnoMex.DataDirection.FromController)
            Catch ex As Exception
                WriteErrorToFile("cController", "ConvertTableRawDataToGridView", ControlNumber, modGlobals.TableObj.TableCmd, "Failed to copy data from byte array to structure: " & ex.ToString(), 0, False, "", False)
                Return False
            End Try

            modGlobals.TableObj.SetRowsAndColsNum()

            ' The non-short-circuit Or means SpecialHistoryTable is called even when ForNewHistory
            ' is False.
            If Not ForNewHistory Or SpecialHistoryTable() Then
                WriteLoggerFile("cController", "ConvertTableRawDataToGridView", 0, 0, "Add Rows And Columns To Datatable", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                modGlobals.TableObj.AddRowsAndColumnsToDatatable(m_dtObjTableData)
            End If

            Try
                WriteLoggerFile("cController", "ConvertTableRawDataToGridView", 0, 0, "Convert Data From Structure To Data Table", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                modGlobals.TableObj.ConvertDataFromStructureToDataTable(m_dtObjTableData)
            Catch ex As Exception
                WriteErrorToFile("cController", "ConvertTableRawDataToGridView", ControlNumber, modGlobals.TableObj.TableCmd, "Failed to convert data from structure to data table: " & ex.ToString(), 0, False, "", False)
                Return False
            End Try
            ' Mono's grid makes no columns for those a bound table gains later (the new columns, or a
            ' history's copied in): bind it again.
            modGlobals.g_frmMainForm.dogGrid.DataSource = Nothing
            modGlobals.g_frmMainForm.dogGrid.DataSource = modGlobals.g_frmMainForm.dt_tables

            Try
                ' The format object is initialized only after the grid has been bound to dt_tables
                ' again.
                modGlobals.dogFormat1.Initialize(modGlobals.g_frmMainForm.dt_tables)
                WriteLoggerFile("cController", "ConvertTableRawDataToGridView", 0, 0, "Prepare Grid For Display", 0, modGlobals.config_set.DebugSet.LogStandardTableRead, True, "", False, False)
                blnResult = modGlobals.TableObj.PrepareGridForDisplay(m_oblDataGridDisplay)
                ' The sensor upload happens whenever registration is on, whether or not the grid
                ' preparation succeeded.
                If m_objSensorsDBManager.ISRegister Then UploadTableSensorsRead(modGlobals.TableObj.TableHistorySignature, Nothing, Nothing)
                Return blnResult
            Catch ex As Exception
                WriteErrorToFile("cController", "ConvertTableRawDataToGridView", ControlNumber, modGlobals.TableObj.TableCmd, "Failed to prepare the data grid view control for displaying the table data: " & ex.ToString(), 0, False, "", False)
                Return False
            End Try
        Catch ex As Exception
            WriteErrorToFile("cController", "ConvertTableRawDataToGridView", ControlNumber, modGlobals.TableObj.TableCmd, ex.ToString(), 0, False, "", False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Matches substrings of the table object's ToString text. For example, any text containing
    ''' "PoultryCount" returns True, and so does any text containing "Management".
    ''' </summary>
    Protected Overridable Function SpecialHistoryTable() As Boolean
        If modGlobals.TableObj.ToString().Contains("HistoryViewItemsDefinition") Then
            Return True
        ElseIf modGlobals.TableObj.ToString().Contains("Management") Then
            Return True
        ElseIf modGlobals.TableObj.ToString().Contains("PoultryCount") Then
            Return True
        ElseIf modGlobals.TableObj.ToString().Contains("AnimalCount") Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
