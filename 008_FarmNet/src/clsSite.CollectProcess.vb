Imports System.Threading
Imports DalnoMex
Imports DalnoMex.clsEventsManager
Partial Class clsSite


#Region "Members"

    'Collect Processen===========

    'Collects tse current house object Controller's class, while processing 


    'holds the current collect state in the process of collecting 

    'Holds a list of current house table's history and settings tables to collect

    'Holds all collect details for all house table's history for last collect process done 

    'Holds house numbers for the houses that the process should collect from, after finished the collect proccess in list will be removed from this list

    'Holds if the collect proccess should be stoped

    'Holds the total number of table in the current house reletd tables that the procces is collecting 

    'Holds if collect process running, comes true after the loading house object is done and controller is setup, and stay true untill finished the collect process for all selected houses.


#End Region

#Region "Collect Process Events Handler Functions"

    Private Sub CollectSaveToFileStart(ByVal Info As Object)
        ' An ASCII save only resets the collect form. It is not tracked per house and does not
        ' trigger the upload.
        If Info = "ASCII" Then
            Try
                UpdateCollectForm(CollectFormUpdateControls.TableName, "")
                UpdateCollectForm(CollectFormUpdateControls.FilesProgressBar, 0)
                UpdateCollectForm(CollectFormUpdateControls.HouseProgressBar, 0)
                Dim strMsg As String = Language("COMMON_Saving_Ascii")
                UpdateCollectForm(CollectFormUpdateControls.SaveFile, strMsg)
            Catch ex As Exception
                Utilities.WriteErrorToFile("clsSite", "CollectSaveToFileStart", , , ex.ToString)
            End Try
            Exit Sub
        End If

        ' Info must carry at least three ";"-separated fields: field 1 is the house number and
        ' must convert to Integer, and field 2 is the key that UploadCollectExcelFileToFTP later
        ' uploads as a file path. No Try guards this split, so a shorter or non-numeric message
        ' throws.
        Dim HouseNumber As Integer = CType(Info, String).Split(";"c)(1)
        Dim Sensor As String = CType(Info, String).Split(";"c)(2)

        If m_listIntHousesBeingSavedToExcel Is Nothing Then
            m_listIntHousesBeingSavedToExcel = New Dictionary(Of Integer, Dictionary(Of String, Boolean))
        End If

        Dim SensorSaveStatus As New Dictionary(Of String, Boolean)
        SensorSaveStatus.Add(Sensor, False)

        ' Only the first save-start for a house is recorded. A later start for the same house,
        ' even with a different sensor or file, is ignored.
        If Not m_listIntHousesBeingSavedToExcel.Keys.Contains(HouseNumber) Then
            m_listIntHousesBeingSavedToExcel.Add(HouseNumber, SensorSaveStatus)
        End If

        If Not m_boolAutoCollectRunning Then
            ShowSavingMessage(Language("COMMON_SavingHouse") + " ")
        End If

    End Sub

    Private Sub CollectSaveToFileDone(ByVal Info As Object)

        If Info = "ASCII" Then
            UpdateCollectForm(CollectFormUpdateControls.FilesProgressBar, 100)
            Exit Sub
        End If

        ' Counts every non-ASCII save-done event, even for a house not in the dictionary. When the
        ' count equals the number of houses marked for collect (for example, the 3rd done event
        ' with 3 houses marked), the upload branch runs instead of the per-house update.
        m_intSavedHouseCount += 1

        Dim HouseNumber As Integer = CType(Info, String).Split(";"c)(1)
        Dim Sensor As String = CType(Info, String).Split(";"c)(2)

        If m_listIntHousesBeingSavedToExcel.Keys.Contains(HouseNumber) Then
            If Not config_set.CollectSetting.GetHousesMarkedForCollect(m_strFarmName).Count = m_intSavedHouseCount Then
                Dim SensorSaveStatus As New Dictionary(Of String, Boolean)
                Dim SensorSaveStatusUpdate As New Dictionary(Of String, Boolean)
                ' Rebuilds the house entry with only its first key, now flagged True. Any other
                ' entries for that house are dropped.
                m_listIntHousesBeingSavedToExcel.TryGetValue(HouseNumber, SensorSaveStatus)
                SensorSaveStatusUpdate.Add(SensorSaveStatus.First().Key, True)
                m_listIntHousesBeingSavedToExcel(HouseNumber) = SensorSaveStatusUpdate
                ShowSavingMessage(Language("COMMON_House") + " ", True)
                Utilities.WriteLoggerFile("clsSITE", "CollectSaveToFileDone", , , Sensor, , True, True, , , True)
            Else

                UpdateMainScreenMessage("", False, , , False)
                UpdateUserMessage(Language("COMMON_AllHousesSaved"), 10, , , True)

                ' An upload starts only if the selected method contains "FTP" or "Email".
                If config_set.CollectSetting.FarmCollectPreferences(m_strFarmName).SelectedUploadMethod.Contains("FTP") Or
                    config_set.CollectSetting.FarmCollectPreferences(m_strFarmName).SelectedUploadMethod.Contains("Email") Then

                    ' The upload runs on its own thread so this event handler returns at once. The
                    ' field keeps only the most recently started thread.
                    m_objFileUploaderThread = New Thread(AddressOf UploadCollectExcelFileToFTP)
                    m_objFileUploaderThread.Start()
                End If

            End If

        End If

    End Sub

    Private Sub UploadCollectExcelFileToFTP()

        Dim objFileUploader As FilesUploader.clsFilesUploader = Nothing
        Dim FilesFullPath As List(Of String) = Nothing

        Try
            EventManagerObj.Raise_Event(Events.COLLECT_UPLOAD_FTP_START)
            objFileUploader = New FilesUploader.clsFilesUploader(config_set.CollectSetting.FarmCollectPreferences(m_strFarmName).SelectedUploadMethod)
            FilesFullPath = New List(Of String)

            For Each HouseNumber As String In m_listIntHousesBeingSavedToExcel.Keys
                For Each ExcelFile As KeyValuePair(Of String, Boolean) In m_listIntHousesBeingSavedToExcel(HouseNumber)
                    FilesFullPath.Add(ExcelFile.Key)
                Next
            Next
            ' Cleared before the upload call, so files from a failed upload are not retried. The
            ' next save cycle also starts with an empty dictionary.
            m_listIntHousesBeingSavedToExcel.Clear()

            ' The same call passes both FTP and e-mail settings. The uploader was built with the
            ' selected method.
            objFileUploader.UploadFile(config_set.FTP_Setting.URL, config_set.FTP_Setting.Port, config_set.FTP_Setting.Folder, m_strFarmName,
                                   config_set.FTP_Setting.UserName, config_set.FTP_Setting.PWD, FilesFullPath, config_set.EMail_Setting.AddressesSelectedForReceive, config_set.EMail_Setting.Subject, config_set.EMail_Setting.Sender)

            EventManagerObj.Raise_Event(Events.COLLECT_UPLOAD_FTP_DONE)

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "UploadCollectExcelFileToFTP", , , ex.ToString)
        End Try

        ' Runs whether or not the upload succeeded, because the Catch above only logs the error.
        Utilities.DisposeObject(objFileUploader)
        Utilities.DisposeObject(FilesFullPath)

    End Sub

    ''' <summary>
    ''' Rebuilds both house lists on every call from the flag of each entry: False means still
    ''' saving and True means saved.
    ''' </summary>
    Private Sub ShowSavingMessage(ByVal SaveHouseMessage As String, Optional ByVal IsSaved As Boolean = False)
        m_strSavingMsg = ""
        m_strSavedMsg = ""
        For Each HouseNumber As Integer In m_listIntHousesBeingSavedToExcel.Keys()
            For Each HouseStatus In m_listIntHousesBeingSavedToExcel(HouseNumber)

                If Not HouseStatus.Value Then
                    m_strSavingMsg += HouseNumber & ", "
                Else
                    m_strSavedMsg += HouseNumber & ", "
                End If
            Next

        Next

        ' Strips the trailing ", ", so "1, 2, " becomes "1, 2". An empty list stays "".
        If m_strSavingMsg.Length > 2 Then
            m_strSavingMsg = m_strSavingMsg.Remove(m_strSavingMsg.Length - 2)
        End If

        If m_strSavedMsg.Length > 2 Then
            m_strSavedMsg = m_strSavedMsg.Remove(m_strSavedMsg.Length - 2)
        End If

        If Not IsSaved Then

            ' During an auto collect the saving message is not shown to the user.
            If Not m_boolAutoCollectRunning Then
                UpdateUserMessage(SaveHouseMessage + m_strSavingMsg + " " + Language("COMMON_CollectedData"), 30, , , False)
            End If
        Else

            ' Once no house is still saving, the main screen message is cleared.
            If m_strSavingMsg = "" Then
                UpdateMainScreenMessage("", False, , , False)
            Else
                If Not m_boolAutoCollectRunning Then
                    UpdateMainScreenMessage(Language("COMMON_SavingHouse") + " " + m_strSavingMsg + " " + Language("COMMON_CollectedData"), True, Color.Red.ToArgb, Color.LightGray.ToArgb, True)
                End If
            End If

            UpdateUserMessage(SaveHouseMessage + m_strSavedMsg + " " + Language("COMMON_SuccessfullySaved"), 30, , , False)

        End If

    End Sub

    'when the collect proccess is finished, the collect finished event is raised, it's clean collect varables
    Private Sub CollectProcessDoneEventHandler()
        Utilities.WriteLoggerFile("clsSite", "CollectFinshed (event Handler for the EventManagerObj.CollectProcessFinished event)", , , "Collect Finshed", , True, , , , True)
        'call collect finished handler
        CollectProcessDone()
    End Sub

    'in case of error while collecting, resumes the collect process
    Private Sub CollectErrorHandler()
        _COLLECT_STATE_ERROR()
    End Sub

    'called by a main form event, triggered by a waits request 
    'Wait to Abort the current collect process
    Private Sub HandleAbortCollectingRequest()
        Utilities.WriteLoggerFile("clsSite", "HandleAbortCollectingRequest", , , "Receive request for aborting collect process", , True, , , , True)
        ' Emptying the house list and returning to house selection leaves no house to collect, so
        ' the process ends at the next state step.
        m_boolAbortCollectingProcess = True
        ' The house list must be non-null here.
        m_listIntHousesNumberToCollect.Clear()
        _COLLECT_GET_HOUSE()
    End Sub

    Private Sub HandleCollectUploadToFTPStartEvent()
        Utilities.WriteLoggerFile("clsSite", "HandleCollectUploadToFTPStartEvent", , , "START Collect Upload To FTP", , True, True, , , True)
        UpdateCollectForm(CollectFormUpdateControls.TableName, "")
        UpdateCollectForm(CollectFormUpdateControls.FilesProgressBar, 0)
        UpdateCollectForm(CollectFormUpdateControls.HouseProgressBar, 0)

        UpdateCollectForm(CollectFormUpdateControls.SaveFile, Language("COMMON_UploadCollectExcelSTART"))
    End Sub

    Private Sub HandleCollectUploadToFTPDone()
        Utilities.WriteLoggerFile("clsSite", "CollectUploadToFTPDone", , , "DONE Uploading Collect Excel file to FTP", , True, True, , , True)
        UpdateCollectForm(CollectFormUpdateControls.SaveFile, Language("COMMON_UploadCollectExcelEND"))
    End Sub

