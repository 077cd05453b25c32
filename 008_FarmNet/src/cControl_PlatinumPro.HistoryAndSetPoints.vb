' Builds the table objects that a Platinum Pro controller screen shows: history tables for
' viewing, for database properties and for collection, set-point editors chosen from the table on
' screen, and hot-key status tables. Each path picks a concrete table by a name key, usually
' through m_objTablesFactory with a section key such as "HISTORY", "SET POINT" or "HOT KEY". It
' then adds any companion tables to the shared _TableRelatedObjectList and initializes the table
' through the shared m_objTablesConfigurator. The set-point builders write SetTableObj based on
' TableObj and leave it unassigned when no branch matches. The configurator and the
' related-objects list are reused across requests, so their contents are set or cleared just
' before each table is initialized.
Imports Ralsator
Imports Controller_406_Tables
Imports DalnoMex
Imports ControllerConfiguration
Imports SolnoLio
Imports DeviceManager
Imports Communication
Partial Public Class cControl_PlatinumPro
    Inherits BasePlatinumController


#Region "Declarations"

    '' Platinum pro

#End Region

#Region "History"

    ''' <summary>
    ''' Chooses the property-table class that describes a history table for the database, by key,
    ''' and hands it back through the ByRef _TableObj.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)
        ' The first non-Nothing key is stored in m_strHistoryTableRequestedKey and kept on later
        ' calls, but the Select below always switches on the key passed in this call.
        If IsNothing(m_strHistoryTableRequestedKey) Then m_strHistoryTableRequestedKey = RequestedTableKey
        ' Reached only when neither the stored key nor the passed key exists; _TableObj then keeps
        ' whatever the caller passed in.
        If IsNothing(m_strHistoryTableRequestedKey) Then Exit Sub

        ' Example: "Alarms" gives AlarmHistoryPropertyTable, while "Power Consumption" and any key
        ' not listed both give DailyHistoryPropertyTable.
        Select Case RequestedTableKey
            Case "Alarms"
                _TableObj = New PlatinumPro.AlarmHistoryPropertyTable
            Case "Table Of Events"
                _TableObj = New PlatinumPro.EventHistoryPropertyTable
            Case "History View"
                _TableObj = New PlatinumPro.HistoryViewHistoryPropertyTable
            Case "Power Consumption"
                _TableObj = New PlatinumPro.DailyHistoryPropertyTable
            Case Else
                _TableObj = New PlatinumPro.DailyHistoryPropertyTable
        End Select

        ' Every branch creates a class that this cast treats as a HistoryPropertyBaseTable, and
        ' the log flag is set before InitializeRequestedTableObject is called.
        CType(_TableObj, HistoryPropertyBaseTable).Log = m_boolLogReadHistory
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
    End Sub

    ''' <summary>
    ''' Creates the history table for the current menu through the factory and starts reading it;
    ''' RequestedTableKey is ByRef and comes back empty once a table exists.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)
        _TableObj = m_objTablesFactory.CreateTable(m_strSelectedMenu, RequestedTableKey)
        ' "History View" also gets an item-definition companion and a pressure conversion
        ' delegate; the lambda calls m_objMain_Screen.PressureToView each time a value is
        ' converted, not once here.
        If RequestedTableKey = "History View" Then
            _TableRelatedObjectList.Add(New PlatinumPro.HistoryViewItemsDefinition)
            RequestedTableKey = ""
            CType(_TableObj, PlatinumPro.HistoryView).PressureConvertFunction = New PlatinumPro.modConsts.ValueConvertor(Function(value) m_objMain_Screen.PressureToView(value))
        End If

        ' A created table consumes the key whichever branch made it, so the caller sees an empty
        ' RequestedTableKey afterwards.
        If Not _TableObj Is Nothing Then RequestedTableKey = ""

        g_frmMainForm.btnSet.Enabled = False
        ' The table index and log flag must be set before StartReadProcess so the read starts with
        ' them; showing the table comes last, after initialization.
        CType(_TableObj, cHistoryTable).CurrentControllerTableIndex = m_intRequestedControlleHistoryTableCurrentIndex
        CType(_TableObj, cHistoryTable).LogReadHistory = m_boolLogReadHistory
        CType(_TableObj, cHistoryTable).StartReadProcess()
        InitializeRequestedTableObject(_TableObj, m_strRequestedTableMultiLanguageName)
        PrepareToShowTable()
    End Sub

    ''' <summary>
    ''' Returns a new list on each call, filled by Collect_CreateTablesObjects with clearing
    ''' requested.
    ''' </summary>
    Public Overrides Function GetCollectHistoryTablesList() As List(Of Object)
        Dim listCollectTables As New List(Of Object)
        Collect_CreateTablesObjects(listCollectTables, True)
        Return listCollectTables
    End Function

    ''' <summary>
    ''' Fills ListCollectTables with one factory-made "HISTORY" table for each name in
    ''' m_listStrHistoryTablesName that passes IsTableSelectForCollect; names that fail the check
    ''' are only written to the error file.
    ''' </summary>
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal ClearRelayted As Boolean)
        ClearTableRelatedObjectsList()

        Try
            For Each strHistoryTableName As String In m_listStrHistoryTablesName
                If IsTableSelectForCollect(strHistoryTableName) Then
                    AddCollectTableToCollectList(ListCollectTables, strHistoryTableName, m_objTablesFactory.CreateTable("HISTORY", strHistoryTableName))
                Else
                    WriteErrorToFile("cControl_PlatinumPro", "Collect_CreateTablesObjects", 0, 0, strHistoryTableName & " N O T   Select For Collect ", 0, False, "", False)
                End If
            Next
        Catch ex As Exception
            ' Any failure while creating tables is raised again as a plain Exception whose message
            ' is the original ex.ToString text, so the original exception type is not kept.
            Throw New Exception(ex.ToString)
        End Try

        ' Second pass initializes every collected table; "History View" first gets a "History
        ' Setup" table attached as its HistoryViewItemsDefinition companion.
        For i As Integer = 0 To ListCollectTables.Count - 1
            Dim strName As String = CStr(ListCollectTables(i).TableName)

            If strName = "History View" Then
                ' The result is stored in a field that later iterations of this loop do not reset,
                ' so after it is set, InitiateRelatedTable also runs for each table that follows
                ' in the list.
                m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(CStr(ListCollectTables(i).TableName), "HistoryViewItemsDefinition", m_objTablesFactory.CreateTable("HISTORY", "History Setup"))
            End If

            If m_boolRelaytedTableAdded Then
                InitiateRelatedTable()
            End If

            ' The configurator is shared by all tables, so its TableName is overwritten for each
            ' one just before that table's InitializeTable.
            m_objTablesConfigurator.TableName = strName

            ' Tables with an entry in m_listRelaytedTablesForCollectedTable get that entry as a
            ' second InitializeTable argument; the rest get only the configurator.
            If m_listRelaytedTablesForCollectedTable.Keys.Contains(CStr(ListCollectTables(i).TableName)) Then
                ListCollectTables(i).InitializeTable(m_objTablesConfigurator, m_listRelaytedTablesForCollectedTable(CStr(ListCollectTables(i).TableName)))
            Else
                ListCollectTables(i).InitializeTable(m_objTablesConfigurator)
            End If
        Next
    End Sub

#End Region

#Region "Menus Tables Building"

    ''' <summary>
    ''' Picks SetTableObj, the set-point editor for the device-menu table in TableObj, by name or by
    ''' type; the first matching branch wins, e.g. both "LevelsOfVentilation" and
    ''' "LevelsOfVentilationNew" give the "LevelsOfVentilation" set-point table.
    ''' </summary>
    Protected Overrides Sub DeviceMenuTablesSetPointReference()

        If CheckTableObjName(TableObj, "LevelsOfVentilation", Nothing) = True Or CheckTableObjName(TableObj, "LevelsOfVentilationNew", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "LevelsOfVentilation")

        ElseIf CheckTableObjName(TableObj, "VentAndCurtainLevels", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "VentAndCurtainLevels")

        ElseIf CheckTableObjName(TableObj, "Fogger", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "Fogger")

        ElseIf CheckTableObjName(TableObj, "WaterAndFeed", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "WaterAndFeed")

        ElseIf CheckTableObjName(TableObj, "WaterAndFeedNew", Nothing) = True Then
            ' "WaterAndFeedNew" reuses the same set-point table as "WaterAndFeed".
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "WaterAndFeed")

        ElseIf TypeOf TableObj Is PlatinumPro.LightForFeedDays Or TypeOf TableObj Is PlatinumPro.LightForNoFeedDays Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "Light")

        ElseIf TypeOf TableObj Is PlatinumPro.LightForFeedDaysNew Or TypeOf TableObj Is PlatinumPro.LightForNoFeedDaysNew Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "Light")

        ElseIf CheckTableObjName(TableObj, "CoolPad", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "CoolPad")

        ElseIf CheckTableObjName(TableObj, "EmergencySetting", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "EmergencySetting")

        ElseIf CheckTableObjName(TableObj, "StirFanProgram", Nothing) = True Then
            ' These set-point tables are constructed directly instead of through the factory.
            SetTableObj = New PlatinumPro.Sys_StirFanProgram
        ElseIf CheckTableObjName(TableObj, "NaturalProgram", Nothing) = True Then
            SetTableObj = New PlatinumPro.Sys_NaturalProgram
        ElseIf CheckTableObjName(TableObj, "WaterOnDemand", Nothing) = True Then
            ' WaterOnDemand gets a set-point table only from memory version connon upward; below
            ' it SetTableObj is not assigned in this call.
            If m_objTablesConfigurator.MemoryVersion >= Memory_Version.connon Then
                SetTableObj = New PlatinumPro.Sys_WaterOnDemand
                Exit Sub
            End If
        ElseIf CheckTableObjName(TableObj, "FeedScaleProgram", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "FeedScaleProgram")
        ElseIf CheckTableObjName(TableObj, "FeedScaleProgram_Mem23", Nothing) = True Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "FeedScaleProgram_Mem23")
        ElseIf CheckTableObjName(TableObj, "FeedMixingFilling", Nothing) = True Then
            ' "FeedMixingFilling" shares the "FeedScaleProgram" set-point table.
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "FeedScaleProgram")
        ElseIf CheckTableObjName(TableObj, "SpeedFanLevelsSTD", Nothing) = True Then
            SetTableObj = New PlatinumPro.Sys_STDVar_Speed
        ElseIf CheckTableObjName(TableObj, "TempTimerSetting", Nothing) = True Then
            ' The main table is the same in every case; the memory version only decides which
            ' companion tables are added and in what order.
            SetTableObj = New PlatinumPro.Sys_TempAndTimerSetting
            Select Case m_objTablesConfigurator.MemoryVersion
                ' Celera_B1 to Celera_B6 get five companions starting with Sys_RadiantHeaters and
                ' ending with Sys_VentAndCurtainLevels; the range compares numeric enum values, so
                ' any value between the two also matches.
                Case Memory_Version.Celera_B1 To Memory_Version.Celera_B6
                    SetTableObj = New PlatinumPro.Sys_TempAndTimerSetting
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_RadiantHeaters)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_StirFan)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_TemperatureCurve)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentAndCurtainLevels)
                ' Example: a Celera_B7_To_Current controller gets six companions ending with
                ' Sys_VentAndCurtainLevelsNew, and any version not named gets the same six ending
                ' with Sys_VentAndCurtainLevelsTableVer5.
                Case Memory_Version.Celera_B7_To_Current
                    SetTableObj = New PlatinumPro.Sys_TempAndTimerSetting
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_TemperatureCurve)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_StirFan)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_RadiantHeaters)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_STD_Curtain)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentAndCurtainLevelsNew)

                Case Else
                    SetTableObj = New PlatinumPro.Sys_TempAndTimerSetting
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_TemperatureCurve)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_StirFan)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_RadiantHeaters)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentilationLevels)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_STD_Curtain)
                    _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentAndCurtainLevelsTableVer5)
            End Select
        Else
        End If

    End Sub

    ''' <summary>
    ''' FeedInventory also carries a FeedQuantityUpdate companion; any other management table leaves
    ''' SetTableObj unassigned.
    ''' </summary>
    Protected Overrides Sub ManagementMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "FeedInventory", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "FeedInventory")
            _TableRelatedObjectList.Add(New PlatinumPro.FeedQuantityUpdate)

        ElseIf CheckTableObjName(TableObj, "AlarmSetting", Nothing) Then 'alarm setting new alarm screen
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "AlarmSetting")
        Else
        End If
    End Sub

    Protected Overrides Sub ServiceMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "NippleFlush", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "NippleFlush")
        ElseIf CheckTableObjName(TableObj, "FeederAndDrinkers", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "FeederAndDrinkers")
        Else
        End If
    End Sub

    ''' <summary>
    ''' Control-menu set-point selection; for MinMaxLevel the editor follows the configured
    ''' LevelControl, and with neither SoftMin nor ByWeight_Future no table is assigned.
    ''' </summary>
    Protected Overrides Sub ControlMenuTablesSetPointReference()

        If CheckTableObjName(TableObj, "HumidityTreatment", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "HumidityTreatment")
        ElseIf CheckTableObjName(TableObj, "MinimumVentTimer", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "MinimumVentTimer")
        ElseIf CheckTableObjName(TableObj, "CO2Treatment", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "CO2Treatment")
        ElseIf CheckTableObjName(TableObj, "MinMaxLevel", Nothing) Then
            If m_objProgramConfigData.LevelControl = LevelControl.SoftMin Then
                SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "SoftMin")
            ElseIf m_objProgramConfigData.LevelControl = LevelControl.ByWeight_Future Then
                SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "ByWeight")
            End If
        ElseIf CheckTableObjName(TableObj, "HumidityTreatment", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "HumidityTreatment")
        ElseIf CheckTableObjName(TableObj, "EggRoom", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "EggRoom")
        ElseIf CheckTableObjName(TableObj, "TemperatureCurve", Nothing) Then
            ' Radiant and variable heaters are always added; floor heaters only from memory
            ' version 8 on OviTouch_Broiler or OviTouch_Layer, and cycle heaters from version 11
            ' on any type. Example: OviTouch_Layer at version 11 gets all four, another type at
            ' version 9 gets two.
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "TemperatureCurve")
            _TableRelatedObjectList.Add(New PlatinumPro.Sys_RadiantHeaters)
            _TableRelatedObjectList.Add(New PlatinumPro.Sys_VariabletHeaters)
            If m_intControllerMemoryVersion >= 8 And
                        (m_enumControllerType = ControllerType.OviTouch_Broiler Or m_enumControllerType = ControllerType.OviTouch_Layer) Then
                _TableRelatedObjectList.Add(New PlatinumPro.Sys_FloorHeater)
            End If
            If m_intControllerMemoryVersion >= 11 Then
                _TableRelatedObjectList.Add(New PlatinumPro.Sys_CycleHeaters)
            End If

        ElseIf CheckTableObjName(TableObj, "StaticPressure", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "StaticPressure")
            ' StaticPressure carries Sys_VentilationLevels as its companion.
            _TableRelatedObjectList.Add(New PlatinumPro.Sys_VentilationLevels)
        ElseIf CheckTableObjName(TableObj, "AmmoniaTreatment", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "AmmoniaTreatment")
        Else
        End If
    End Sub

    ''' <summary>
    ''' Install-menu and scale-menu builders below follow the same rule: one name gives one factory
    ''' table, anything else leaves SetTableObj unassigned.
    ''' </summary>
    Protected Overrides Sub InstallMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "AnalogOutput", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "AnalogOutput")
        ElseIf CheckTableObjName(TableObj, "CurtainSetup", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "CurtainSetup")
        Else
        End If
    End Sub

    Protected Overrides Sub ScaleMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "GlobalSetting", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "GlobalSetting")
        ElseIf CheckTableObjName(TableObj, "BirdCurve", Nothing) Then
            SetTableObj = m_objTablesFactory.CreateTable("SET POINT", "BirdCurve")
        Else
        End If
    End Sub

