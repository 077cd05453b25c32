' Loads a controller's language file into a key-to-text collection, builds the controller menu and
' uses it to list the tables that can be collected, and keeps the list of tables chosen for a
' collect and the tables related to each one. ReadCSV fills m_objLanguageControl, which
' SetHotKeysCaption later reads for captions. BuildMenu creates m_objControllerMenus and, when the
' build succeeds, calls SetAvailableTablesForCollect, which reads the History and Scale menus.
' AddCollectTableToCollectList, GetTablesNamesAndKeys and CreateHouseDetailsTableForCollect all
' look up names through those menus, so a collect summary needs the menu built first. Several
' overridable members are empty here and left for controller-specific subclasses.
Imports DalnoMex
Imports SolnoLio

Partial Public MustInherit Class cController

#Region "class members"

#End Region

#Region "methods"
    ''' <summary>
    ''' Rebuilds the language collection from a tab-separated file: column 0 is the key, column 1
    ''' the English text and column languageIndex the current language. If the file does not exist,
    ''' nothing changes and the previous collection stays in use.
    ''' </summary>
    Private Sub ReadCSV()
        Dim objLanguage As ControllerLanguage
        Dim lines As List(Of String)
        Dim splitline() As String
        Dim intLanguageLinesStart As Integer
        Dim DevicesLanguageLinesList As New List(Of List(Of String))
        Dim ZonesLanguageLinesList As New List(Of List(Of String))

        Dim key_i As Int16 = 0
        Dim boolLanguageFileExist As Boolean

        boolLanguageFileExist = My.Computer.FileSystem.FileExists(m_strControlTypeLanguageFile)

        If boolLanguageFileExist Then
            Try
                ' The old collection is emptied and disposed before a new one is created, so keys
                ' from an earlier file never mix with the new ones.
                If m_objLanguageControl IsNot Nothing Then
                    m_objLanguageControl.RemoveAll()
                End If

                Utilities.DisposeObject(m_objLanguageControl)
                m_objLanguageControl = New LanguageCollection(config_set.global_set.languageIndex)
                lines = System.IO.File.ReadAllLines(m_strControlTypeLanguageFile).ToList

                ' Controller types in the enum range CHK32..LC31 have both a device group section
                ' and a zones section. The AC family has only devices. Any other type has neither,
                ' and its language rows start right after END_OF_MENU_ITEMS.
                If ControlType >= ControllerType.CHK32 And ControlType <= ControllerType.LC31 Then
                        Dim DevicesFirstLine As Integer = Utilities.SearchStringInLines("START_OF_DEVICE_GROUP", lines, False) + 1
                        Dim DevicesLastLine As String = Utilities.SearchStringInLines("END_OF_DEVICE_GROUP", lines, False) - 1
                        Dim ZonesFirstLine As Integer = Utilities.SearchStringInLines("START_OF_ZONES", lines, False) + 1
                        Dim ZonesLastLine As String = Utilities.SearchStringInLines("END_OF_ZONES", lines, False) - 1
                        ' The section lies strictly between its markers. For example, START at
                        ' index 10 and END at index 40 give first=11 and last=39, so GetRange
                        ' takes 39-11+1 = 29 lines.
                        Dim DevicesLines As List(Of String) = lines.GetRange(DevicesFirstLine, DevicesLastLine - DevicesFirstLine + 1)
                        Dim ZonesLines As List(Of String) = lines.GetRange(ZonesFirstLine, ZonesLastLine - ZonesFirstLine + 1)

                        Utilities.GetLangaugeStringForDevices(DevicesLines, DevicesLanguageLinesList, True)
                        Utilities.GetLangaugeStringForDevices(ZonesLines, ZonesLanguageLinesList, True)

                        ' last+2 is the line after the END_OF_DEVICE_GROUP marker (39+2 = 41 in
                        ' the example above). Language rows are read from that line to the end of
                        ' the file, which assumes the zones section comes before
                        ' END_OF_DEVICE_GROUP.
                        intLanguageLinesStart = DevicesLastLine + 2

                ElseIf Utilities.IsACFamily(ControlType) Then

                    Dim DevicesFirstLine As Integer = Utilities.SearchStringInLines("START_OF_DEVICE_GROUP", lines, False) + 1
                    Dim DevicesLastLine As String = Utilities.SearchStringInLines("END_OF_DEVICE_GROUP", lines, False) - 1
                    Dim DevicesLines As List(Of String) = lines.GetRange(DevicesFirstLine, DevicesLastLine - DevicesFirstLine + 1)

                    Utilities.GetLangaugeStringForDevices(DevicesLines, DevicesLanguageLinesList, True)
                    intLanguageLinesStart = DevicesLastLine + 2

                Else
                        intLanguageLinesStart = Utilities.SearchStringInLines("END_OF_MENU_ITEMS", lines, False) + 1
                    End If

                lines = lines.GetRange(intLanguageLinesStart, lines.Count - (intLanguageLinesStart))
                For Each rowitem As String In lines
                    splitline = rowitem.Split(vbTab)
                    Utilities.RemoveCSVAddedQuotationMarks(splitline)
                    objLanguage = New ControllerLanguage(config_set.global_set.languageIndex)
                    objLanguage.key = splitline(key_i)

                    objLanguage.KeyLanguagesStr.Add(splitline(key_i))  'key
                    objLanguage.KeyLanguagesStr.Add(splitline(1))      'English
                    ' The entry holds three strings in a fixed order (key, English, current
                    ' language), and KeyLanguagesStr is indexed by that position.
                    objLanguage.KeyLanguagesStr.Add(splitline(config_set.global_set.languageIndex))  'current language
                    ' A duplicate key makes Add throw. That row is logged and skipped, the first
                    ' occurrence is kept and the loop goes on.
                    Try
                        m_objLanguageControl.Add(objLanguage, splitline(key_i))
                    Catch ex As Exception
                        Utilities.WriteErrorToFile("cController", "ReadCSV", m_intControllerNumber, 0, "Duplicate key value(" & splitline(0) & ") found in language File", 0, False, "", False)
                    End Try
                Next
                ' The device and zone rows go to the overridable hook, which is empty in this
                ' class. A failure there is logged on its own, so the language collection that was
                ' already filled is kept.
                Try
                    SetLanguageForDevices(DevicesLanguageLinesList, ZonesLanguageLinesList)
                Catch ex As Exception
                    Utilities.WriteErrorToFile("cController", "ReadCSV", m_intControllerNumber, 0, "{SetLanguageForDevices}" & ex.ToString, 0, False, "", False)
                End Try

            Catch ex As Exception
                Utilities.WriteErrorToFile("cController", "ReadCSV", m_intControllerNumber, 0, "General" & ex.ToString, 0, False, "", False)
            End Try

        End If
    End Sub 'ReadCSV

    ''' <summary>
    ''' Becomes True as soon as BuildMenu has constructed the menu object, even if that menu's own
    ''' BuildMenu returned False.
    ''' </summary>
    Public Function MenuCreated() As Boolean
        Return m_objControllerMenus IsNot Nothing
    End Function
    ''' <summary>
    ''' The menu is built only for a known firmware (major version above 0). It is built from the
    ''' language file, the controller type, the major/minor/revision triple and the vent mode name.
    ''' The list of collectable tables is refreshed only on success. Any exception is logged and
    ''' makes the function return False.
    ''' </summary>
    Public Overridable Function BuildMenu() As Boolean
        Dim boolMenuBuildUp As Boolean = False
        Try
            If m_intControllerVerMajor > 0 Then
                m_objControllerMenus = New clsControllerMenu(m_strControlTypeLanguageFile)
                boolMenuBuildUp = m_objControllerMenus.BuildMenu(m_enumControllerType, {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, VentMode.ToString)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController", "BuildMenu", m_intControllerNumber, 0, "General" & ex.ToString, 0, False, "", False)
        End Try

        If boolMenuBuildUp Then
            SetAvailableTablesForCollect()
        End If

        Return boolMenuBuildUp
    End Function 'BuildMenu

    ''' <summary>
    ''' Re-enters itself on the UI thread through Invoke when called from another thread, because it
    ''' changes ToolStrip items.
    ''' </summary>
    Public Sub SetHotKeysCaption()
        If g_frmMainForm.InvokeRequired Then
            g_frmMainForm.Invoke(New SetHotKeysCaptionDelegate(AddressOf SetHotKeysCaption))
        Else
            Try
                ' The first Count items named HotKey0, HotKey1, ... are shown. Each gets as its
                ' text the language string for the value stored under the i-th key, and the key
                ' itself as its Tag. All later items in the drop-down are hidden. For example, 3
                ' keys and 8 items show HotKey0-2 and hide HotKey3-7.
                Dim max As Integer = m_listStrHotHeysCaptionKeys.Count - 1
                Dim intHotkeyNumber As Integer

                For intHotkeyNumber = 0 To max
                    DirectCast(g_frmMainForm.ToolStrip1.Items("btnHotKeys"), ToolStripDropDownButton).DropDownItems("HotKey" & intHotkeyNumber).Visible = True
                    DirectCast(g_frmMainForm.ToolStrip1.Items("btnHotKeys"), ToolStripDropDownButton).DropDownItems("HotKey" & intHotkeyNumber).Text = m_objLanguageControl.Item(m_listStrHotHeysCaptionKeys.Item(m_listStrHotHeysCaptionKeys.Keys(intHotkeyNumber)))
                    DirectCast(g_frmMainForm.ToolStrip1.Items("btnHotKeys"), ToolStripDropDownButton).DropDownItems("HotKey" & intHotkeyNumber).Tag = m_listStrHotHeysCaptionKeys.Keys(intHotkeyNumber)
                Next
                For intHotkeyNumber = m_listStrHotHeysCaptionKeys.Count To DirectCast(g_frmMainForm.ToolStrip1.Items("btnHotKeys"), ToolStripDropDownButton).DropDownItems.Count - 1
                    DirectCast(g_frmMainForm.ToolStrip1.Items("btnHotKeys"), ToolStripDropDownButton).DropDownItems("HotKey" & intHotkeyNumber).Visible = False
                Next

            Catch ex As Exception
                Utilities.WriteErrorToFile("cController", "SetHotKeysCaption", m_intControllerNumber, 0, "{C}" & ex.ToString, 0, False, "", False)
            End Try
        End If
    End Sub

    Protected Overridable Sub SetLanguageForDevices()
    End Sub

    Protected Overridable Sub SetControllerMainScreenUniqParametersNames()
    End Sub

#End Region


    ''' <summary>
    ''' Matches by substring of the runtime type name, and an exclusion always wins. For example, a
    ''' type named HistoryWeight with part "Weight" and exclusion "History" gives False.
    ''' </summary>
    Protected Function CheckTableObjName(_TableObj As cTable, TablePartName As String, Optional ExcludeStrings As List(Of String) = Nothing) As Boolean
        If ExcludeStrings IsNot Nothing Then
            For Each _str As String In ExcludeStrings
                If _TableObj.GetType.Name.Contains(_str) = True Then
                    Return False
                End If
            Next
        End If
        If _TableObj.GetType.Name.Contains(TablePartName) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    Protected Overridable Sub SetLanguageForDevices(DevicesList As List(Of List(Of String)), ZonesList As List(Of List(Of String)))
    End Sub

#Region "Upadate sensors read after collect (break to database)"
    ''' <summary>
    ''' When no table is passed, a copy of the current table data is uploaded, so the upload does
    ''' not work on the live DataTable.
    ''' </summary>
    Public Overridable Sub UpdateSensorsReadAfterCollect(SensorReadDatatable As DataTable, TableCollected As Object, TableSignature As UInteger)
        If SensorReadDatatable Is Nothing Then
            SensorReadDatatable = m_dtObjTableData.GetDataTable.Copy
        End If
        UploadTableSensorsRead(TableSignature, SensorReadDatatable, TableCollected)
    End Sub

    ''' <summary>
    ''' Stores the history table index and master signature that later history requests use.
    ''' </summary>
    Public Sub UpdateDBProperties(TableDBIndex As ULong, MasterSignature As String)
        m_intRequestedControlleHistoryTableCurrentIndex = TableDBIndex
        m_strControllerDBMasterSignature = MasterSignature
    End Sub
