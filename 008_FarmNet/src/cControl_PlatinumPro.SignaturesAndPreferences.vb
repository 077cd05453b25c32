' Connects one controller to the table screens: it reads the controller's signature and side vent
' choice, fills the shared m_objTablesConfigurator with preferences, and opens the table a menu
' asks for. InitTablePreferencesBasicData writes connection-level settings into
' m_objTablesConfigurator, and InitiateTablePreferences writes units and install options into it.
' The table objects created here are initialized from that same configurator.
' GetControllerSignature either stores the signatures or updates them, and sets the site's reload
' flag when they change. SetReferenceToRequestedControllerTable disposes the previous TableObj,
' creates the new one and hands it to a per-menu handler. When the handler clears the key, the
' table is read here; otherwise the base class takes it.
Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController
    ''' <summary>
    ''' Read right after ReadCachTable(False) in GetControllerSignature: True sets the site's
    ''' m_boolReloadConfig when the Type2 signature changed, and False clears it.
    ''' </summary>
    Protected m_byteCheckCachChange As Boolean
    ''' <summary>
    ''' When the static pressure table read fails, SideVentSelection keeps its previous value.
    ''' CopyData must run before SideVent is read. The vent and curtain state is decided again with
    ''' it (ReceiveOnce decided it before the devices groups had their names).
    ''' </summary>
    Protected Sub GetSideVentSelection()
        DalnoMex.Utilities.WriteLoggerFile("PlatinumPro", "receive_Once", 0, 0, " Get minimum vent use mode (command 65) ", 0, False, True)

        Dim objTable As New PlatinumPro.Sys_StaticPressure
        ' The static pressure table is set up from the same m_objTablesConfigurator that the
        ' preference methods in this file fill.
        objTable.InitializeTable(m_objTablesConfigurator)
        If Not objTable.ReadData(m_intControllerNumber) Then
            Return
        End If
        objTable.CopyData(DalnoMex.DataDirection.ReceiveCopy)
        m_objProgramConfigData.SideVentSelection = objTable.SideVent
        VentAndCurtainsLevelBL()
    End Sub
#Region "Controllers Signature Functions"

    Public Overrides Function GetControllerSignature(Optional ByVal UpdateSignature As Boolean = False, Optional ByVal FirstLoad As Boolean = False) As Boolean
        Dim objTable As New SolnoLio.cSignature
        Try
            ' TableSize is set on the shared configurator from the signature table before
            ' InitializeTable reads the configurator.
            m_objTablesConfigurator.TableSize = objTable.TableSize
            objTable.InitializeTable(m_objTablesConfigurator)
            DalnoMex.Utilities.WriteLoggerFile("cController", "GetControllerSignature", m_intControllerNumber, 0, "Get Controller " & m_intControllerNumber & " Signature Data.", 0, config_set.DebugSet.LogScanProcess)

            ' On first load the user sees a loading message and the cache table is read with True,
            ' before the signature itself is read.
            If FirstLoad Then
                g_frmMainForm.DisplayUserMessage(Language("COMMON_MSG_ReceiveControllerData") & " Loading House: " & m_intControllerNumber, 0, True, True, True)
                ReadCachTable(True)
            End If
            ' True is returned only after a successful read; a failed read is logged, and an
            ' exception is logged too, and both fall through to Return False.
            If objTable.ReadData(m_intControllerNumber) Then
                objTable.CopyData(DalnoMex.DataDirection.ReceiveCopy)
                ' With UpdateSignature the new signatures go through UpdateAllSignatures and are
                ' then compared. Without it, SetControllerSignatures stores them and the reload
                ' flag is left untouched.
                If UpdateSignature Then
                    UpdateAllSignatures(objTable.GetSignature(DalnoMex.SignatureType.Type1Signature), objTable.GetSignature(DalnoMex.SignatureType.Type2Signature), objTable.GetSignature(DalnoMex.SignatureType.VersionNumber))
                    'reload all special tables data that updated under table read event
                    If m_objConfigurator.SignatureHasChanged(DalnoMex.SignatureType.Type2Signature) Then
                        ' A Type2 change re-reads the cache table, and the reload flag then
                        ' follows m_byteCheckCachChange.
                        ReadCachTable(False)
                        If m_byteCheckCachChange Then
                            mySite.m_boolReloadConfig = True
                        Else
                            mySite.m_boolReloadConfig = False
                        End If
                    End If
                    ' This runs after the Type2 check, so a Type1 or version change overrides a
                    ' False set there. Example: Type2 changed and the cache is unchanged gives
                    ' False, and then a version change gives True. With `Or`, both
                    ' SignatureHasChanged calls always run. If no signature changed,
                    ' m_boolReloadConfig keeps its earlier value.
                    If m_objConfigurator.SignatureHasChanged(DalnoMex.SignatureType.Type1Signature) Or
                        m_objConfigurator.SignatureHasChanged(DalnoMex.SignatureType.VersionNumber) Then
                        mySite.m_boolReloadConfig = True
                    End If
                Else
                    SetControllerSignatures(objTable.GetSignature(DalnoMex.SignatureType.Type1Signature), objTable.GetSignature(DalnoMex.SignatureType.Type2Signature), objTable.GetSignature(DalnoMex.SignatureType.VersionNumber))
                End If
                Return True
            Else
                DalnoMex.Utilities.WriteErrorToFile("cController", "GetControllerSignature", m_intControllerNumber, 0, "Failed To Read Signature from controller")
            End If
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("cController", "GetControllerSignature", m_intControllerNumber, 0, ex.ToString)
        End Try
        Return False
    End Function


#End Region
#Region "Preference Initialization"

    Public Overrides Sub InitTablePreferencesBasicData()
        m_objTablesConfigurator.IsBigEndian() = _IsBigEndian
        m_objTablesConfigurator.IsWriteOffLineMode() = _IsWriteOffLineMode
        m_objTablesConfigurator.controllerid() = m_intControllerNumber
        m_objTablesConfigurator.platinumtype() = m_enumControllerType
        m_objTablesConfigurator.MemoryVersion() = m_intControllerMemoryVersion
        m_objTablesConfigurator.TableContainerAssemblyName() = TablesAssemblyName()
        m_objTablesConfigurator.FuncCreateReferenceToTableObject() = m_objFuncCreateReferenceToTableObject
        ' The cast throws if the configurator is not a TablesPreferencesInitiator. No Try here
        ' catches it, so it reaches the caller.
        CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).GetTableSizeAndVersion = AddressOf GetTableSizeAndVersion

    End Sub

    Public Overrides Sub InitiateTablePreferences()
        ' Units are written first and install settings second. Fields written by both, such as
        ' FirstTunnelLevel and HeatMode, end with the install value, which is read from the same
        ' m_objProgramConfigData field.
        SetTableUnitsSetting()
        SetTableInstallSetting()
    End Sub

    Private Sub SetTableUnitsSetting()
        ' An exception here skips the rest of this block only. For example, if CapacityUnit
        ' throws, LengthUnit through FeedCycleInCycle are not set, but the password, growth day
        ' and following settings still are.
        Try
            m_objTablesConfigurator.CapacityUnit() = m_objProgramConfigData.CapacityUnit
            m_objTablesConfigurator.LengthUnit() = m_objProgramConfigData.LengthUnit
            m_objTablesConfigurator.PressureUnit() = m_objProgramConfigData.PressureUnit
            m_objTablesConfigurator.TemperatureUnit() = m_objProgramConfigData.TemperatureUnit
            m_objTablesConfigurator.WeightUnit() = m_objProgramConfigData.WeightUnit
            m_objTablesConfigurator.ZeroPressure() = m_objProgramConfigData.ZeroPressure
            m_objTablesConfigurator.ScaleMode() = m_objProgramConfigData.ScaleMode
            m_objTablesConfigurator.FirstTunnelLevel() = m_objProgramConfigData.FirstTunnelLevel
            m_objTablesConfigurator.FeedScaleFlag() = m_objProgramConfigData.FeedScaleFlag
            m_objTablesConfigurator.EnableChill() = m_objProgramConfigData.EnableChill
            m_objTablesConfigurator.AdvanceFeed() = m_objProgramConfigData.AdvanceFeed
            m_objTablesConfigurator.FeedCycleInCycle() = m_objProgramConfigData.FeedCycleInCycle
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("PlatinumPro", "SetTableUnitsSetting", m_intControllerNumber, 0, "m_objProgramConfigData is nothing!" & vbCrLf & ex.ToString)
        End Try

        m_objTablesConfigurator.CurrentUserPassword() = PasswordLevel
        m_objTablesConfigurator.GrowthDay() = m_intGrowthDay
        m_objTablesConfigurator.LangCollection() = m_objLanguageControl
        m_objTablesConfigurator.RelaysLayout() = _RelaysLayout
        m_objTablesConfigurator.RelayStatus() = _RelaysStatus
        m_objTablesConfigurator.TargetPressure() = m_floatTargetPressure
        m_objTablesConfigurator.SpeedUnit() = m_objProgramConfigData.SpeedUnit
        m_objTablesConfigurator.HeatMode() = m_objProgramConfigData.HeatMode
        ' The event manager is assigned in its own Try, so a failure there is logged and the
        ' method still ends normally.
        Try
            m_objTablesConfigurator.EventManager() = EventManagerObj
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("PlatinumPro", "SetTableUnitsSetting", m_intControllerNumber, 0, ex.ToString)
        End Try
    End Sub
    Private Sub SetTableInstallSetting()
        m_objTablesConfigurator.AlarmLangCollection() = Nothing
        ' The flag is set to True unconditionally for this controller class, whatever its memory
        ' version.
        m_objTablesConfigurator.PlatinumVersion301AndUp() = True
        m_objTablesConfigurator.SetForm() = g_frmMainForm
        m_objTablesConfigurator.TableCaption() = Nothing
        m_objTablesConfigurator.MinimumVentilation() = m_objProgramConfigData.MinimumVentilation
        m_objTablesConfigurator.NaturalVentilation() = m_objProgramConfigData.NaturalVentilation
        m_objTablesConfigurator.TunnelVentilation() = m_objProgramConfigData.TunnelVentilation
        m_objTablesConfigurator.GrowingZone() = m_objProgramConfigData.GrowingZone
        m_objTablesConfigurator.LevelControl() = m_objProgramConfigData.LevelControl
        ' The silo count is what MaxDevicesInGroup returns for the "Silo" input group.
        m_objTablesConfigurator.NumberOfSilos() = m_objDevicesGroupsManager.MaxDevicesInGroup("Silo", DalnoMex.TypeOfIO.Input)
        m_objTablesConfigurator.CurveSelector() = m_objProgramConfigData.CurveSelector
        m_objTablesConfigurator.FeedCycleInCycle() = m_objProgramConfigData.FeedCycleInCycle
        m_objTablesConfigurator.ZoneInletOpMode() = m_objProgramConfigData.ZoneInletOpMode
        m_objTablesConfigurator.DevicesGroupsManager() = m_objDevicesGroupsManager
        m_objTablesConfigurator.VentMode() = m_objProgramConfigData.VentMode
        m_objTablesConfigurator.FirstTunnelLevel() = m_objProgramConfigData.FirstTunnelLevel

        ' Each memory version range sets the fields of the range before it and adds more. 5–10
        ' sets only ByWeightCurvePoint, 11–17 adds HeatMode and WodReduce, 18–19 adds
        ' FeedScaleFlag, and 20–21 adds FeedArea and EnableChill. Example: version 19 sets
        ' CurvePoint, HeatMode, WodReduce and FeedScaleFlag. Case Else also catches versions below
        ' 5, and they get the full set, including AdvanceFeed.
        Select Case ControllerInfo.ControllerMemoryVersion
            Case 5 To 10
                m_objTablesConfigurator.ByWeightCurvePoint() = m_objProgramConfigData.CurvePoint
            Case 11 To 17
                m_objTablesConfigurator.ByWeightCurvePoint() = m_objProgramConfigData.CurvePoint
                m_objTablesConfigurator.HeatMode() = m_objProgramConfigData.HeatMode
                m_objTablesConfigurator.WodReduce() = m_objProgramConfigData.WodReduce
            Case 18 To 19
                m_objTablesConfigurator.ByWeightCurvePoint() = m_objProgramConfigData.CurvePoint
                m_objTablesConfigurator.HeatMode() = m_objProgramConfigData.HeatMode
                m_objTablesConfigurator.WodReduce() = m_objProgramConfigData.WodReduce
                m_objTablesConfigurator.FeedScaleFlag() = m_objProgramConfigData.FeedScaleFlag

            Case 20 To 21
                m_objTablesConfigurator.ByWeightCurvePoint() = m_objProgramConfigData.CurvePoint
                m_objTablesConfigurator.HeatMode() = m_objProgramConfigData.HeatMode
                m_objTablesConfigurator.WodReduce() = m_objProgramConfigData.WodReduce
                m_objTablesConfigurator.FeedScaleFlag() = m_objProgramConfigData.FeedScaleFlag
                m_objTablesConfigurator.FeedArea() = m_objProgramConfigData.FeedArea
                m_objTablesConfigurator.EnableChill() = m_objProgramConfigData.EnableChill
            Case Else
                m_objTablesConfigurator.ByWeightCurvePoint() = m_objProgramConfigData.CurvePoint
                m_objTablesConfigurator.HeatMode() = m_objProgramConfigData.HeatMode
                m_objTablesConfigurator.WodReduce() = m_objProgramConfigData.WodReduce
                m_objTablesConfigurator.FeedScaleFlag() = m_objProgramConfigData.FeedScaleFlag
                m_objTablesConfigurator.FeedArea() = m_objProgramConfigData.FeedArea
                m_objTablesConfigurator.EnableChill() = m_objProgramConfigData.EnableChill
                m_objTablesConfigurator.AdvanceFeed() = m_objProgramConfigData.AdvanceFeed

        End Select
        ' The configurator reference is the last thing written into the table preferences.
        m_objTablesConfigurator.Configurator() = m_objConfigurator
    End Sub
    Public Overrides Sub SetReferenceToRequestedControllerTable(ByVal MenuName As String, ByVal RequestedTableKey As String, ByVal RequestedTableLangaugeName As String, ByRef GridEventsRequest As List(Of DalnoMex.TableGridEventsHandlerDefinition))
        Try

            DalnoMex.Utilities.WriteLoggerFile("PP_PRO", "SetReferenceToRequestedControllerTable", 0, 0, "MenuName = " & MenuName & "   RequestedTableKey = " & RequestedTableKey & "  RequestedTableName = " & RequestedTableLangaugeName, 0, True, False)
            ' The old table's handlers are removed before it is disposed, so it raises no more
            ' events into this controller once the new table replaces it.
            If TableObj IsNot Nothing Then
                TableObj.Remove_Handler()
                DalnoMex.Utilities.DisposeObject(TableObj)
            End If

            ClearTableRelatedObjectsList()

            'adjusting for different menu name in the config file
            If RequestedTableKey = "Scale History" Or RequestedTableKey = "Feed Conversion" Then MenuName = "HISTORY"
            ' Keys are renamed before they are stored or passed to the factory, so the stored key
            ' and each menu handler see only the renamed form.
            If RequestedTableKey = "Animal Inventory" Then RequestedTableKey = "Bird Inventory"
            If RequestedTableKey = "Growth Day And Group" Then RequestedTableKey = "Growth Day And Flock"

            m_strSelectedMenu = MenuName.ToUpper
            ' The history key is stored for every request, including non-history menus.
            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName
            ' History tables are not built by the factory; the HISTORY case below hands them to
            ' m_objHistoryDBManager instead.
            If MenuName.ToUpper <> "HISTORY" Then
                TableObj = m_objTablesFactory.CreateTable(m_strSelectedMenu, RequestedTableKey)
            End If
            ' Each menu handler takes the key ByRef and sets it to "" when the table is to be read
            ' here. HISTORY exits once the save delegate is set and the history manager has the
            ' table.
            Select Case MenuName.ToUpper
                Case "CONTROL"
                    ControlMenu(RequestedTableKey)
                Case "DEVICE"
                    DeviceMenu(RequestedTableKey)
                Case "MANAGEMENT"
                    ManageMenu(RequestedTableKey)
                Case "SCALE"
                    ScaleMenu(RequestedTableKey)
                Case "HISTORY"
                    CType(m_objTablesConfigurator, SolnoLio.TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB
                    m_objHistoryDBManager.GetTable(RequestedTableKey, RequestedTableLangaugeName)
                    Exit Sub
                Case "TEST"
                    TestMenu(RequestedTableKey)
                Case "SERVICE"
                    ServiceMenu(RequestedTableKey)
                Case "INSTALLATION"
                    InstallMenu(RequestedTableKey)
            End Select
            ' A cleared key means a handler accepted the request. A key left as it is, for example
            ' from a menu name matching no case, goes to the base class.
            If RequestedTableKey = "" Then
                ' A table the menu refused (its card not installed, its devices not defined), its
                ' message shown, is not opened; the screen keeps no other table in its place.
                If TableObj Is Nothing Then
                    g_frmMainForm.ClearSettingTablesTabPage()
                    Exit Sub
                End If

                ' The order matters: the table is initialized with its language name, then
                ' registered for grid events, then the screen is prepared, and only then does the
                ' read start.
                InitializeRequestedTableObject(TableObj, RequestedTableLangaugeName)
                TableObj.RegisterForGridEvents(GridEventsRequest)
                PrepareToShowTable()
                StartReadTableProcess()
            Else
                MyBase.SetReferenceToRequestedControllerTable(MenuName, RequestedTableKey, RequestedTableLangaugeName, GridEventsRequest)
            End If
        Catch ex As Exception
            DalnoMex.Utilities.WriteErrorToFile("cControl PlatinumPro", "SetReferenceToRequestedControllerTable", m_intControllerNumber, 0, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Every case clears the key, Case Else included, so a CONTROL request is never passed to the
    ''' base class. Keys without their own case keep the table the factory made.
    ''' </summary>
    Protected Sub ControlMenu(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "System Parameters"
                RequestedTableKey = ""
                SetSystemParametersRelaytedTable()
            Case "Control Mode"
                RequestedTableKey = ""
                ' For this key the factory's object is a cPlatinumTableFactoryWrapper, and it is
                ' replaced by the table it creates. A different type makes the cast throw, which
                ' the caller's Catch logs.
                TableObj = CType(TableObj, PlatinumPro.cPlatinumTableFactoryWrapper).CreateTable(m_objTablesConfigurator)
            Case "Min/Max Level"
                RequestedTableKey = ""
                TableObj = CType(TableObj, PlatinumPro.cPlatinumTableFactoryWrapper).CreateTable(m_objTablesConfigurator)
            Case "Static Pressure"
                RequestedTableKey = ""
                ' Without a pressure unit the table is dropped and a message shown. The caller
                ' then sees a Nothing TableObj and clears the settings tab.
                If m_objProgramConfigData.PressureUnit = DalnoMex.PressureUnits.None Then
                    TableObj = Nothing
                    MessageBox.Show(CStr(m_objLanguageControl("Static_pressure_Disabled")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Temperature Curve"
                RequestedTableKey = ""
                ' The graph button is shown and enabled only as far as the created table allows a
                ' graph.
                g_frmMainForm.btnGraph.Visible = TableObj.EnableDisableGraph
                g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph
            Case Else
                RequestedTableKey = ""
        End Select
    End Sub
    Private Sub SetSystemParametersRelaytedTable()
        ' The precision vent mode uses the PRE variant, as SystemParameters shows its precision
        ' layout for it; every other vent mode uses STD.
        If m_objProgramConfigData.VentMode = DalnoMex.VentMode.PrecisionMode Then
            SetSystemParametersRelaytedTableForPRE()
        Else
            SetSystemParametersRelaytedTableForSTD()
        End If
    End Sub
#End Region
End Class