#End Region

#Region "Set Point Display"
    ''' <summary>
    ''' Decides whether the set-point button is enabled; without a name, the type name is stripped
    ''' of "Broiler", "Layers" and "Breeder", so a type named "WaterAndFeedBroiler" is looked up as
    ''' "WaterAndFeed".
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        If SetPointTableName = "" Then
            SetPointTableName = TableObj.GetType.Name.Replace("Broiler", "").Replace("Layers", "").Replace("Breeder", "")
        End If

        ' A name not in m_listStrTablesWithSetPoint always gives False; a listed table gives True
        ' unless a branch below returns False or falls through.
        If m_listStrTablesWithSetPoint.Contains(SetPointTableName) Then
            If CheckTableObjName(TableObj, "MinimumVentTimer", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "TempTimerSetting", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "SpeedFanLevelsSTD", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "RelayLayout", Nothing) Then
                ' RelayLayout never gets the button, even when listed.
                Return False
            ElseIf CheckTableObjName(TableObj, "LightForNoFeedDaysNew", Nothing) Or CheckTableObjName(TableObj, "LightForFeedDaysNew", Nothing) Then
                ' The New light tables get no button on OviTouch_Broiler or OviTouch_Layer and get
                ' it on every other controller type.
                If m_enumControllerType = ControllerType.OviTouch_Broiler Or m_enumControllerType = ControllerType.OviTouch_Layer Then
                    Return False
                End If
                Return True
            ElseIf CheckTableObjName(TableObj, "AnalogOutput", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "MinMaxLevel", Nothing) Then
                If m_objProgramConfigData.LevelControl = LevelControl.SoftMin Then
                    Return True
                ElseIf m_objProgramConfigData.LevelControl = LevelControl.ByWeight_Future Then
                    Return True
                End If

            ElseIf CheckTableObjName(TableObj, "WaterAndFeed", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "CurtainSetup", Nothing) Then
                If m_objProgramConfigData.VentMode = DalnoMex.VentMode.Vent_Natural Then
                    Return True
                End If
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.connon Then
                    Return True
                End If

            ElseIf CheckTableObjName(TableObj, "WaterOnDemand", Nothing) Then
                If m_objTablesConfigurator.MemoryVersion >= Memory_Version.connon Then
                    If m_enumControllerType = ControllerType.OviTouch_Broiler Or m_enumControllerType = ControllerType.OviTouch_Layer Then
                        Return False
                    End If
                    Return True
                End If
            ElseIf CheckTableObjName(TableObj, "AmmoniaTreatment", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "BirdCurve", Nothing) Then
                Return True
            ElseIf CheckTableObjName(TableObj, "FeedMixingFilling", Nothing) Then
                Return True
            Else
                Return True

            End If
        Else
            Return False
        End If

    End Function

