' Drives one RFS6 feeding controller: it reads the controller's main-screen table, pushes its
' values into the shared main-screen parameter manager, and builds the menus and table objects the
' user opens. ReceiveOnce reads the device's RFS6 type, line count and weight unit (only for
' version 5.2 and later). InitiateTablePreferences then copies these, with the controller version,
' into the shared table configurator. BuildMenu refuses to build while the major version is still
' 0. Menu requests go through SetReferenceToRequestedControllerTable, which fills TableObj and the
' related-object list, then initializes both with the configurator before reading starts. History
' collection follows the same path for the collected tables.
Imports DalnoMex
Imports RFS6_Tables
Imports System.Data.SqlClient

Public Class cControl_RFS6
    Inherits EmptyController


    ''' <summary>
    ''' Whatever configurator m_objTablesConfigurator holds after the base constructor goes to
    ''' Utilities.DisposeObject. It is then replaced by the RFS6 subclass, so RFS6Type and Lines_Qty
    ''' exist for every table initialized later.
    ''' </summary>
    Public Sub New(_objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)
        Utilities.DisposeObject(m_objTablesConfigurator)
        m_objTablesConfigurator = New RFS6TablesPreferencesInitiatorObj(_objCommincationMessageAssembly)
    End Sub


    ''' <summary>
    ''' Carries the controller identity, RFS6 type and line count that InitiateTablePreferences
    ''' fills in; table objects receive this instance in InitializeTable.
    ''' </summary>
    Protected Class RFS6TablesPreferencesInitiatorObj
        Inherits SolnoLio.TablesPreferencesInitiator
        Public ControllerType As Int16
        Public ControllerVersionMajor As Int32
        Public ControllerVersionMinor As Int32
        Public ControllerVersionRevision As Int32
        Public SensorTemperatureLimit As Int32
        Public MinMaxMode As Int32
        Public IsBreeder As Boolean

        Public RFS6Type As DalnoMex.RFS6_TYPES
        Public Lines_Qty As Byte

        Public Sub New(_objCommincationMessageAssembly As Object)
            MyBase.New(_objCommincationMessageAssembly)
        End Sub
    End Class

    ''' <summary>
    ''' Stays RFS6 (the plain variant) until ReceiveOnce reads the real type; BuildMenu checks it
    ''' for RFS6_LG.
    ''' </summary>
    Private m_enumRFS6Type As DalnoMex.RFS6_TYPES = DalnoMex.RFS6_TYPES.RFS6
    Private m_ByteRFS6LineQty As Byte

    Protected default_nof_sensors_rows As Int16 = 10
    Protected default_nof_status_rows As Int16 = 8
    Protected default_nof_relays_rows As Int16 = 3
    Protected Const ALARM_MAINSCREEN_INDEX As Byte = 0
    ''' <summary>
    ''' The two Try blocks separate the outcomes: a failed or throwing read reports
    ''' CommunicationFailure, while an error while filling the parameter manager or grid reports
    ''' DatabaseFailure.
    ''' </summary>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        Try
            If Not ReadMainScreenTable() Then
                Return MainScreenTableReadProcessStates.CommunicationFailure
            End If
        Catch ex As Exception
            WriteErrorToFile("cControl-RFS6", "ReadMainScreen", ControlNumber, , ex.ToString)
            Return MainScreenTableReadProcessStates.CommunicationFailure
        End Try


        Try
            ' Values from the previous read are cleared first, so a key not updated below does not
            ' keep a stale value.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)

            ShowAlarmStatusInMainScreen()
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Mode, m_objMainScreen.Mode, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Stage, m_objMainScreen.Stage, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Silo_1, m_objMainScreen.Silo_Qty, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feed_Supplied, m_objMainScreen.Feed_Supply, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Target_Feed, m_objMainScreen.Target_Feed, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Feed_Weight, m_objMainScreen.Feed_Weight, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Hopper_Sensor, m_objMainScreen.Hopper_Sensor, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Yellow_Tank, m_objMainScreen.Yellow_Tank, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RelayBits1, m_objMainScreen.Relays1, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RelayBits2, m_objMainScreen.Relays2, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.RelayBits3, m_objMainScreen.Relays3, m_intControllerNumber)

            LoadMainScreenParametersToGrid()

            Return MainScreenTableReadProcessStates.Complete
        Catch ex As Exception
            WriteErrorToFile("cControl-RFS6", "ReadMainScreen", ControlNumber, , ex.ToString)
            Return MainScreenTableReadProcessStates.DatabaseFailure
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when the protocol read is not SUCCESSFUL; the read buffer is copied into
    ''' the table's fields only after a successful read.
    ''' </summary>
    Protected Function ReadMainScreenTable() As Boolean
        Dim boolCommunicationSuccess As Boolean = True
        If m_objMainScreen.ReadData(m_intControllerNumber, modGlobals.config_set.comm_set.ReloadProtocolConfig) <> Communication.ProtocolError.SUCCESSFUL Then
            boolCommunicationSuccess = False
        End If

        ' The reload request is consumed by this one read whether or not it succeeded, so the
        ' protocol configuration is reloaded once, not on every poll.
        If modGlobals.config_set.comm_set.ReloadProtocolConfig Then
            modGlobals.config_set.comm_set.ReloadProtocolConfig = False
        End If

        '' check for comunication error
        If Not boolCommunicationSuccess Then
            Return False
        End If

        m_objMainScreen.CopyData((DalnoMex.DataDirection.Read))
        Return True
    End Function
    Public Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New RFS6_Tables.MainScreen
    End Sub


    ''' <summary>
    ''' Main-screen data is initialized before the version check. Only major version 5 with minor 2
    ''' or higher reads the extra table: 5.2 reads it, while 5.1 or 6.0 skip it. A skip still counts
    ''' as success and keeps the RFS6 type and a line count of 0.
    ''' </summary>
    Public Overrides Sub ReceiveOnce()
        InitMainScreenTableData()

        If m_intControllerVerMajor = 5 And CInt(m_intControllerVerMinor) >= 2 Then
            ' Declared as Object, so InitializeTable, Type, lines and Unit are bound late, at run
            ' time.
            Dim objReciveOnce As Object = New RFS6_Tables.ReciveOnce
            objReciveOnce.InitializeTable(m_objTablesConfigurator)
            m_boolLoadConfigProcessSucceded = objReciveOnce.ReadData(m_intControllerNumber)
            If m_boolLoadConfigProcessSucceded Then
                objReciveOnce.CopyData(DalnoMex.DataDirection.Read)
                m_enumRFS6Type = objReciveOnce.Type
                m_ByteRFS6LineQty = objReciveOnce.lines
                m_objTablesConfigurator.WeightUnit = objReciveOnce.Unit
                objReciveOnce = Nothing
            End If
        Else
            m_boolLoadConfigProcessSucceded = True
        End If
    End Sub

    ''' <summary>
    ''' The base preferences are set first and then extended. Call this after ReceiveOnce, or
    ''' RFS6Type and Lines_Qty carry only their defaults. Errors are logged and not rethrown.
    ''' </summary>
    Public Overrides Sub InitiateTablePreferences()
        Try
            MyBase.InitiateTablePreferences()
            m_objTablesConfigurator.ControllerType = m_enumControllerType
            m_objTablesConfigurator.ControllerVersionMajor = m_intControllerVerMajor
            m_objTablesConfigurator.ControllerVersionMinor = m_intControllerVerMinor
            m_objTablesConfigurator.ControllerVersionRevision = m_intControllerVerRevision

            m_objTablesConfigurator.RFS6Type = m_enumRFS6Type
            m_objTablesConfigurator.Lines_Qty = m_ByteRFS6LineQty

        Catch ex As Exception
            WriteErrorToFile("Controller_RFS6", "InitiateTablePreferences", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Releases the previous table's handlers and its related objects before building the new one,
    ''' so two tables never stay wired at once. An unknown menu name or key leaves TableObj as
    ''' Nothing; the exception that follows is caught and logged here.
    ''' </summary>
    Public Overrides Sub SetReferenceToRequestedControllerTable(MenuName As String, RequestedTableKey As String, RequestedTableLangaugeName As String, ByRef GridEventsRequest As System.Collections.Generic.List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Try
            If TableObj IsNot Nothing Then
                TableObj.Remove_Handler()
                TableObj = Nothing
            End If
            ClearTableRelatedObjectsList()
            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName

            Select Case MenuName.ToUpper
                Case "CONTROL" : ControlMenuTables(RequestedTableKey)
                Case "MANAGEMENT" : ManagmentMenuTables(RequestedTableKey)
                ' History tables take a separate path: the configurator gets the history save
                ' function, the history DB manager opens the table, and the generic initialization
                ' below is skipped.
                Case "HISTORY" : CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB : m_objHistoryDBManager.GetTable(RequestedTableKey, m_strRequestedTableMultiLanguageName) : Exit Sub
                Case "TEST" : TestMenuTables(RequestedTableKey)
                Case "CALIBRATION" : CalibrationMenuTables(RequestedTableKey)
            End Select

            ' This order matters: related objects and the caption must be set before
            ' InitializeTable, and the language and graph button before the table is shown and
            ' reading starts.
            InitiateRelatedTable()

            m_objTablesConfigurator.TableCaption = RequestedTableLangaugeName
            TableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            CType(TableObj.LangCollection, DalnoMex.MyCol).CurrentSelectedLanguage = modGlobals.config_set.global_set.languageIndex
            modGlobals.g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph

            InitializeRequestedTableObject(TableObj, m_strRequestedTableMultiLanguageName)
            PrepareToShowTable()

            StartReadTableProcess()

        Catch ex As Exception
            WriteErrorToFile("cControlRFS6", "Set_Reference", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Overridable so a derived controller can map more keys; a key not listed leaves TableObj
    ''' unchanged.
    ''' </summary>
    Protected Overridable Sub ControlMenuTables(RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feed Time" : TableObj = New RFS6_Tables.ControlFeedTime
            Case "Operation Mode" : TableObj = New RFS6_Tables.OperatingMode
            Case "System Parameters" : TableObj = New RFS6_Tables.SysVar
            Case "Feeder Time" : TableObj = New RFS6_Tables.ControlFeederTime
        End Select
    End Sub

    Protected Overridable Sub ManagmentMenuTables(RequestedTableKey As String)
        Select Case RequestedTableKey
            ' Time and date form one screen: the date table is added as a related object and is
            ' initialized together with the time table.
            Case "Time/Date" : TableObj = New RFS6_Tables.ManagmentTime : _TableRelatedObjectList.Add(New RFS6_Tables.ManagmentDate)
            Case "Alarm Reset" : TableObj = New RFS6_Tables.ManagmentAlarmReset
            Case "Alarm Time" : TableObj = New RFS6_Tables.ManagmentAlarmTime
            Case "Silo Weight" : TableObj = New RFS6_Tables.ManagmentSiloWeight
            Case "Clear History" : TableObj = New RFS6_Tables.ClearHistory
        End Select
    End Sub

    ''' <summary>
    ''' The stored key takes the incoming one only when none is stored yet. The method returns only
    ''' if both are Nothing; otherwise the incoming key overwrites the stored one.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        If IsNothing(m_strHistoryTableRequestedKey) Then m_strHistoryTableRequestedKey = RequestedTableKey
        If IsNothing(m_strHistoryTableRequestedKey) Then Return

        m_strHistoryTableRequestedKey = RequestedTableKey
        Select Case RequestedTableKey
            Case "Feed Consumption" : _TableObj = New RFS6_Tables.HistoryFeedIndexes
            Case "Alarms" : _TableObj = New RFS6_Tables.HistoryAlarmIndexes
            ' Feed Consumption and Hoppers Consumption both use the feed index table.
            Case "Hoppers Consumption" : _TableObj = New RFS6_Tables.HistoryFeedIndexes
        End Select
        _TableObj.InitializeTable(m_objTablesConfigurator)
    End Sub

    ''' <summary>
    ''' The index and the log flag must be set before StartReadProcess, so reading begins at the
    ''' controller's current history index.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feed Consumption" : _TableObj = New RFS6_Tables.HistoryFeedConsumption
            Case "Alarms" : _TableObj = New RFS6_Tables.HistoryAlarms
            Case "Hoppers Consumption" : _TableObj = New RFS6_Tables.HistoryHopperConsumption

        End Select

        CType(_TableObj, SolnoLio.cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        CType(_TableObj, SolnoLio.cHistoryTable).LogReadHistory = m_boolLogReadHistory
        CType(_TableObj, SolnoLio.cHistoryTable).StartReadProcess()

        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
        PrepareToShowTable()

    End Sub

    Protected Overridable Sub TestMenuTables(RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Relays" : TableObj = New RFS6_Tables.TestRelays
            Case "Feed Scale" : TableObj = New RFS6_Tables.TestFeedScale
            Case "Digital Inputs" : TableObj = New RFS6_Tables.TestDigitalInput
            Case "Version" : TableObj = New RFS6_Tables.VersionsDisplay : _TableRelatedObjectList.Add(New RFS6_Tables.TestVersion)
        End Select
    End Sub

    Protected Overridable Sub CalibrationMenuTables(RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Feed Factor" : TableObj = New RFS6_Tables.CalibrationFeedFactor
        End Select
    End Sub

    ''' <summary>
    ''' The LG variant, known only after ReceiveOnce, loads a different menu definition. The version
    ''' array is passed as major, minor, revision, e.g. {5, 2, 0}. Any exception gives False, and
    ''' tables for collection are marked only after a successful build.
    ''' </summary>
    Public Overrides Function BuildMenu() As Boolean
        Dim boolBuildMenuSucceed As Boolean = False
        Dim enumControllerType As DalnoMex.ControllerType = DalnoMex.ControllerType.RFS6Controller

        Try
            If m_enumRFS6Type = DalnoMex.RFS6_TYPES.RFS6_LG Then
                enumControllerType = DalnoMex.ControllerType.RFS6LGController
            End If

            ' A major version of 0 means the version has not been read yet, so no menu is built.
            If m_intControllerVerMajor = 0 Then ''Wait to load config according to controller type and version
                Return False
            End If

            m_objControllerMenus = New SolnoLio.clsControllerMenu(m_strControlTypeLanguageFile)
            boolBuildMenuSucceed = m_objControllerMenus.BuildMenu(enumControllerType, New Integer() {m_intControllerVerMajor, m_intControllerVerMinor, m_intControllerVerRevision}, "")

        Catch ex As Exception
            boolBuildMenuSucceed = False
        End Try

        If boolBuildMenuSucceed Then
            SetAvailableTablesForCollect()
        End If

        Return boolBuildMenuSucceed
    End Function

    ''' <summary>
    ''' Only Feed Consumption and Alarms can be collected; each added table shares the one
    ''' configurator. Any error is rethrown as a new Exception carrying the original text.
    ''' </summary>
    Public Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object))
        Try
            ClearTableRelatedObjectsList()
            m_objListCollectTables.Clear()

            If IsTableSelectForCollect("Feed Consumption") Then
                AddCollectTableToCollectList(ListCollectTables, "Feed Consumption", New RFS6_Tables.HistoryFeedConsumption)
            End If

            If IsTableSelectForCollect("Alarms") Then
                AddCollectTableToCollectList(ListCollectTables, "Alarms", New RFS6_Tables.HistoryAlarms)
            End If

            ' Elements are Objects, so TableName and InitializeTable are resolved at run time.
            ' Related objects are prepared again before each table.
            For index = 0 To ListCollectTables.Count - 1
                InitiateRelatedTable()
                ' Each table keeps its own name (the configurator's is the last table opened), as
                ' the other families' collects set it.
                m_objTablesConfigurator.TableName = ListCollectTables(index).TableName
                ListCollectTables(index).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Next

            ' Related objects were added for the collect tables only, so they are cleared to keep
            ' them out of the next interactive table request.
            If _TableRelatedObjectList IsNot Nothing Then
                _TableRelatedObjectList.Clear()
            End If

        Catch ex As Exception
            Throw New Exception(ex.ToString)
        End Try
    End Sub


    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Dim ListCollectTables As New List(Of Object)
        Collect_CreateTablesObjects(ListCollectTables)
        Return ListCollectTables
    End Function

    ''' <summary>
    ''' No non-history tables are collected for this controller.
    ''' </summary>
    Public Overrides Function GetCollectNoneHistoryTablesList() As List(Of Object)
        Return New List(Of Object)
    End Function

    ''' <summary>
    ''' A single filter value, "RFS6", is used when saving and loading.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Return New List(Of String)(New String() {"RFS6"})
    End Function
    Public Overrides Function TablesAssemblyName() As String
        Return "RFS6 Tables"
    End Function

    Public Overrides Sub Set_Refernce(table_caption As String)

    End Sub

    ''' <summary>
    ''' With CheckNumeric on, anything not numeric becomes the string "0.0": Nothing or "--" gives
    ''' "0.0", while "12.5" comes back unchanged.
    ''' </summary>
    Private Function GetMainScreenValue(MainScreenParameterKey As MainScreenParametersKeys,
                                        Optional CheckNumeric As Boolean = True) As Object
        Dim objValue As Object = m_objMainScreenParametersManager.GetItemValueByKey(MainScreenParameterKey, m_intControllerNumber)

        If CheckNumeric Then
            If Not IsNumeric(objValue) Then
                Return "0.0"
            End If
        End If

        Return objValue
    End Function

    Protected Sub ShowAlarmStatusInMainScreen()

        ' The language key is built by appending the global alarm status, e.g. status 1 gives
        ' "COMMON_Alarm_Status1"; CheckAlarm then gets the whole alarm structure.
        m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.Alarm, (Language.Item("COMMON_Alarm_Status" & m_objMainScreen.Net_Alarm.Global_Alarm_Status)), m_intControllerNumber)
        CheckAlarm(m_objMainScreen.Net_Alarm)
    End Sub


End Class