#End Region

#Region "Collect Process control Functions"

    'Gets next house number from the list of the house members that rquested to be Collected, and creates a new house object of that house member in m_objHouseInCollect, that if finished to collect all houses it changes the
    'collect state to COLLECT_PROCESS_FINISHED 
    Private Sub GetNextHouseToCollect()
        Dim intPossition As Integer = 0
        Dim boolCantFindControllerObject As Boolean = False

        Try

            ' in case all houses in list are checked and none match with Controller objects on the site Device tree, make sure that we dont end before eproccing all houses in list
            If DoneCollectAllHousesInList(boolCantFindControllerObject) Then
                _COLLECT_PROCESS_FINISHED()
                Exit Sub
            ElseIf boolCantFindControllerObject Then
                Utilities.WriteErrorToFile("clsSite", "DoneCollectAllHousesInList", , , "No match controller object found, try get the next in the list", , False)
                Exit Sub
            End If


        Catch ex As Exception
            ' After an exception the code still falls through to the next state, so the process
            ' moves on even when the house lookup threw.
            Utilities.WriteErrorToFile("clsSite", "GetNextHouseToCollect", , , ex.ToString)
        End Try


        'Change Collect state to load tables (history and settings) for current Controller in collect
        _NEXT_COLLECT_STATE()

    End Sub

    'Loads the selected house's reletd tables selected for collect as table's history into m_objListHistoryTablesToCollect, if this list is empty, or can't be found, moves to the next house in collection process.
    Private Sub LoadTablesToCollectForHouse()
        Utilities.WriteLoggerFile("clsSite", "LoadTablesToCollectForHouse", , , "GET TABLES SELECTED FOR COLLECT", , True, , , , False)
        Try

            'Get collected tables to collect for the current house in process            
            Dim tablesToCollect As List(Of String) = config_set.CollectSetting.GetHouseTablesMarkedForCollect(m_strFarmName, m_objHouseInCollect.ControlNumber)

            ' In a remote collect, the server's table list replaces the one read from the config.
            ' The configured list is discarded.
            If m_boolRemoteCollectInProcess Then

                tablesToCollect = g_objSensorsDBManager.TablesToCollect


                If tablesToCollect.Count = 0 Then
                    'No Tables 

                    Utilities.WriteErrorToFile("clsSite", "LoadTablesToCollectForHouse", m_objHouseInCollect.ControlNumber, , "List of the Tables selected for collect in server is empty - move to the next house", , False)

                    _COLLECT_GET_HOUSE()

                    Exit Sub
                End If
            Else


                If tablesToCollect.Count = 0 Then
                    'No Tables 

                    Utilities.WriteErrorToFile("clsSite", "LoadTablesToCollectForHouse", m_objHouseInCollect.ControlNumber, , "List of the Tables selected for collect is empty - move to the next house", , False)

                    _COLLECT_GET_HOUSE()

                    Exit Sub
                End If
            End If


            'Set list of controller tables to collect in current controller object 
            m_objHouseInCollect.ClearCollectRelaytedTablesList()
            m_objHouseInCollect.SetTableForCollectList(tablesToCollect)
            'Set List of tables for collec to House collection manager 
            m_objListHistoryTablesToCollect = m_objHouseInCollect.GetCollectHistoryTablesList()


            'Check if HistoryTables are found for collecting

            'Move to collecting State


            If m_objListHistoryTablesToCollect IsNot Nothing AndAlso m_objListHistoryTablesToCollect.Count > 0 Then
                ' Only history tables are counted. Non-history tables are not part of this total.
                m_intTotalTablesCollecting = m_objListHistoryTablesToCollect.Count
                _NEXT_COLLECT_STATE()
            Else
                'No Tables 
                Utilities.WriteErrorToFile("clsSite", "GetHouseTablesToCollect", m_objHouseInCollect.ControlNumber, , "m_objListHistoryTablesToCollect has not tables listed for collect", , False)

                _COLLECT_GET_HOUSE()
            End If

        Catch ex As Exception
            Utilities.WriteErrorToFile("clsSite", "LoadTablesToCollectForHouse", m_objHouseInCollect.ControlNumber, , "failed to GetCollectHistoryTablesList: " + ex.ToString)

            m_objCollect.SetCollectError(ERROR_CODE.COLLECT_CONTROLLER_TABLE_HISTORY_FAILED, "failed to GetCollectHistoryTablesList: " + ex.ToString)

            ' The state still advances instead of going back to house selection. The failure is
            ' recorded in m_objCollect with its error code.
            _NEXT_COLLECT_STATE()
        End Try
    End Sub

    'Creates a new House Collect Details Datatable for history table's collect process. 
    Private Sub GetHouseDetailsTableForCollect()
        Utilities.WriteLoggerFile("clsSite", "GetHouseDetailsTableForCollect", m_objHouseInCollect.ControlNumber, , "CREATE HOUSE DETAILS TABLE FOR COLLECT", , True, , , , False)

        'Create House Details datatable
        m_objdtCollectedHouseDetails = m_objHouseInCollect.CreateHouseDetailsTableForCollect(m_objListHistoryTablesToCollect)

        'After HouseDetails DataTable has been successfully created , all history tables for collect can be read - (History tables are tabels that have row data for 24 hours , while other tables will be read from modbus).

        'Change Collect state
        _NEXT_COLLECT_STATE()
    End Sub

    'Reads the next member of m_objListHistoryTablesToCollect, copy read Data form the current Controller Members Object and parse it to the house's collect History manager memebrs  
    Private Sub ReadHouseCollectedTablesToPCDataBase()

        Dim objCollectPreferences As CollectPreferences = config_set.CollectSetting.FarmCollectPreferences(m_strFarmName)

        If m_boolRemoteCollectInProcess Then
            ' A remote collect never writes ASCII, writes Excel only if the server asks for it,
            ' and never uploads.
            objCollectPreferences.CollectToAscii = False
            objCollectPreferences.CollectToExcel = g_objSensorsDBManager.SaveLocalyToEXCEL
            objCollectPreferences.SelectedUploadMethod = "NONE"
        End If

        Utilities.WriteLoggerFile("clsSite", "ReadHouseCollectedTablesToPCDataBase", m_objHouseInCollect.ControlNumber, , "START COLLECTING HOUSE " & m_objHouseInCollect.ControlNumber.ToString & " TABELS", , True, , , , False)

        m_objCollect.StartCollecting(m_objHouseInCollect, m_objListHistoryTablesToCollect, m_objdtCollectedHouseDetails, objCollectPreferences, Lang.ENGLISH, False)

        'get Next Table to collect
        _NEXT_COLLECT_STATE()

    End Sub

    Private Sub CollectNoneHistoryTables()
        m_enumCollectState = CollectStates.COLLECTING
        Utilities.WriteLoggerFile("clsSite", "CollectNoneHistoryTables", , , "START UPLOAD NONE HISTORY DATA ", , True, , , , True)
        For Each objNoneHistoryTable In m_objListNoneHistoryTablesToCollect
            Utilities.WriteLoggerFile("clsSite", "CollectNoneHistoryTables", , , "START Collecting " & objNoneHistoryTable.TableName, , True, , , , False)
            Try

                'Read Table Relayted tabels 
                If DirectCast(objNoneHistoryTable, SolnoLio.cTable).ReadRelatedTables() Then

                    'Set current controller as the router to the modbus table
                    DirectCast(objNoneHistoryTable, SolnoLio.cHistoryTable).CurrentControllerTableIndex = m_objHouseInCollect.RequestedControlleHistoryTableCurrentIndex

                    If objNoneHistoryTable.ReadData(m_objHouseInCollect.ControlNumber, 0) Then
                        'Parse read data from modbus Table communication object  into House hitoryTable object
                        objNoneHistoryTable.CopyData(DalnoMex.DataDirection.CONTROLLER_TO_OBJ)

                        ' DequeueData is called only when some base class of the table (not its
                        ' own class) has "History" in its name.
                        If IsHistoryTableObject(objNoneHistoryTable) Then
                            ' Dequeue From CurrentData
                            objNoneHistoryTable.DequeueData()
                        End If

                        'Store collected data

                        'get a datatable with views options

                        Dim newDataGridTable As New datagridTable
                        ' The main form's dt_tables is shared, so it is reset before each table to
                        ' give every table a fresh layout.
                        g_frmMainForm.dt_tables.Reset()
                        newDataGridTable.Initialize(g_frmMainForm.dt_tables)

                        newDataGridTable.GetDataTable.TableName = objNoneHistoryTable.TableName
                        'get a new table object values (registers description)
                        objNoneHistoryTable.SetRowsAndColsNum()

                        objNoneHistoryTable.AddRowsAndColumnsToDatatable(newDataGridTable)

                        'copy values to a datatable with views options
                        objNoneHistoryTable.ConvertDataFromStructureToDataTable(newDataGridTable)

                        'Update Read Data in server for On Demand request.
                        m_objHouseInCollect.UpdateSensorsReadAfterCollect(newDataGridTable.GetDataTable, objNoneHistoryTable, objNoneHistoryTable.TableHistorySignature)

                    Else
                        Utilities.WriteErrorToFile("clsSite", "CollectNoneHistoryTables", , , "Failed To Read " & objNoneHistoryTable.TableName)


                    End If
                Else
                    Utilities.WriteErrorToFile("clsSite", "CollectNoneHistoryTables", , , "Failed To Reading " & objNoneHistoryTable.TableName & " relayted tables")
                End If

                objNoneHistoryTable = Nothing

            Catch ex As Exception
                Utilities.WriteErrorToFile("clsSite", "CollectNoneHistoryTables", , , "Error in collecting " & objNoneHistoryTable.TableName & ":" & vbNewLine & ex.ToString)

                objNoneHistoryTable = Nothing

            End Try
        Next
        ' The list is released once all non-history tables have been processed.
        m_objListNoneHistoryTablesToCollect = Nothing
        ' When an upload method is set, the process goes to the upload state instead of picking
        ' the next house.
        If Not config_set.CollectSetting.FarmCollectPreferences(m_strFarmName).SelectedUploadMethod = "NONE" Then
            m_enumCollectState = CollectStates.COLLECT_START_UPLOAD_FILE
        Else
            _COLLECT_GET_HOUSE()
        End If

    End Sub