#End Region


#Region "Set Of Set Point"

#End Region

#Region "Hot KEY"


    ''' <summary>
    ''' Maps a hot-key code to its "HOT KEY" status table and returns it through the ByRef
    ''' HotKeyTable; codes whose hardware is absent show a localized message and leave without
    ''' building a table.
    ''' </summary>
    Protected Overrides Sub CreateRequestedHotKey(ByVal hot_key As Byte, ByRef HotKeyTable As cTable)
        Try
            If hot_key > -1 Then
                ClearTableRelatedObjectsList()
            End If
            Select Case hot_key

                Case CInt(HotKey_E.TemperatrueAndHumidity) ' 0
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "TemperatrueAndHumidity")
                    ' hot_key is passed ByVal, so setting it to &HFF here changes only the local
                    ' copy, not the caller's value.
                    hot_key = &HFF ' clear the key status


                Case CInt(HotKey_E.StirFan) '9
                    ' The stir-fan table is built only when relay group C1_Stir_Fan exists;
                    ' otherwise three localized message lines are joined by carriage returns.
                    If CheckRelayGroupExisiting(RelayGruop.C1_Stir_Fan) = RelayGroupExistingStatus.Yes Then
                        HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "StirFan")
                        hot_key = &HFF

                    Else
                        MessageBox.Show(m_objLanguageControl("PP_Massage_StirLevels1") &
                        vbCr & m_objLanguageControl("PP_Massage_StirLevels2") & vbCr _
                        & m_objLanguageControl("PP_Massage_StirLevels3"),
                        My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                Case CInt(HotKey_E.ZoneInlet)  ' 10
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "ZoneInlet")
                    hot_key = &HFF


                Case CInt(HotKey_E.AnalogOutput) '5
                    If m_objConfigurator.CardExist(CARD_KIND.ANALOG_OUTPUT_CARD) Then
                        HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "AnalogOutputStatus")
                        hot_key = &HFF
                    Else
                        ' The "#" in the localized PP_CardNoIstalled text is replaced by the
                        ' localized analog-output name before it is shown.
                        MessageBox.Show(m_objLanguageControl("PP_CardNoIstalled").ToString.Replace("#", Language("PP_AnalogOutput")), My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                Case CInt(HotKey_E.WaterAndFeed) '6
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "WaterAndFeedStatus")
                    hot_key = &HFF

                Case CInt(HotKey_E.Light)   ' 4
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "LightStatus")
                    hot_key = &HFF

                Case CInt(HotKey_E.Curtains) '2
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "CurtainsPosition")
                    hot_key = &HFF

                Case CInt(HotKey_E.CurveStatus)  '1
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "CurveStatus")
                    hot_key = &HFF

                Case CInt(HotKey_E.FeedBin) '8
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "FeedBin")
                    hot_key = &HFF

                Case CInt(HotKey_E.BirdScale) '3
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "BirdScale")
                    hot_key = &HFF

                Case CInt(HotKey_E.EggRoom)   ' 13
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "EggRoom")
                    hot_key = &HFF

                Case CInt(HotKey_E.AirStatus)   ' 7
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "AirStatus")
                    hot_key = &HFF

                Case CInt(HotKey_E.Natural)    '12
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "Natural")
                    hot_key = &HFF

                Case CInt(HotKey_E.EggCounter)    '14
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "EggCounter")
                    hot_key = &HFF

                Case CInt(HotKey_E.FeedScale)    '11
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "FeedScale")
                    hot_key = &HFF

                Case CInt(HotKey_E.WaterMeter)    '15
                    HotKeyTable = m_objTablesFactory.CreateTable("HOT KEY", "WaterMeter")
                    hot_key = &HFF


                ' An unknown code shows a message with the main form's caption and leaves before
                ' initialization and logging.
                Case Else
                    MessageBox.Show("No Hot Key!   ",
                      g_frmMainForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
            End Select

            ' Related objects are initiated and the shared configurator gets its language
            ' collection and caption before InitializeTable receives the table with the
            ' related-objects list.
            If Not HotKeyTable Is Nothing Then

                'initiate related table.
                InitiateRelatedTable()
                m_objTablesConfigurator.LangCollection = m_objLanguageControl
                m_objTablesConfigurator.tablecaption = HotKeyTable.ToString
                HotKeyTable.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            End If

            ' The log entry holds the created table's type text with "Ralsator" removed from it.
            WriteLoggerFile("PlatinumPro", "CreateRequestedHotKey", ControlNumber, 0, "Create Hot Key:" & HotKeyTable.ToString.Replace("Ralsator", ""), 0, True, False, "", False, False)

        Catch ex As Exception

            ' Errors are written to the error file with the controller number and not raised
            ' again, so the caller sees HotKeyTable as it was last assigned.
            WriteErrorToFile("PlatinumPro", "CreateRequestedHotKey", Me.m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub

#End Region


End Class
