' Opens the settings table for a menu request by building a main table object and its supporting
' tables, then preparing and reading it. SetReferenceToRequestedControllerTable drops the previous
' table, saves the menu, key and display name in fields, and dispatches on the upper-cased menu
' name to one overridable builder per menu. Each builder assigns TableObj and appends helper
' tables to _TableRelatedObjectList, or shows a message box and assigns nothing. History requests
' go to the history database manager instead and skip the rest of the open sequence.
Imports DalnoMex
Imports SolnoLio
Imports Ralsator

Partial Public Class cControl2_23
    Inherits BasePlatinumController

#Region "Set Table For Requested Menu Name"
    Public Overrides Sub SetReferenceToRequestedControllerTable(MenuName As String, RequestedTableKey As String, RequestedTableLangaugeName As String, ByRef GridEventsRequest As List(Of TableGridEventsHandlerDefinition))
        Try
            ' The menu name is logged as received, before the history rewrite and upper-casing
            ' below change it.
            Utilities.WriteLoggerFile("cControl2_23", "SetReferenceToRequestedControllerTable", , , "MenuName = " & MenuName & "   RequestedTableKey = " & RequestedTableKey & "  RequestedTableName = " & RequestedTableLangaugeName)

            'first we must remove un needed automatic read event
            If TableObj IsNot Nothing Then
                TableObj.Remove_Handler()
                Utilities.DisposeObject(TableObj)
            End If
            ' Builders only append to _TableRelatedObjectList and never clear it, so this call
            ' must run before dispatch or helper tables from the previous request would stay in
            ' the list.
            ClearTableRelatedObjectsList()

            ' "Scale History" is sent to the history path from any menu. "Feed Conversion" is
            ' rerouted only on a cControl_403; on other controllers it reaches the "Feed
            ' Conversion" case in ScaleMenuTables.
            If RequestedTableKey = "Scale History" Or (RequestedTableKey = "Feed Conversion" And TypeOf Me Is cControl_403) Then MenuName = "HISTORY"

            ' The field stores the upper-cased name, and the Select below also upper-cases it, so
            ' "Control" and "CONTROL" both reach the same builder.
            m_strSelectedMenu = MenuName.ToUpper
            m_strHistoryTableRequestedKey = RequestedTableKey
            m_strRequestedTableMultiLanguageName = RequestedTableLangaugeName

            Select Case MenuName.ToUpper
                Case "CONTROL"
                    ControlMenuTables(RequestedTableKey)
                Case "DEVICE"
                    DeviceMenuTables(RequestedTableKey)
                Case "MANAGEMENT"
                    ManageMenuTables(RequestedTableKey)
                Case "SCALE"
                    ScaleMenuTables(RequestedTableKey)
                Case "HISTORY"
                    ' The save-history delegate must be set on the configurator before GetTable
                    ' runs. If the configurator is not a TablesPreferencesInitiator, CType throws
                    ' and the Catch block logs the error.
                    CType(m_objTablesConfigurator, TablesPreferencesInitiator).SaveHistoryTableDatabaseFunction = AddressOf m_objHistoryDBManager.SaveHistoryDB
                    m_objHistoryDBManager.GetTable(RequestedTableKey, RequestedTableLangaugeName)
                    ' Leaving here skips the TableObj check, InitializeRequestedTableObject, grid
                    ' registration and the read, because history tables are handled entirely by
                    ' m_objHistoryDBManager.
                    Exit Sub
                Case "TEST"
                    TestMenuTables(RequestedTableKey)
                Case "SERVICE"
                    ServiceMenuTables(RequestedTableKey)
                Case "INSTALLATION"
                    InstallMenuTables(RequestedTableKey)
            End Select

            ' A table the menu refused (its message shown) is not opened; the screen keeps no
            ' other table in its place.
            If TableObj Is Nothing Then
                g_frmMainForm.ClearSettingTablesTabPage()
                Exit Sub
            End If

            ' The calls from here on run in a fixed order: initialize with the display name,
            ' register grid events, prepare the screen, then start the read. Events are registered
            ' before the read so they are in place when it starts.
            InitializeRequestedTableObject(TableObj, RequestedTableLangaugeName)

            TableObj.RegisterForGridEvents(GridEventsRequest)
            PrepareToShowTable()
            StartReadTableProcess()

        Catch ex As Exception
            ' Any exception from the builders or the open sequence ends up here and is logged with
            ' the controller number. Nothing is rethrown, so the caller cannot tell the table
            ' failed to open.
            Utilities.WriteErrorToFile("cControl2_23", "SetReferenceToRequestedControllerTable", m_intControllerNumber, , ex.ToString)
        End Try
    End Sub
#End Region