#End Region

#Region "Collect Process general state handlers"

    Private Sub _NEXT_COLLECT_STATE()
        ' Relies on the declared order of CollectStates, because adding 1 moves to the next
        ' declared state. Reordering or inserting enum values changes the collect flow.
        m_enumCollectState += 1
    End Sub

    'Get Next House in the House List for collect
    Private Sub _COLLECT_GET_HOUSE()
        m_enumCollectState = CollectStates.COLLECT_GET_HOUSE
    End Sub

    'when finishing collecting all houses, this state changes to secure ending
    Private Sub _COLLECT_PROCESS_FINISHED()
        m_enumCollectState = CollectStates.COLLECT_FINISHED
    End Sub

    ''' <summary>
    ''' Idle also clears the auto, remote and countdown flags, so CollectInProcess returns False
    ''' afterward.
    ''' </summary>
    Private Sub _COLLECT_STATE_IDLE()
        m_enumCollectState = CollectStates.COLLECT_IDLE
        m_boolAutoCollectRunning = False
        m_boolRemoteCollectInProcess = False
        m_boolAutoCollectCountdownStart = False
    End Sub

    'while error in collecting, if error codes changes to trouble shot, retry or skip 
    Private Sub _COLLECT_STATE_ERROR()
        m_enumCollectState = CollectStates.COLLECT_ERROR
    End Sub

    'next state should be read Houseing settings table , "S ; house tabel ; setdate;"
    Private Sub _COLLECT_NONE_HISTORY_TABLES()
        m_enumCollectState = CollectStates.COLLECT_NONE_HISTORY_TABLE

    End Sub

    Private Function IsHistoryTableObject(ByVal _objTable As Object) As Boolean
        Try

            ' The walk starts at the base type, so the object's own class name is never tested. It
            ' stops when BaseType returns Nothing at the top of the hierarchy.
            Dim objType As Type = _objTable.GetType().BaseType

            Dim i As Integer = 1
            While Not objType Is Nothing
                If objType.Name.Contains("History") Then Return True
                Debug.WriteLine("objType name: {0} , {1}", objType.Name, i)
                objType = objType.BaseType
                i += 1

            End While

            Return False

        Catch ex As Exception
            ' After a logged exception the function returns the default value, False.
            Utilities.WriteErrorToFile("clsSite", "IsHistoryTableObject", , , ex.ToString)
        End Try
    End Function

