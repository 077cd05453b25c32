' Drives one RSW2 feeding controller: it reads the controller's main-screen table into numbered
' main-screen parameters, and it opens the control, management, test, calibration, configuration
' and history tables the user asks for. The controller kind (breeder or not) and the firmware
' version decide which table classes are built, how main-screen labels are named and which menu
' file is loaded. The weight unit, feed flags and growth day are held on this object. They are
' refreshed by ReceiveOnce, by main-screen reads and by UpdateVariables, and
' InitiateTablePreferences copies them into the RSW2 preferences object that tables are
' initialised with. Each table request runs the same sequence: release the previous table, pick
' the class, initialise it with the shared preferences and any related tables, then prepare the
' display and start reading.
Imports RSW2_Tables
Imports SolnoLio
Imports Communication
Imports System.Windows.Forms
Imports DalnoMex

''' <summary>
''' RSW2 specialisation of cController; most members here override base hooks, and several are empty
''' or constant because this controller has no hot keys, relay test view or device group names.
''' </summary>
Public Class cControl_Rsw2
    Inherits cController

    Protected Const ALARM_MAINSCREEN_INDEX As Byte = 0

    ''' <summary>
    ''' True when the controller reports feeding by quantity; set by ReceiveOnce, by non-breeder
    ''' main-screen reads and by non-breeder system-parameter edits, and required for non-breeder
    ''' Feed Cycle tables.
    ''' </summary>
    Private m_boolRSW2Feed_By_Qty As Boolean
    ''' <summary>
    ''' True when the controller reports feed cycles; every RSW2 type needs it before the Feed Cycle
    ''' table can be opened.
    ''' </summary>
    Private m_boolRSW2Feed_Cycle As Boolean

    Private Const NOF_RSW2_RELAYS As Integer = 9
    ''' <summary>
    ''' Swaps the configurator created by the base constructor for the RSW2 subclass, because the
    ''' methods below read and write RSW2Type, the version fields and the feed flags on it.
    ''' </summary>
    Sub New(_objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
        ' Sizes the relay layout to NOF_RSW2_RELAYS entries, indexes 0 through 8.
        ReDim _RelaysLayout(NOF_RSW2_RELAYS - 1)
        ' The old configurator is disposed before the field is overwritten, so the base object is
        ' not left holding a replaced instance.
        DisposeObject(m_objTablesConfigurator)
        m_objTablesConfigurator = New Rsw2TablesPreferencesInitiatorObj(_objCommincationMessageAssembly)
    End Sub

    ''' <summary>
    ''' Adjusts main-screen labels for the controller kind, using names that already exist in the
    ''' parameters manager.
    ''' </summary>
    Protected Overrides Sub SetControllerMainScreenUniqParametersNames()
        ' Breeders keep separate female and male feed lines, so the feed-related keys get a Female
        ' or Male prefix, and the two inventory keys get an inventory suffix.
        Select Case m_objTablesConfigurator.RSW2Type
            Case RSW2_TYPES.Breeder
                m_objMainScreenParametersManager.UpdateItemNameByKey(26, "Female " & m_objMainScreenParametersManager.GetItemNameByKey(26), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(25, "Female " & m_objMainScreenParametersManager.GetItemNameByKey(25), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(101, m_objMainScreenParametersManager.GetItemNameByKey(101) + " inventory", m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(179, "Female " & m_objMainScreenParametersManager.GetItemNameByKey(179) + "1", m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(190, "Female " & m_objMainScreenParametersManager.GetItemNameByKey(190), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(29, "Male " & m_objMainScreenParametersManager.GetItemNameByKey(29), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(28, "Male " & m_objMainScreenParametersManager.GetItemNameByKey(28), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(102, m_objMainScreenParametersManager.GetItemNameByKey(102) + " inventory", m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(180, "Male " & m_objMainScreenParametersManager.GetItemNameByKey(180), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(207, m_objMainScreenParametersManager.GetItemNameByKey(207), m_intControllerNumber)
                m_objMainScreenParametersManager.UpdateItemNameByKey(89, (m_objMainScreenParametersManager.GetItemNameByKey(89) + " 1"), m_intControllerNumber)
            Case Else
                ' For non-breeders, a "1" is appended to key 179 and key 89 only when the 179 name
                ' is not already its 1-free text plus "1". For example, "Auger" differs from
                ' "Auger1", so both names change; on the next call "Auger1" equals "Auger1", so
                ' nothing is appended again.
                If m_objMainScreenParametersManager.GetItemNameByKey(179) <> (m_objMainScreenParametersManager.GetItemNameByKey(179).Replace("1", "") & "1") Then
                    m_objMainScreenParametersManager.UpdateItemNameByKey(179, (m_objMainScreenParametersManager.GetItemNameByKey(179) & "1"), m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemNameByKey(89, (m_objMainScreenParametersManager.GetItemNameByKey(89) & "1"), m_intControllerNumber)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Refreshes the main screen in two guarded stages. A failed or throwing table read returns
    ''' NoAnswer, while an exception during display returns ReadFailure, so callers can tell a
    ''' silent controller from bad data.
    ''' </summary>
    Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        Try
            If Not ReadMainScreenTable() Then
                Return MainScreenTableReadProcessStates.NoAnswer
            End If
        Catch ex As Exception
            WriteErrorToFile("cControl-Rsw2", "ReadMainScreen", ControlNumber, 0, ex.ToString(), 0, False, "", False)
            Return MainScreenTableReadProcessStates.NoAnswer
        End Try

        Try
            ' All values are cleared first, so any key this pass does not set shows empty rather
            ' than a value left from the previous read.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)

            '****************************************************************
            ' copy alarm status 
            ShowAlarmStatusInMainScreen()

            ' Writes the controller clock into the Time parameter, which the next line copies back
            ' into the main-screen object.
            GetControllerTime()

            m_objMainScreen.Time = m_objMainScreenParametersManager.GetItemValueByKey(MainScreenParametersKeys.Time, m_intControllerNumber)

            ' An empty growth day from the controller falls back to the last cached value. For
            ' example, a read of "12" shows 12 and caches it, and a later read of "" shows 12
            ' again.
            Dim shownGrowthDay As Short = IIf(m_objMainScreen.Growth_Day <> "", m_objMainScreen.Growth_Day, m_intGrowthDay)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Growth_Day, shownGrowthDay, m_intControllerNumber)
            If m_objMainScreen.Growth_Day <> "" Then
                m_intGrowthDay = CInt(m_objMainScreen.Growth_Day)
            End If
            ' Breeders fill target, supplied and daily feed for both lines, plus light, augers and
            ' feeders. Other kinds fill silos, daily feed and augers only, and they also refresh
            ' the feed-by-quantity flag.
            Select Case m_objTablesConfigurator.RSW2Type
                Case RSW2_TYPES.Breeder
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Target_Feed, m_objMainScreen.TargetFeed1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feed_Supplied, m_objMainScreen.FeedSupply1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(29, m_objMainScreen.TargetFeed2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(28, m_objMainScreen.FeedSupply2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Daily_Feed, m_objMainScreen.DailyFeed1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Daily_Feed2, m_objMainScreen.DailyFeed2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Silo_1, m_objMainScreen.Silo1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Silo_2, m_objMainScreen.Silo2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(167, m_objMainScreen.Light, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(179, m_objMainScreen.Auger1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(180, m_objMainScreen.Auger2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(190, m_objMainScreen.Feeder1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(207, m_objMainScreen.Feeder2, m_intControllerNumber)
                    m_boolRSW2Feed_Cycle = m_objMainScreen.RSW2Feed_Cycle
                Case Else
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Silo_1, m_objMainScreen.Silo1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Silo_2, m_objMainScreen.Silo2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Daily_Feed, m_objMainScreen.DailyFeed1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Daily_Feed2, m_objMainScreen.DailyFeed2, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(179, m_objMainScreen.Auger1, m_intControllerNumber)
                    m_objMainScreenParametersManager.UpdateItemValueByKey(180, m_objMainScreen.Auger2, m_intControllerNumber)
                    m_boolRSW2Feed_By_Qty = m_objMainScreen.Feed_By_Qty
                    m_boolRSW2Feed_Cycle = m_objMainScreen.RSW2Feed_Cycle
            End Select


            ' Runs only after every value for this read has been set, so the grid shows one
            ' consistent snapshot.
            LoadMainScreenParametersToGrid()
            Return MainScreenTableReadProcessStates.ReadComplete

        Catch ex As Exception
            WriteErrorToFile("cControl-Rsw2", "ReadMainScreen", ControlNumber, 0, ex.ToString(), 0, False, "", False)
            Return MainScreenTableReadProcessStates.ReadFailure
        End Try

    End Function
    ''' <summary>
    ''' Reads the raw main-screen table and, only when the protocol reports no error, copies its
    ''' data into the object's properties.
    ''' </summary>
    Protected Function ReadMainScreenTable() As Boolean

        Dim ReadSucceeded As Boolean = True

        ' Passes the global reload-protocol flag so that the read can reload its protocol
        ' configuration when asked.
        If _
            m_objMainScreen.ReadMainScreen(m_intControllerNumber, modGlobals.config_set.comm_set.ReloadProtocolConfig) _
            <> ProtocolError.ProtocolErr_NONE Then _
            ReadSucceeded = False

        ' The flag is cleared whether or not the read succeeded, so a reload is requested on just
        ' one read after the flag is raised.
        If modGlobals.config_set.comm_set.ReloadProtocolConfig Then modGlobals.config_set.comm_set.ReloadProtocolConfig = _
            False

        If Not ReadSucceeded Then Return False

        ' Copying happens only on success, so a failed read leaves the previous values in place.
        m_objMainScreen.CopyData(DataDirection.FromController)

        Return True
    End Function

    Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New RSW2_Tables.MainScreen
    End Sub

    ''' <summary>
    ''' Default indexer that maps a main-screen light key onto the table's 1-based "Light" device
    ''' index.
    ''' </summary>
    Default Public Overrides ReadOnly Property LightStatus(ByVal LightMainScreenKey As MainScreenParametersKeys) As String
        Get
            ' Key 167 is the first light, as the main-screen read stores Light there: key 167
            ' gives 167 - 167 + 1 = 1, and key 168 would give 2.
            Dim LightKey As Short = LightMainScreenKey - 167 + 1

            Return m_objMainScreen.DeviceValue("Light", LightKey)
        End Get
    End Property
    ''' <summary>
    ''' Same key-to-index mapping as LightStatus, but reads the "LightDimmer" device values.
    ''' </summary>
    Public Overrides ReadOnly Property DimmerValue(ByVal LightMainScreenKey As MainScreenParametersKeys) As String
        Get
            Dim DimmerKey As Short = LightMainScreenKey - 167 + 1

            Return m_objMainScreen.DeviceValue("LightDimmer", DimmerKey)
        End Get
    End Property

    ''' <summary>
    ''' Reads the management time table and publishes its formatted time in the Time parameter. On a
    ''' failed read or an exception the parameter is set to an empty string, so no earlier time is
    ''' shown as current.
    ''' </summary>
    Private Sub GetControllerTime()
        Dim TableTime As RSW2_Tables.ManagmentTime = New RSW2_Tables.ManagmentTime()
        Dim stCurrentTime As String = ""
        Try
            TableTime.InitializeTable(m_objTablesConfigurator, Nothing)

            ' Data is copied and formatted only when ReadData reports success.
            If TableTime.ReadData(m_intControllerNumber, 0) Then
                TableTime.CopyData(DataDirection.FromController)
                stCurrentTime = TableTime.GetFormatedTime
            End If
            TableTime = Nothing

        Catch ex As Exception
            TableTime = Nothing
        End Try

        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Time, stCurrentTime, m_intControllerNumber)

    End Sub

    ''' <summary>
    ''' Loads controller-wide settings once per connection, and the firmware version chooses the
    ''' source table.
    ''' </summary>
    Public Overloads Overrides Sub ReceiveOnce()

        ' Only major version 7 with minor 3 or higher takes this branch; any other major version
        ' uses ControlSystemParameter below.
        If m_intControllerVerMajor = 7 And m_intControllerVerMinor >= 3 Then
            ' ReceiveOnce for RSW2 7.3
            Dim objTable As Object = New ReciveOnce()
            objTable.InitializeTable(m_objTablesConfigurator)
            m_boolLoadConfigProcessSucceded = objTable.ReadData(m_intControllerNumber, 0)
            If m_boolLoadConfigProcessSucceded Then
                objTable.CopyData(DataDirection.FromController)
                ' Only this newer table reports the RSW2 kind; on the older path RSW2Type keeps
                ' whatever value it already had.
                m_objTablesConfigurator.RSW2Type = objTable.Type
                m_objTablesConfigurator.WeightUnit = objTable.Unit
                m_boolRSW2Feed_By_Qty = objTable.FeedQuantity
                m_boolRSW2Feed_Cycle = objTable.FeedCycle

                objTable = Nothing
            End If

        Else
            ' Older firmware reads the system-parameter table, which supplies the weight unit and
            ' both feed flags but not the controller kind.
            Dim objTable As Object = New ControlSystemParameter()
            objTable.InitializeTable(m_objTablesConfigurator)
            m_boolLoadConfigProcessSucceded = objTable.ReadData(m_intControllerNumber, 0)
            If m_boolLoadConfigProcessSucceded Then
                objTable.CopyData(DataDirection.FromController)
                m_objTablesConfigurator.WeightUnit = objTable.WeightUnit
                m_boolRSW2Feed_By_Qty = objTable.FeedByQty
                m_boolRSW2Feed_Cycle = objTable.FeedCycle
            End If

            objTable = Nothing
        End If

        ' Runs whether or not the settings read succeeded; the outcome stays in
        ' m_boolLoadConfigProcessSucceded for callers.
        InitMainScreenTableData()
    End Sub

    ''' <summary>
    ''' Pushes this controller's type, version and feed flags into the shared configurator after the
    ''' base preferences are set, so tables built later see the current values. The flags copied are
    ''' whatever ReceiveOnce, the last main-screen read or UpdateVariables last stored.
    ''' </summary>
    Overrides Sub InitiateTablePreferences()

        Try
            MyBase.InitiateTablePreferences()

            m_objTablesConfigurator.ControllerType = m_enumControllerType

            m_objTablesConfigurator.ControllerVersionMajor = m_intControllerVerMajor

            m_objTablesConfigurator.ControllerVersionMinor = m_intControllerVerMinor
            m_objTablesConfigurator.ControllerVersionRevision = m_intControllerVerRevision

            m_objTablesConfigurator.RSW2Feed_By_Qty = m_boolRSW2Feed_By_Qty
            m_objTablesConfigurator.RSW2Feed_Cycle = m_boolRSW2Feed_Cycle

        Catch ex As Exception
            ' Errors are logged and swallowed, so the configurator can be left partly updated.
            WriteErrorToFile("cControl-Rsw2", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString(), 0, False, "", False)
        End Try

    End Sub

    ''' <summary>
    ''' Opens the table named by menu and key. The previous table's handlers are detached first,
    ''' then a class is chosen per menu and the table is initialised, shown and read.
    ''' </summary>
    Overrides Sub SetReferenceToRequestedControllerTable(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableLangaugeName As String, ByRef GridEventsRequest As List(Of TableGridEventsHandlerDefinition))

        Try

            ' Removing handlers from the old table stops it from reacting to events after it is
            ' replaced.
            If TableObj IsNot Nothing Then

                TableObj.Remove_Handler()
                TableObj = Nothing
            End If

            ' The related-object list is emptied here because the menu helpers below may add
            ' related tables, such as the date table or the flock number, for the new request.
            ClearTableRelatedObjectsList()
            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName

            ' Menu names are compared in upper case, so "Control" and "CONTROL" both match; a key
            ' that matches no branch leaves TableObj as Nothing, and the call on it below throws
            ' and is only logged.
            Select Case MenuName.ToUpper()

                Case "CONTROL"
                    ControlMenuTables(RequestedTableKey)

                Case "MANAGEMENT"
                    ManagmentMenuTables(RequestedTableKey)

                Case "HISTORY"
                    ' "Last Batch" is a controller table even under History, so it is built like a
                    ' control table.
                    If m_strHistoryTableRequestedKey = "Last Batch" Then
                        ControlMenuTables(RequestedTableKey)
                    Else
                        ' Other history tables are served by the history database manager, which
                        ' is given the save callback first, and the method returns early without
                        ' the common initialise-and-read steps.
                        CType(m_objTablesConfigurator, TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB
                        m_objHistoryDBManager.GetTable(RequestedTableKey, m_strRequestedTableMultiLanguageName)
                        Exit Sub
                    End If

                Case "TEST"
                    TestMenuTables(RequestedTableKey)

                Case "CALIBRATION"
                    CalibrationMenuTables(RequestedTableKey)

                Case "CONFIGURATION"
                    InstallMenuTables(RequestedTableKey)

            End Select
            ' The caption and related list must be set before InitializeTable, because the table
            ' reads them from the configurator during initialisation.
            InitiateRelatedTable()
            m_objTablesConfigurator.TableCaption = RequestedTableLangaugeName
            TableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)

            ' Applies the global language choice and enables the graph button only if the table
            ' supports graphs.
            TableObj.LangCollection.CurrentSelectedLanguage = modGlobals.config_set.global_set.languageIndex

            g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph
            PrepareToShowTable()
            StartReadTableProcess()
        Catch ex As Exception
            WriteErrorToFile("cControl-Rsw2", "Set_Reference", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try


    End Sub

    ''' <summary>
    ''' Maps a control-menu key to its table class; unknown keys leave TableObj unchanged.
    ''' </summary>
    Protected Overridable Sub ControlMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Augers Time"
                TableObj = New RSW2_Tables.ControlAugerTime
            Case "Feed Cycle"
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        ' Breeders need only the feed-cycle flag for this table. Otherwise a
                        ' message is shown and no table is created, so the caller's initialisation
                        ' fails and is logged.
                        If Not m_boolRSW2Feed_Cycle Then
                            MessageBox.Show(Language("COMMON_MSG_FeedCycleNoInfo"), My.Application.Info.ProductName)
                        Else
                            TableObj = New RSW2_Tables.ControlFeedCycle
                        End If
                    Case Else
                        ' Non-breeders need both flags; for example, feed by quantity on with
                        ' cycles off still shows the message.
                        If Not m_boolRSW2Feed_By_Qty Or Not m_boolRSW2Feed_Cycle Then
                            MessageBox.Show(Language("COMMON_MSG_FeedCycleNoInfo"), My.Application.Info.ProductName)
                        Else
                            TableObj = New RSW2_Tables.ControlFeedCycle
                        End If
                End Select

            Case "Feed Time"
                TableObj = New RSW2_Tables.ControlFeedTime
            Case "Light"
                TableObj = New RSW2_Tables.ControlLight
            Case "Male Filling"
                TableObj = New RSW2_Tables.MaleFilling
            Case "Female Filling"
                TableObj = New RSW2_Tables.FemaleFilling
            Case "System Parameters"
                ' Breeders use their own system-parameter table, which UpdateVariables later reads
                ' with a two-value layout.
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        TableObj = New ControlSystemParameterBre()
                    Case Else
                        TableObj = New RSW2_Tables.ControlSystemParameter
                End Select

            Case "Male Feeding"
                TableObj = New RSW2_Tables.ControlMaleFeeding
            Case "Female Feeding"
                TableObj = New RSW2_Tables.ControlFemaleFeeding
            Case "Last Batch"
                TableObj = New RSW2_Tables.HistoryLastBatch
        End Select
    End Sub

    ''' <summary>
    ''' Maps a management-menu key to its table class, adding related tables where one screen edits
    ''' two controller tables.
    ''' </summary>
    Protected Overridable Sub ManagmentMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Silo 1 Inventory"
                TableObj = New RSW2_Tables.ManagmentSilo1Inv
            Case "Silo 2 Inventory"
                TableObj = New RSW2_Tables.ManagmentSilo2Inv
            ' The time table is initialised right away, and the date table is queued as a related
            ' object, so the Time/Date screen reads and writes both.
            Case "Time/Date"
                TableObj = New RSW2_Tables.ManagmentTime
                InitializeRequestedTableObject(TableObj, m_strRequestedTableMultiLanguageName)
                _TableRelatedObjectList.Add(New RSW2_Tables.ManagmentDate)
            Case "Alarm Reset"
                TableObj = New RSW2_Tables.ManagmentAlarmReset
            Case "Alarm Time"
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        TableObj = New ManagmentAlarmTimeBreeder()
                    Case Else
                        TableObj = New RSW2_Tables.ManagmentAlarmTime
                End Select

            ' Breeders use one combined growth-day-and-flock table, while other kinds pair the
            ' growth-day table with a separate FlockNum related table.
            Case "Growth Day & Flock"
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        TableObj = New ManagmentGrowthDayFlockBreeder()
                    Case Else
                        TableObj = New ManagmentGrowthDay()
                        _TableRelatedObjectList.Add(New FlockNum)
                End Select
            Case "New Flock"
                TableObj = New RSW2_Tables.ManagmentNewFlock
        End Select
    End Sub

    ''' <summary>
    ''' Maps a test-menu key to its table class.
    ''' </summary>
    Protected Overridable Sub TestMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Relays"
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        ' Breeders running major version 7, minor 5 or higher use the newer relay
                        ' test layout; other breeders and all other kinds use TestRelays.
                        If m_intControllerVerMajor = 7 And m_intControllerVerMinor >= 5 Then
                            TableObj = New TestRelaysBreNew
                        Else
                            TableObj = New RSW2_Tables.TestRelays()
                        End If

                    Case Else
                        TableObj = New RSW2_Tables.TestRelays()
                End Select
            Case "Silo 1"
                TableObj = New RSW2_Tables.TestSilo1
            Case "Silo 2"
                TableObj = New RSW2_Tables.TestSilo2
            Case "Version"
                TableObj = New RSW2_Tables.TestDisplayVersion
        End Select
    End Sub

    ''' <summary>
    ''' Maps a calibration key to its per-pulse table class; unknown keys leave TableObj unchanged.
    ''' </summary>
    Protected Overridable Sub CalibrationMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feed-1 Per Pulse"
                TableObj = New RSW2_Tables.Feed1PerPulse
            Case "Feed-2 Per Pulse"
                TableObj = New RSW2_Tables.Feed2PerPulse
            Case "Water Per Pulse"
                TableObj = New RSW2_Tables.WaterPerPulse
        End Select
    End Sub

    ''' <summary>
    ''' Maps a configuration key to its table class, with the same 7.5 breeder rule for relay
    ''' functions as the test menu.
    ''' </summary>
    Protected Overridable Sub InstallMenuTables(ByVal RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Relay Function"
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        If m_intControllerVerMajor = 7 And m_intControllerVerMinor >= 5 Then
                            TableObj = New RelaysInstallBreNew
                        Else
                            TableObj = New RSW2_Tables.RelaysInstall()
                        End If
                    Case Else
                        TableObj = New RSW2_Tables.RelaysInstall()
                End Select
            Case "Silo Layout"
                TableObj = New RSW2_Tables.SiloLayout
        End Select
    End Sub

    ''' <summary>
    ''' Builds the history index table for a key, choosing the newer index classes on firmware 7.3
    ''' or higher.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)

        ' Together these lines leave early only when both the stored key and the requested key are
        ' Nothing; in every other case the stored key ends up equal to the requested key.
        If IsNothing(m_strHistoryTableRequestedKey) Then m_strHistoryTableRequestedKey = RequestedTableKey

        If IsNothing(m_strHistoryTableRequestedKey) Then Exit Sub
        m_strHistoryTableRequestedKey = RequestedTableKey

        ' Older firmware offers only five history kinds, so keys such as "Feed And Water" or the
        ' consumption tables match nothing there and _TableObj keeps the caller's value.
        If m_intControllerVerMajor = 7 And m_intControllerVerMinor >= 3 Then
            Select Case RequestedTableKey
                Case "Feed Supply"
                    _TableObj = New RSW2_Tables.HistoryFeedIndexesNew()
                Case "Silo1 Filling"
                    _TableObj = New RSW2_Tables.HistorySilo1FillingIndexesNew()
                Case "Silo2 Filling"
                    _TableObj = New RSW2_Tables.HistorySilo2FillingIndexesNew()
                Case "Feed And Water"
                    _TableObj = New RSW2_Tables.HistoryFeedWaterIndexesNew()
                Case "Alarms"
                    _TableObj = New RSW2_Tables.HistoryAlarmIndexesNew()
                Case "Events"
                    _TableObj = New RSW2_Tables.HistoryEventsIndexesNew()
                Case "Silo 1 Loading and Inventory"
                    _TableObj = New RSW2_Tables.HistoryLoadingSilo1Indexes()
                Case "Silo 2 Loading and Inventory"
                    _TableObj = New RSW2_Tables.HistoryLoadingSilo2Indexes()
                Case "Male Consumption"
                    _TableObj = New RSW2_Tables.HistoryMaleConsuptionIndexes()

                Case "Female Consumption"
                    _TableObj = New RSW2_Tables.HistoryFemaleConsuptionIndexes()
            End Select
        Else
            Select Case RequestedTableKey
                Case "Feed Supply"
                    _TableObj = New RSW2_Tables.HistoryFeedIndexes
                Case "Silo1 Filling"
                    _TableObj = New RSW2_Tables.HistorySilo1FillingIndexes
                Case "Silo2 Filling"
                    _TableObj = New RSW2_Tables.HistorySilo2FillingIndexes
                Case "Alarms"
                    _TableObj = New RSW2_Tables.HistoryAlarmIndexes
                Case "Events"
                    _TableObj = New RSW2_Tables.HistoryEventsIndexes
            End Select

        End If
        ' Initialised without related objects; it runs on whatever _TableObj holds after the
        ' selection.
        _TableObj.InitializeTable(m_objTablesConfigurator, Nothing)
    End Sub

    ''' <summary>
    ''' Builds the history data table for a key, hands it the current controller index and logging
    ''' flag, then starts reading and shows it.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)

        If m_intControllerVerMajor = 7 And m_intControllerVerMinor >= 3 Then

            Select Case RequestedTableKey
                Case "Feed Supply"
                    _TableObj = New RSW2_Tables.HistoryFeedSupplyNew
                Case "Silo1 Filling"
                    _TableObj = New RSW2_Tables.HistorySiloFillingNew
                Case "Silo2 Filling"
                    _TableObj = New RSW2_Tables.HistorySilo2FillingNew
                Case "Feed And Water"
                    _TableObj = New RSW2_Tables.HistoryFeedWaterNew
                Case "Alarms"
                    _TableObj = New RSW2_Tables.HistoryAlarmsNew
                Case "Events"
                    _TableObj = New RSW2_Tables.HistoryEventsNew
                Case "Silo 1 Loading and Inventory"
                    _TableObj = New RSW2_Tables.HistoryLoadingSilo1
                Case "Silo 2 Loading and Inventory"
                    _TableObj = New RSW2_Tables.HistoryLoadingSilo2
                Case "Male Consumption"
                    _TableObj = New RSW2_Tables.HistoryMaleConsuption
                Case "Female Consumption"
                    _TableObj = New RSW2_Tables.HistoryFemaleConsuption
            End Select

        Else

            Select Case RequestedTableKey
                Case "Feed Supply"
                    _TableObj = New RSW2_Tables.HistoryFeedSupply
                Case "Silo1 Filling"
                    _TableObj = New RSW2_Tables.HistorySiloFilling
                Case "Silo2 Filling"
                    _TableObj = New RSW2_Tables.HistorySilo2Filling
                Case "Alarms"
                    _TableObj = New RSW2_Tables.HistoryAlarms
                Case "Events"
                    _TableObj = New RSW2_Tables.HistoryEvents
            End Select

        End If
        ' Index and logging flag are set before initialisation and before StartReadProcess, so the
        ' read begins at the requested record.
        CType(_TableObj, cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        CType(_TableObj, cHistoryTable).LogReadHistory = m_boolLogReadHistory

        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
        CType(_TableObj, cHistoryTable).StartReadProcess()
        PrepareToShowTable()
    End Sub

    ''' <summary>
    ''' Copies values the user just edited back into controller state, reading the table's output
    ''' list by position.
    ''' </summary>
    Public Overrides Sub UpdateVariables()
        Dim ValueList As New List(Of Object)
        Select Case m_objTablesConfigurator.RSW2Type
            Case RSW2_TYPES.Breeder
                ' For the breeder system-parameter table, position 0 is the weight unit and 1 is
                ' the feed-cycle flag.
                If TypeOf TableObj Is ControlSystemParameterBre Then
                    CType(TableObj, ControlSystemParameterBre).UpdateVariables(ValueList)
                    m_objTablesConfigurator.WeightUnit = ValueList(0)
                    m_boolRSW2Feed_Cycle = ValueList(1)
                End If
                If TypeOf TableObj Is ManagmentGrowthDay Then
                    CType(TableObj, ManagmentGrowthDay).UpdateVariables(ValueList)
                    m_intGrowthDay = ValueList(0)
                End If
            Case Else
                ' The non-breeder system-parameter table returns three values: weight unit at 0,
                ' feed by quantity at 1 and feed cycle at 2.
                If TypeOf TableObj Is ControlSystemParameter Then
                    CType(TableObj, ControlSystemParameter).UpdateVariables(ValueList)
                    m_objTablesConfigurator.WeightUnit = ValueList(0)
                    m_boolRSW2Feed_By_Qty = ValueList(1)
                    m_boolRSW2Feed_Cycle = ValueList(2)
                End If
                ' Growth day is the first value of the growth-day table and becomes the fallback
                ' shown when the main screen reports none.
                If TypeOf TableObj Is ManagmentGrowthDay Then
                    CType(TableObj, ManagmentGrowthDay).UpdateVariables(ValueList)
                    m_intGrowthDay = ValueList(0)
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Fills the given list with history tables selected for collection, chosen by firmware version
    ''' and RSW2 kind, then initialises each one.
    ''' </summary>
    Public Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object))
        Try
            ClearTableRelatedObjectsList()

            '*********************************** Collect Create Tables Objects ******************************
            m_objListCollectTables.Clear()

            ' Breeders on 7.3 or higher collect consumption, silo loading, alarms and events;
            ' other kinds on 7.3 or higher collect feed supply, silo filling, feed and water,
            ' alarms and events. Older firmware collects the five older tables.
            If m_intControllerVerMajor = 7 And m_intControllerVerMinor >= 3 Then
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Breeder
                        If IsTableSelectForCollect("Male Consumption") Then AddCollectTableToCollectList(ListCollectTables, "Male Consumption", New HistoryMaleConsuption())
                        If IsTableSelectForCollect("Female Consumption") Then AddCollectTableToCollectList(ListCollectTables, "Female Consumption", New HistoryFemaleConsuption())

                        If IsTableSelectForCollect("Silo 1 Loading and Inventory") Then AddCollectTableToCollectList(ListCollectTables, "Silo 1 Loading and Inventory", New HistoryLoadingSilo1())
                        If IsTableSelectForCollect("Silo 2 Loading and Inventory") Then AddCollectTableToCollectList(ListCollectTables, "Silo 2 Loading and Inventory", New HistoryLoadingSilo2())

                        If IsTableSelectForCollect("Alarms") = True Then AddCollectTableToCollectList(ListCollectTables, "Alarms", New HistoryAlarmsNew())
                        If IsTableSelectForCollect("Events") = True Then AddCollectTableToCollectList(ListCollectTables, "Events", New HistoryEventsNew())
                    Case Else

                        If IsTableSelectForCollect("Feed Supply") = True Then AddCollectTableToCollectList(ListCollectTables, "Feed Supply", New HistoryFeedSupplyNew())
                        If IsTableSelectForCollect("Silo1 Filling") = True Then AddCollectTableToCollectList(ListCollectTables, "Silo1 Filling", New HistorySiloFillingNew())
                        If IsTableSelectForCollect("Silo2 Filling") = True Then AddCollectTableToCollectList(ListCollectTables, "Silo2 Filling", New HistorySilo2FillingNew())
                        If IsTableSelectForCollect("Feed And Water") = True Then AddCollectTableToCollectList(ListCollectTables, "Feed And Water", New HistoryFeedWaterNew())
                        If IsTableSelectForCollect("Alarms") = True Then AddCollectTableToCollectList(ListCollectTables, "Alarms", New HistoryAlarmsNew())
                        If IsTableSelectForCollect("Events") = True Then AddCollectTableToCollectList(ListCollectTables, "Events", New HistoryEventsNew())
                End Select

            Else

                If IsTableSelectForCollect("Feed Supply") = True Then AddCollectTableToCollectList(ListCollectTables, "Feed Supply", New RSW2_Tables.HistoryFeedSupply())
                If IsTableSelectForCollect("Silo1 Filling") = True Then AddCollectTableToCollectList(ListCollectTables, "Silo1 Filling", New RSW2_Tables.HistorySiloFilling())
                If IsTableSelectForCollect("Silo2 Filling") = True Then AddCollectTableToCollectList(ListCollectTables, "Silo2 Filling", New RSW2_Tables.HistorySilo2Filling())
                If IsTableSelectForCollect("Alarms") = True Then AddCollectTableToCollectList(ListCollectTables, "Alarms", New RSW2_Tables.HistoryAlarms())
                If IsTableSelectForCollect("Events") = True Then AddCollectTableToCollectList(ListCollectTables, "Events", New RSW2_Tables.HistoryEvents())

            End If


            ' The configurator is shared, so TableName must be set just before each table is
            ' initialised; each table gets fresh related objects from InitiateRelatedTable.
            For i As Integer = 0 To ListCollectTables.Count - 1
                InitiateRelatedTable()
                ' Items are late-bound Objects, so TableName and InitializeTable are resolved at
                ' run time.
                m_objTablesConfigurator.TableName = ListCollectTables(i).TableName
                ListCollectTables(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Next
            ' Related objects are cleared after the loop so they do not carry over into the next
            ' table request.
            If _TableRelatedObjectList IsNot Nothing Then
                _TableRelatedObjectList.Clear()

            End If
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message holds the full original
            ' text, so callers cannot catch it by its original type.
            Throw New Exception(ex.ToString())
        End Try


        '*********************************** End Collect Create Tables Objects ******************************

    End Sub

    ''' <summary>
    ''' Returns a new list of initialised collectable history tables; the list is empty when none is
    ''' selected.
    ''' </summary>
    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)

        Dim ListRes As New List(Of Object)
        Collect_CreateTablesObjects(ListRes)

        Return ListRes

    End Function

    ''' <summary>
    ''' RSW2 has no non-history collect tables, so an empty list is returned.
    ''' </summary>
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)

        Dim ListRes As New List(Of Object)

        Return ListRes

    End Function

    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Return New List(Of String)({"RSW"})
    End Function

    Public Overrides Function TablesAssemblyName() As String
        Return "RSW2 Tables"
    End Function

    ''' <summary>
    ''' Builds the controller menu from a language file and returns whether it succeeded; on
    ''' success, the tables available for collection are refreshed.
    ''' </summary>
    Public Overrides Function BuildMenu() As Boolean
        Dim retBoolean As Boolean = False
        Try
            ' A major version of 0 means the controller has not yet reported its version, so no
            ' menu is built and False is returned.
            If m_intControllerVerMajor > 0 Then ' Don't build menu if controller type didnt recevie
                m_objControllerMenus = New clsControllerMenu(m_strControlTypeLanguageFile)
                Select Case m_objTablesConfigurator.RSW2Type
                    Case RSW2_TYPES.Tunnel
                        retBoolean = m_objControllerMenus.BuildMenu(ControllerType.eRSW2_Tunnel, {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, m_enumVentMode.ToString())
                    Case RSW2_TYPES.Breeder
                        ' Breeders replace the menu object with one loaded from the breeder
                        ' language file and build with the stored controller type, while tunnel
                        ' and other kinds use fixed RSW2 types.
                        m_objControllerMenus = New clsControllerMenu(LanguageFolder & "LANGUAGE_RSW2BREEDER.CSV")
                        retBoolean = m_objControllerMenus.BuildMenu(m_enumControllerType, {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, m_enumVentMode.ToString())
                    Case Else
                        retBoolean = m_objControllerMenus.BuildMenu(ControllerType.eRSW2_Open, {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, m_enumVentMode.ToString())
                End Select

            End If
        Catch
            retBoolean = False
        End Try
        ' Collection choices depend on the menu just built, so they are set only after a
        ' successful build.
        If retBoolean Then SetAvailableTablesForCollect()

        Return retBoolean
    End Function

    ''' <summary>
    ''' Writes the alarm text to the main screen, then runs the base alarm check on the same alarm
    ''' data.
    ''' </summary>
    Protected Sub ShowAlarmStatusInMainScreen()

        ' The language key is "COMMON_Alarm_Status" followed by the global status; for example, a
        ' status of 2 looks up "COMMON_Alarm_Status2".
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Alarm, Language.Item("COMMON_Alarm_Status" & m_objMainScreen.Net_Alarm.Global_Alarm_Status), m_intControllerNumber)

        CheckAlarm(CType(m_objMainScreen.Net_Alarm, cNetAlarm))

    End Sub

    ''' <summary>
    ''' RSW2 has fixed device counts per group: 2 augers, 1 light, 2 feeder outputs and 1 feed. Any
    ''' other group name falls through and returns 0.
    ''' </summary>
    Protected Overrides Function GetTotalInstalledDevicesForGroup(ByVal DeviceGroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.Relay) As Integer

        Select Case DeviceGroupName
            Case "Auger"
                Return 2
            Case "Light"
                Return 1
            Case "FeederOut"
                Return 2
            Case "Feed"
                Return 1
        End Select

    End Function
    ''' <summary>
    ''' Same fixed counts as the installed devices, because this controller's layout is not
    ''' configurable.
    ''' </summary>
    Protected Overrides Function GetMaxDevicesForGroup(ByVal DeviceGroupName As String, Optional ByVal _TypeOfIO As TypeOfIO = TypeOfIO.Analog) As Integer
        Select Case DeviceGroupName
            Case "Auger"
                Return 2
            Case "Light"
                Return 1
            Case "FeederOut"
                Return 2
            Case "Feed"
                Return 1
        End Select

    End Function
    ''' <summary>
    ''' No group names exist for RSW2, so every id gives an empty string.
    ''' </summary>
    Public Overrides Function GetDeviceGroupName(ByVal GroupId As Byte) As String


        Return ""

    End Function
    ''' <summary>
    ''' Hot keys are not built for RSW2; callers receive Nothing and the callbacks are never
    ''' invoked.
    ''' </summary>
    Public Overrides Function CreateHotKey(ByVal HotKeyNumber As Byte, ByVal HotKeyReadCompleteOK As System.Action(Of Integer()), ByVal HotKeyReadCompleteFailed As System.Action(Of Integer()), ByVal HotKeyRemoved As System.Action(Of Integer())) As Object
        Return Nothing
    End Function


    ''' <summary>
    ''' The setpoint button is always enabled, whatever the table name.
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        Return True
    End Function

    Public Overrides Sub InitControlerSpecailMembers()
    End Sub

    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)

    End Sub

    ''' <summary>
    ''' Reports success without removing anything.
    ''' </summary>
    Public Overrides Function RemoveHotKeyTable(ByVal HotKeyTableName As String, ByVal HouseID As Integer, ByVal HotKeyNumber As Byte) As Boolean
        Return True
    End Function

    Public Overrides Sub Set_Refernce(ByVal table_caption As String)

    End Sub

    Public Overrides Sub UpdateRelays(Optional ByVal WithCurrentSense As Boolean = False)

    End Sub

    Public Overrides Sub UpdateVision()

    End Sub

    ''' <summary>
    ''' Every table may be sent to other controllers as a full table transfer.
    ''' </summary>
    Public Overrides Function ValidTOTransmitTableToOtherController(table As SolnoLio.cTable) As SendToAllOptions
        Return SendToAllOptions.TransferTable
    End Function

    ''' <summary>
    ''' Adds the RSW2 fields that this controller writes and the RSW2 tables read: type, firmware
    ''' version and feed flags. RSW2Type is compared against RSW2_TYPES values throughout the outer
    ''' class.
    ''' </summary>
    Public Class Rsw2TablesPreferencesInitiatorObj
        Inherits TablesPreferencesInitiator
        Public ControllerType As Short
        Public ControllerVersionMajor As Integer
        Public ControllerVersionMinor As Integer
        Public ControllerVersionRevision As Integer
        Public RSW2Feed_By_Qty As Boolean
        Public RSW2Feed_Cycle As Boolean
        Public RSW2Type As Byte
        ''' <summary>
        ''' Only forwards the message assembly to the base, so the new fields start at their
        ''' defaults (0 and False) until ReceiveOnce and InitiateTablePreferences set them.
        ''' </summary>
        Public Sub New(ByVal _objCommincationMessageAssembly As Object)
            MyBase.new(_objCommincationMessageAssembly)
        End Sub
    End Class

End Class