#Region "Control Menu Tables"
    ''' <summary>
    ''' RequestedTableKey is passed ByRef but not changed here. Any key not listed leaves TableObj
    ''' unassigned.
    ''' </summary>
    Protected Overridable Sub ControlMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temperature Curve"
                TableObj = New TemperatureCurve
                ' The graph button's visibility and enabled state both follow the table's own
                ' EnableDisableGraph flag, so a table without a graph hides the button rather than
                ' greying it out.
                g_frmMainForm.btnGraph.Visible = TableObj.EnableDisableGraph
                g_frmMainForm.btnGraph.Enabled = TableObj.EnableDisableGraph
            Case "Humidity Treatment"
                If m_enumVentMode = VentMode.Standard_Mode Then
                    TableObj = New HumidityTreatment
                Else
                    ' The Exit Sub statements in this method just end it early, the same as the
                    ' refusal branches in the other builders that fall through without one.
                    MessageBox.Show(m_objLanguageControl("Precision_Msg") & " !", My.Application.Info.ProductName)
                    Exit Sub
                End If
            Case "Min/Max Level"
                TableObj = New MinMaxLevel
                _TableRelatedObjectList.Add(New MinMaxLevelDay)
                _TableRelatedObjectList.Add(New MinMaxLevelByTime)

            Case "Minimum Vent Timer"
                TableObj = New MinimumVentTimer
            Case "Static Pressure"
                ' A controller whose pressure unit is NA cannot open "Static Pressure" at all. The
                ' user sees an information message and no table is built.
                If m_objTablesConfigurator.PressureUnit = PressureUnits.NA Then
                    MessageBox.Show(CType(m_objLanguageControl("Static_pressure_Disabled"), String), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If VentMode = VentMode.Standard_Mode Then
                    TableObj = New StaticPressure_Precision
                Else
                    TableObj = New StaticPressure_Standatd
                End If
            Case "Timer Settings"
                TableObj = New TimerSettings
            Case "Control Mode"
                TableObj = New ControlMode
                _TableRelatedObjectList.Add(New Setup)

            Case "System Parameters"
                TableObj = New SystemParameters
                _TableRelatedObjectList.Add(New FeedQuantityUpdate)
        End Select
    End Sub
#End Region

#Region "Device Menu Tables"
    ''' <summary>
    ''' Every refusal branch here shows a message and leaves TableObj unassigned, which the
    ''' dispatcher reads as "table not opened".
    ''' </summary>
    Protected Overridable Sub DeviceMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Temp And Timer Settings"
                TableObj = New TempTimerSettings
                _TableRelatedObjectList.Add(New STD)
                _TableRelatedObjectList.Add(New Setup)
            Case "Levels Of Ventilation"
                ' The ventilation levels table opens only when the Vent relay group check returns
                ' NotExisting. Any other status shows a three-part message joined with vbCr.
                If CheckRelayGroupExisiting(RelayGruop.Vent) = RelayGroupExistingStatus.NotExisting Then
                    TableObj = New LevelsOfVentilation
                    _TableRelatedObjectList.Add(New Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New FanAirCapacity)
                    _TableRelatedObjectList.Add(New HouseDimensions)
                Else
                    MessageBox.Show(m_objLanguageControl("PP_Massage_Levels1") & vbCr & m_objLanguageControl("PP_Massage_Levels2") & vbCr & m_objLanguageControl("PP_Massage_Levels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Case "Variable Speed Fan Levels"
                ' Here the related table is added before TableObj is assigned. Only the order
                ' within _TableRelatedObjectList matters, and that order is unaffected.
                _TableRelatedObjectList.Add(New Sys_VentilationLevels)
                TableObj = New SpeedFanLevels
            Case "Cool Pad"
                TableObj = New CoolPad
            Case "Vent And Curtain Levels"
                ' Whether this table may open is decided elsewhere and stored in
                ' m_boolVentAndCurtainTableCanOpen. m_strVentAndCurtainsMsg holds the matching
                ' refusal text, which goes through Language before display.
                If m_boolVentAndCurtainTableCanOpen = True Then
                    TableObj = New VentAndCurtainLevels
                    _TableRelatedObjectList.Add(New Sys_StaticPressure)
                    _TableRelatedObjectList.Add(New Setup)
                    _TableRelatedObjectList.Add(New Sys_VentilationLevels)
                Else
                    MessageBox.Show(Language(m_strVentAndCurtainsMsg), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Water And Feed"
                TableObj = New WaterAndFeed
            Case "Stir Fan Levels"
                If CheckRelayGroupExisiting(RelayGruop.StirFan) = RelayGroupExistingStatus.NotExisting Then
                    TableObj = New StirFanLevels
                    _TableRelatedObjectList.Add(New Sys_VentilationLevels)
                Else
                    MessageBox.Show(m_objLanguageControl("PP_Massage_StirLevels1") & vbCr & m_objLanguageControl("PP_Massage_StirLevels2") & vbCr & m_objLanguageControl("PP_Massage_StirLevels3"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Light"
                TableObj = New Light
            Case "Stir Fan Program"
                ' In any mode other than Standard_Mode, "Stir Fan Program" opens ExtraSystems, the
                ' same table the "Extra Systems" key opens.
                If m_enumVentMode = VentMode.Standard_Mode Then
                    TableObj = New StirFanProgram
                Else
                    TableObj = New ExtraSystems
                End If
            Case "Emergency Setting"
                ' Emergency settings need at least one emergency card slot location in the
                ' configurator. With a count of 0, only the "card not exist" message is shown.
                If m_objTablesConfigurator.EmergencyCardSlotLocation.Count > 0 Then
                    TableObj = New EmergencySetting
                    _TableRelatedObjectList.Add(New SwitchCards)
                    _TableRelatedObjectList.Add(New Sys_EmergencySet)
                Else
                    MessageBox.Show(m_objLanguageControl("Emergency_Card_Not_Exist"), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Case "Foggers"
                If m_enumVentMode = VentMode.Standard_Mode Then
                    TableObj = New Foggers
                Else
                    MessageBox.Show(m_objLanguageControl("Precision_Msg") & " !", My.Application.Info.ProductName)
                End If
            Case "Extra Systems"
                TableObj = New ExtraSystems
        End Select
    End Sub
#End Region

#Region "Manage Menu Tables"
    ''' <summary>
    ''' Every key here opens its table unconditionally; there are no refusal branches in this menu.
    ''' </summary>
    Protected Overridable Sub ManageMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Bird Inventory"
                TableObj = New BirdInventory
                _TableRelatedObjectList.Add(New HistoryMortality)
                _TableRelatedObjectList.Add(New cEmptyTable())
                ' Index 1 is the cEmptyTable added on the previous line, with HistoryMortality at
                ' index 0. This holds only because the dispatcher cleared the list before calling.
                ' Otherwise TableCmd would be set on whichever object happened to sit at index 1.
                _TableRelatedObjectList(1).TableCmd = 117
            Case "Feed Inventory"
                TableObj = New FeedInventory
                _TableRelatedObjectList.Add(New WeekOfFlock)
                _TableRelatedObjectList.Add(New ActiveSilo)
                _TableRelatedObjectList.Add(New MainScreen)
            Case "Time And Date"
                TableObj = New Time
                _TableRelatedObjectList.Add(New WeekOfFlock)
            Case "Growth Day And Flock"
                TableObj = New GrowthDay
                _TableRelatedObjectList.Add(New FlockNum)
                _TableRelatedObjectList.Add(New NewFlock)
            Case "Alarm Setting"
                TableObj = New AlarmSetting
                _TableRelatedObjectList.Add(New Sys_Alarm_Setting)
            Case "Alarm Reset"
                TableObj = New Ralsator.AlarmReset
            Case "Fail Safe Setting"
                TableObj = New FailSave
            Case "Password"
                TableObj = New Password
        End Select
    End Sub
#End Region

#Region "Scale Menu Tables"
    ''' <summary>
    ''' Keys not listed leave TableObj unassigned, so the dispatcher clears the settings tab instead
    ''' of opening a table.
    ''' </summary>
    Protected Overridable Sub ScaleMenuTables(ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Scale Layout"
                TableObj = New ScaleLayout
            Case "General Settings"
                TableObj = New GlobalSetting
            Case "Bird Scale Setting"
                TableObj = New BirdScaleSetting
                ' Bird Scale Setting brings four helper tables: the SEXED and MIXED variants,
                ' ReferenceWeight and ScaleTimes, in that order.
                _TableRelatedObjectList.Add(New BirdScaleSetting_SEXED)
                _TableRelatedObjectList.Add(New BirdScaleSetting_MIXED)
                _TableRelatedObjectList.Add(New ReferenceWeight)
                _TableRelatedObjectList.Add(New ScaleTimes)
            Case "Feed Bin Setting"
                TableObj = New FeedBinSetting
            Case "Bird Curve"
                TableObj = New BirdCurve
                _TableRelatedObjectList.Add(New ReferenceWeight)
                ' GlobalSetting is a main table under "General Settings" and a related table here,
                ' for "Feed Conversion" and for "Last 100 Weights".
                _TableRelatedObjectList.Add(New GlobalSetting)
                _TableRelatedObjectList.Add(New Time)
            Case "Feed Conversion"
                ' On a cControl_403 this case is never reached for "Feed Conversion", because the
                ' dispatcher has already rerouted that key to HISTORY.
                TableObj = New FeedConversion
                _TableRelatedObjectList.Add(New GlobalSetting)
                _TableRelatedObjectList.Add(New HistoryMortality)
                _TableRelatedObjectList.Add(New HistoryFeed)
            Case "Scale Test"
                TableObj = New ScaleTest
                ' Scale Test and Scale Calibration each take ScaleLayout as their only related
                ' table.
                _TableRelatedObjectList.Add(New ScaleLayout)
            Case "Scale Calibration"
                TableObj = New ScaleCalibration
                _TableRelatedObjectList.Add(New ScaleLayout)
            Case "Last 100 Weights"
                TableObj = New Last100Weights
                _TableRelatedObjectList.Add(New GlobalSetting)
                _TableRelatedObjectList.Add(New WeightPointer)
        End Select
    End Sub
#End Region

End Class