#End Region

#Region "Public Collect Process Functions"

    Public Function CollectInProcess() As Boolean

        ' A cancelled task always reports False, even while the auto-collect flag is set or the
        ' state is not idle.
        If (m_boolAutoCollectRunning OrElse m_enumCollectState <> CollectStates.COLLECT_IDLE) AndAlso Not m_boolCollectTaskCanceled Then
            Return True
        Else
            Return False
        End If

    End Function


    Private Function GetUploadFileFullName() As String

        ' Uses only row 0, so an empty details table throws. Example: folder C:\Data, farm F1,
        ' flock 5, house A gives C:\Data\F1\<flock label>_5\<house label>_A\EXCEL_Files\<flock
        ' label>_5<house label>_A.xls. The file name has no separator between the flock and house
        ' parts.
        Dim strFullName As String = m_objdtCollectedHouseDetails.Rows(0)("CollectTargetFolder") & "\" & m_strFarmName & "\"

        Dim strSubDir As String = Language("COMMON_Flock1") & "_" & m_objdtCollectedHouseDetails.Rows(0)("FlockNumber")
        Dim HouseName As String = Language("COMMON_House") & "_" & m_objdtCollectedHouseDetails.Rows(0)("HouseName")

        strFullName += strSubDir + "\" + HouseName + "\EXCEL_Files\"

        Return strFullName + strSubDir + HouseName + ".xls"

    End Function

#End Region

End Class