#End Region


    Public Overridable Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)
    End Sub


    Public Overridable Sub SetReferenceToHistoryCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)
    End Sub

    ''' <summary>
    ''' Shows a history table in the grid: it sets the current table, toggles the graph button,
    ''' prepares the form and initialises the grid fonts for the active connection type. It then
    ''' converts the raw data and lays out the GUI, or clears the settings tab page if the
    ''' conversion fails.
    ''' </summary>
    Public Sub LoadHistoryTableOnScreen(HistoryTable As cTable)
        Try
            ' A SiloEvents table is shown only when DisplaySiloEvent was set. The flag is cleared
            ' again below, so each explicit request allows only one display.
            If HistoryTable.GetType.Name = "SiloEvents" And DisplaySiloEvent = False Then
                'in case of AC2000 - silo alaram or Event occurs Table of System Events will be reload automatic and it is unwanted
                Exit Sub
            End If
            TableObj = HistoryTable
            g_frmMainForm.btnGraph.Visible = TableObj.EnableDisableGraph
            g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph
            g_frmMainForm.PrepareForShowControllerTableData(m_dtObjTableData.GetDataTable)
            m_oblDataGridDisplay.Initialize(config_set.font_set.TableCaption_FontName(CInt(config_set.comm_set.conn_type)), config_set.font_set.TableCaption_FontSize(CInt(config_set.comm_set.conn_type)), config_set.font_set.TableCaption_FontStyle(CInt(config_set.comm_set.conn_type)))

            If ConvertTableRawDataToGridView(True) Then
                SetGUILayout()
            Else
                g_frmMainForm.ClearSettingTablesTabPage()
                ' Returns the reading state machine to actual parameters so that another table can
                ' be requested.
                m_enumReadingTableProcessState = ReadWriteTablesStates.STATE_ACTUAL_PARAMETERS    ' Ready for next reading table, if requested
            End If
            DisplaySiloEvent = False
            Table_Status(TableGuiState.TABLE_DISPLAYED)
        Catch ex As Exception
            ' Errors are not logged when the current table's name is "Silo Events".
            If TableObj.TableName <> "Silo Events" Then
                Utilities.WriteErrorToFile("cController", "LoadHistoryTableOnScreen", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Replaces the map of related tables with an empty one instead of clearing it, so any list
    ''' taken from it earlier is not emptied.
    ''' </summary>
    Public Sub ClearCollectRelaytedTablesList()
        Utilities.DisposeObject(m_listRelaytedTablesForCollectedTable)
        m_listRelaytedTablesForCollectedTable = New SortedList(Of String, List(Of Object))
    End Sub

    ''' <summary>
    ''' Rebuilds the dictionary from table key to language name. When no menu exists it stays empty.
    ''' </summary>
    Protected Sub SetAvailableTablesForCollect()
        'Get the possible collect table from the ini file and add or replace some of them
        'last 100 weight (elimination)
        Dim listTableKeys As New List(Of String)
        Dim listTablesNames As New List(Of String)
        Dim intIndex As Integer = 0

        Utilities.DisposeObject(m_listStrAvailableTablesForCollect)
        m_listStrAvailableTablesForCollect = New Dictionary(Of String, String)
        If m_objControllerMenus Is Nothing Then
            Exit Sub
        End If
        'this section is not released m_objControllerMenus in load farmsList from DB

        For intMenuItemIndex As Integer = 0 To NumberOfMenuItems("History") - 1
            listTableKeys.Add(MenuItemKey("History", intMenuItemIndex))
            listTablesNames.Add(MenuItemName("History", CByte(intMenuItemIndex)))
        Next
        ' These keys are never offered for collect. Both parallel lists are removed at the same
        ' index, which keeps keys and names aligned.
        Dim arrayTableNotAliable = {"History Setup", "Table Of System Events", "Communicator iChip Log", "Last 100 Weight", "Last 24"}
        Dim intRemoveAt As Integer
        For Each item As String In arrayTableNotAliable
            intRemoveAt = listTableKeys.IndexOf(item)
            If intRemoveAt > -1 Then
                listTableKeys.RemoveAt(intRemoveAt)
                listTablesNames.RemoveAt(intRemoveAt)
            End If
        Next item


        'get scale History languge name in  get_MenuItemName
        'ini file are updated with scale history GRSW-295
        If m_objControllerMenus.MenuItemKeyExist("Scale", "Scale History") Then
            listTableKeys.Add("Scale History")
            listTablesNames.Add(m_objControllerMenus.MenuItemName("Scale", "Scale History", config_set.global_set.languageIndex))
        End If

        ' Dictionary.Add throws on a repeated key, so the keys gathered above must be unique.
        For intIndex = 0 To listTableKeys.Count - 1
            m_listStrAvailableTablesForCollect.Add(listTableKeys.Item(intIndex), listTablesNames.Item(intIndex))
        Next
        Utilities.DisposeObject(listTableKeys)
        Utilities.DisposeObject(listTablesNames)

    End Sub

    ''' <summary>
    ''' Outside upload mode the answer comes from the stored collect settings of the farm and house.
    ''' In upload mode it comes from the list given to SetTableForCollectList, and a missing list
    ''' gives False. Any exception is logged and the function falls through to True.
    ''' </summary>
    Protected Function IsTableSelectForCollect(TableName As String) As Boolean
        Try
            If Not m_boolForUpload Then
                Return config_set.CollectSetting.IsTableSelectedForCollectInHouse(mySite.FarmName, m_intControllerNumber, TableName)
            Else
                If m_listStrNamesOfTablesSelectedForCollect Is Nothing Then
                    Utilities.WriteErrorToFile("cController: " & ControllerInfo.strControllerType, "IsTableSelectForCollect", m_intControllerNumber, 0, "The list of tables to collect is empty", 0, False, "", False)
                    Return False
                End If
                Return m_listStrNamesOfTablesSelectedForCollect.Contains(TableName)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController: " & ControllerInfo.strControllerType, "IsTableSelectForCollect", m_intControllerNumber, 0, "(Table Name: " & TableName & ")" & ex.ToString, 0, False, "", False)
        End Try

        Return True
    End Function


    Protected Function AddCollectTableToCollectList(ByRef CollectList As List(Of Object), TableNameKey As String, TableObj As Object) As Boolean
        '====================================================================
        'Add table to Collected table list if the table existed in the Available Table list for collected and this table is not exist in the collected list
        'Parameters:
        '           CollectList: list of collected tables
        '           TableName: Table name that will add to the collected table if not exist
        '====================================================================
        Try
            ' TableObj is late-bound as Object, so TableName and TableLangaugeName are resolved at
            ' run time. The language name comes from the History menu, and the Scale menu is tried
            ' for keys containing "Scale" when History has none.
            TableObj.TableName = TableNameKey
            TableObj.TableLangaugeName = SubMenuItemLangaugeNameByKey("History", TableNameKey)
            If TableObj.TableLangaugeName = "" Then
                If TableNameKey.Contains("Scale") Then
                    TableObj.TableLangaugeName = SubMenuItemLangaugeNameByKey("Scale", TableNameKey)
                End If
            End If
            
            ' Duplicates are detected by TableName (the key stored above). A repeated table object is
            ' disposed and the function returns False.
            If CollectList.FirstOrDefault(Function(f) f.TableName = TableNameKey) Is Nothing Then
                CollectList.Add(TableObj)
                ' CollectList is ByRef both here and in SortCollectList, so after sorting the
                ' caller's variable points to the new sorted list.
                SortCollectList(CollectList)
                Return True
            Else
                Utilities.DisposeObject(TableObj)
            End If
        Catch ex As Exception
            Utilities.WriteErrorToFile("cController: " & ControllerInfo.strControllerType, "TableSelectForCollectStatus", m_intControllerNumber, 0, "(Table Name: " & TableNameKey & ")" & ex.ToString, 0, False, "", False)
            ' On failure the object is not added and False is returned.
            TableObj = Nothing
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keeps, for each collected table name, a list of related table objects with unique TableName
    ''' values. The first related table creates the list. Later tables are appended only if their
    ''' name is new, otherwise False is returned. The shared field _TableRelatedObjectList ends up
    ''' referring to the list last touched.
    ''' </summary>
    Protected Function AddRelaytedTableToCollectTable(CollectedTableName As String, RelaytedTableNameKey As String, TableObj As Object) As Boolean
        TableObj.TableName = RelaytedTableNameKey
        If m_listRelaytedTablesForCollectedTable.Keys.Contains(CollectedTableName) = False Then
            _TableRelatedObjectList = New List(Of Object)
            _TableRelatedObjectList.Add(TableObj)
            m_listRelaytedTablesForCollectedTable.Add(CollectedTableName, _TableRelatedObjectList)
            Return True
        Else
            _TableRelatedObjectList = m_listRelaytedTablesForCollectedTable.Item(CollectedTableName)
            If _TableRelatedObjectList.FirstOrDefault(Function(f) f.TableName = RelaytedTableNameKey) Is Nothing Then
                ' The list is changed in place. Removing and re-adding the same key stores the
                ' same list instance again.
                m_listRelaytedTablesForCollectedTable.Remove(CollectedTableName)
                _TableRelatedObjectList.Add(TableObj)
                m_listRelaytedTablesForCollectedTable.Add(CollectedTableName, _TableRelatedObjectList)
                Return True
            Else
                TableObj = Nothing
                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' Orders by TableName. An element that is not a cTable makes CType throw, which is logged, and
    ''' the list reference is left unchanged.
    ''' </summary>
    Private Sub SortCollectList(ByRef TableObjectList As List(Of Object))
        Try

            TableObjectList = (From f In TableObjectList Order By CType(f, cTable).TableName Select f).ToList


        Catch ex As Exception
            Utilities.WriteErrorToFile("cController", "SortCollectList", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the caller's list instance, not a copy, so changes the caller makes later are seen by
    ''' IsTableSelectForCollect and GetTablesNamesAndKeys.
    ''' </summary>
    Public Sub SetTableForCollectList(TableForCollectList As List(Of String))
        m_listStrNamesOfTablesSelectedForCollect = TableForCollectList
    End Sub

    ''' <summary>
    ''' Produces a single-row HouseDetails table that describes the house and the tables in the
    ''' collect. The values array must stay in the same order and have the same count (16) as the
    ''' column names, because they are matched by position.
    ''' </summary>
    Public Function CreateHouseDetailsTableForCollect(TablesSelectedForCollect As List(Of Object)) As Data.DataTable
        Dim dtTable As New DataTable
        Dim HouseDetailsColumns = {"FarmName", "FarmID", "HouseName", "HouseNumber", "ControllerType", "ControllerVersion", "FlockNumber", "GrowthDay", "ScaleMode", "TemperatureUnits", "WeightUnits",
        "ConnectionType", "CollectedTablesLanguageNames", "CollectedTablesKeyNames", "CollectTargetFolder", "CollectDateAndTime"}
        Dim CollectedTablesLanguageNames As String
        Dim CollectedTablesKeyNames As String
        Dim _listKeyAndLanguageName As SortedList(Of String, String) = GetTablesNamesAndKeys()
        Dim tableName As String
        ' One name per selected table, in the order of the collect list; a key with no language
        ' name throws and is logged individually.
        For intKey As Integer = 0 To TablesSelectedForCollect.Count - 1
            Try
                tableName = TablesSelectedForCollect(intKey).TableName
                If CollectedTablesLanguageNames <> "" Then
                    CollectedTablesLanguageNames &= ","
                    CollectedTablesKeyNames &= ","
                End If
                CollectedTablesLanguageNames &= _listKeyAndLanguageName.Item(tableName)
                CollectedTablesKeyNames &= tableName
            Catch ex As Exception
                Utilities.WriteErrorToFile("cController", "CreateHouseDetailsTableForCollect", m_intControllerNumber, 0, "key: " & tableName & vbCrLf & ex.ToString, 0, False, "", False)
            End Try
        Next
        ' Builds a two-digit-per-part version string. For example, major 3, minor 12 and revision
        ' 5 give "031205".
        If m_strControllerVersion = "" Then
            m_strControllerVersion = String.Format("{0:00}", m_intControllerVerMajor) & String.Format("{0:00}", m_intControllerVerMinor) & String.Format("{0:00}", m_intControllerVerRevision)
        End If
        CheckFlockNumber()
        CheckScaleMode()
        ' Units left unset default to Celsius and KG so that ToString below has a value.
        If IsNothing(m_objTablesConfigurator.TemperatureUnit) Then
            m_objTablesConfigurator.TemperatureUnit = TempUnits.Celsius
        End If
        If IsNothing(m_objTablesConfigurator.WeightUnit) Then
            m_objTablesConfigurator.WeightUnit = WeightUnits.KG
        End If
        Dim Values As Object() = {mySite.FarmName, config_set.global_set.LastFarmConnected_ID, m_strHouseName, m_intControllerNumber,
                                      m_enumControllerType.ToString, m_strControllerActualVersion, m_intFlockNumber,
                                      m_intGrowthDay, m_objTablesConfigurator.ScaleMode, m_objTablesConfigurator.TemperatureUnit.ToString,
                                      m_objTablesConfigurator.WeightUnit.ToString, config_set.comm_set.conn_type.ToString,
                                      CollectedTablesLanguageNames, CollectedTablesKeyNames, config_set.CollectSetting.FarmCollectPreferences(mySite.FarmName).CollectDir,
                                      Now.ToString}
        If dtTable Is Nothing Then
            dtTable = New Data.DataTable("HouseDetails")
        End If
        dtTable.Clear()

        For intCol As Integer = 0 To HouseDetailsColumns.Length - 1
            dtTable.Columns.Add(HouseDetailsColumns(intCol))
        Next
        Dim row As DataRow = dtTable.NewRow
        For intField As Integer = 0 To HouseDetailsColumns.Length - 1
            row.Item(HouseDetailsColumns(intField)) = Values(intField)
        Next

        dtTable.Rows.Add(row)
        ' A copy is returned, so the caller does not share the local table.
        Return dtTable.Copy
    End Function 'CreateHouseDetailsTableForCollect

    ''' <summary>
    ''' Logs the abort and sets the flag that marks the collect process as aborted.
    ''' </summary>
    Private Sub HandleAbortCollectingRequest()
        Utilities.WriteLoggerFile("cController", "HandleAbortCollectingRequest", m_intControllerNumber, 0, "C O L L E C T    A B O R T E D", 0, True, True, "", False, True)
        m_boolAbortCollectingProcess = True
    End Sub

    ''' <summary>
    ''' Maps each selected table key to its language name, in key order. Keys with no language name
    ''' are left out, and a repeated key is kept once.
    ''' </summary>
    Private Function GetTablesNamesAndKeys() As SortedList(Of String, String)
        Dim _TablesNamesWithKeys As New SortedList(Of String, String)
        Dim strTableLanguageName As String
        Dim strmenu As String = "History"
        Dim strTableKey As String
        Dim _strFarmName As String = config_set.global_set.FarmName(config_set.comm_set.conn_type)
        ' If no list was given through SetTableForCollectList, it is loaded from the collect
        ' settings for the farm of the current connection type and kept for later calls.
        If m_listStrNamesOfTablesSelectedForCollect Is Nothing Then
            m_listStrNamesOfTablesSelectedForCollect = config_set.CollectSetting.GetHouseTablesMarkedForCollect(_strFarmName, m_intControllerNumber)
        End If
        For _intTableItems = 0 To m_listStrNamesOfTablesSelectedForCollect.Count - 1
            Try
                strTableKey = m_listStrNamesOfTablesSelectedForCollect.Item(_intTableItems)
                strmenu = "History"
                ' For controllers whose type name does not contain "AC", keys containing "Scale"
                ' are looked up in the Scale menu. All other keys use the History menu.
                If Not m_enumControllerType.ToString.Contains("AC") AndAlso m_listStrNamesOfTablesSelectedForCollect.Item(_intTableItems).Contains("Scale") Then
                    strmenu = "Scale"
                End If
                strTableLanguageName = SubMenuItemLangaugeNameByKey(strmenu, strTableKey)
                If strTableLanguageName <> "" Then
                    If Not _TablesNamesWithKeys.ContainsKey(strTableKey) Then
                        _TablesNamesWithKeys.Add(strTableKey, strTableLanguageName)
                    End If
                End If
            Catch ex As Exception
                Utilities.WriteErrorToFile("cController: " & ControllerInfo.strControllerType, "GetTablesNamesAndKeys", m_intControllerNumber, 0, "key: " & strTableKey & "   MultiLangName: " & strTableLanguageName & vbCrLf & ex.ToString, 0, False, "", False)
            End Try
        Next

        Return _TablesNamesWithKeys

    End Function 'GetTableNamesAndKeys

End Class 'cController
