''' <summary>
''' Specializes the broiler controller for breeder flocks by replacing selected menu, history and
''' main-screen tables with breeder ones and handing every other table name to the base class. Each
''' menu method sets the current table object and fills _TableRelatedObjectList with companion
''' tables, so that list is shared state rebuilt per selection. Main-screen reads go to the base
''' reader when the controller version passes the 8/11 check. Otherwise they read the breeder
''' main-screen table, alarms and optional vision data, then convert each value and push it into the
''' parameter manager before the grid is loaded. History collection builds the selected history
''' tables, attaches related tables per table, and initializes each one against the shared tables
''' configurator.
''' </summary>
Public Class cControl_AC2000Breeder
    Inherits cControl_AC2000Broiler

    ''' <summary>
    ''' Passes the communication assembly object unchanged to the broiler base constructor and adds
    ''' no setup of its own.
    ''' </summary>
    Public Sub New(ByVal _objCommincationMessageAssembly As Object)
        MyBase.New(_objCommincationMessageAssembly)

    End Sub

    ''' <summary>
    ''' Fixed at True for every instance, so code that tests IsBreeder takes the breeder path
    ''' without checking version or table type.
    ''' </summary>
    Public Overrides ReadOnly Property IsBreeder As Boolean
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Calls the base first and sets ACType afterwards, so the breeder value is the one left in
    ''' place whatever the base assigned.
    ''' </summary>
    Public Overrides Sub InitiateTablePreferences()
        Try
            MyBase.InitiateTablePreferences()

            TablesPreferencesInitiatorObj.ACType = AC2000Type.AC2_Breeder
            ' Both parts must hold: 8.11 or 8.12 passes, but 9.3 fails because its minor 3 is
            ' below 11. It calls the base CreateMainScreenObject rather than the breeder override
            ' below.
            If m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 11 Then
                MyBase.CreateMainScreenObject()
            End If
        Catch ex As Exception
            ' Any failure here is logged under the "Controller_AC2000" name and then swallowed, so
            ' the caller is not told that preferences are only partly set.
            Utilities.WriteErrorToFile("Controller_AC2000", "InitiateTablePreferences", m_intControllerNumber, 0, ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Only "Feed Cycle" is handled here. It shows the Skip table, with a breeder FeedCycle as its
    ''' companion, and every other name goes to the broiler menu.
    ''' </summary>
    Protected Overrides Sub ControlMenuTables(ByVal SelectedTableName As String)
        Select Case SelectedTableName
            Case "Feed Cycle"
                TableObj = New AC2000_Breeder.Skip
                _TableRelatedObjectList.Add(New AC2000_Breeder.FeedCycle())
            Case Else
                MyBase.ControlMenuTables(SelectedTableName)
        End Select
    End Sub
    ''' <summary>
    ''' "Time/Growth Day" combines the broiler growth-day and time tables with the breeder day-cycle
    ''' and feed-cycle tables. "Mortality" pairs a management table with separate male and female
    ''' update tables.
    ''' </summary>
    Protected Overrides Sub ManagmentMenuTables(ByVal SelectedTableName As String)
        Select Case SelectedTableName
            Case "Time/Growth Day"
                TableObj = New AC2000_Breeder.ManagementTimeAndGrowthDay
                _TableRelatedObjectList.Add(New AC2000_Broiler.ACGrowthDay)
                _TableRelatedObjectList.Add(New AC2000_Broiler.ACTimeTable)
                _TableRelatedObjectList.Add(New AC2000_Breeder.DayCycle)
                _TableRelatedObjectList.Add(New AC2000_Breeder.FeedCycle)
            Case "Mortality"
                TableObj = New AC2000_Breeder.NewMortalityManagement
                _TableRelatedObjectList.Add(New AC2000_Breeder.MaleMortalityUpdate)
                _TableRelatedObjectList.Add(New AC2000_Breeder.FemaleMortalityUpdate)
            Case Else
                MyBase.ManagmentMenuTables(SelectedTableName)
        End Select
    End Sub
    ''' <summary>
    ''' Each matched key replaces the ByRef table and clears RequestedTableKey to an empty string
    ''' before the base call runs, so the base sees an empty key for breeder tables. Unmatched keys
    ''' reach the base unchanged with the table passed in.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryCommand(ByRef _TableObj As SolnoLio.cTable, ByRef RequestedTableKey As String)
        Select Case RequestedTableKey
            Case "Management Mortality"
                _TableObj = New AC2000_Breeder.MortalityManagement()
                _TableRelatedObjectList.Add(New AC2000_Breeder.MaleMortalityHistory())
                _TableRelatedObjectList.Add(New AC2000_Breeder.MaleMortalityUpdate)
                _TableRelatedObjectList.Add(New AC2000_Breeder.FemaleMortalityUpdate)
                RequestedTableKey = ""
            Case "Mortality"
                _TableObj = New AC2000_Breeder.NewHistoryMortality()
                _TableRelatedObjectList.Add(New AC2000_Breeder.MaleMortalityHistory())
                RequestedTableKey = ""
            Case "Management Poultry Count"
                _TableObj = New AC2000_Breeder.PoultryCount()
                _TableRelatedObjectList.Add(New AC2000_Breeder.InitiatePoultry)
                _TableRelatedObjectList.Add(New AC2000_Breeder.MaleMortalityHistory())
                RequestedTableKey = ""
            Case "Eggs"
                _TableObj = New AC2000_Breeder.NewHistoryEggs
                _TableRelatedObjectList.Add(New AC2000_Breeder.HatchesHistory())
                RequestedTableKey = ""
            Case "Management Egg Inventory"
                _TableObj = New AC2000_Breeder.ManagementEggs()
                _TableRelatedObjectList.Add(New AC2000_Breeder.HatchesHistory())
                _TableRelatedObjectList.Add(New AC2000_Breeder.EggUpdate)
                _TableRelatedObjectList.Add(New AC2000_Breeder.HatchUpdate)
                RequestedTableKey = ""
        End Select
        MyBase.SetReferenceToHistoryCommand(_TableObj, RequestedTableKey)
    End Sub
    ''' <summary>
    ''' "Male Female Curve" loads female and male curve companions. "Configuration" has no
    ''' companions, and anything else falls through to the broiler install menu.
    ''' </summary>
    Protected Overrides Sub InstallMenuTables(ByVal SelectedTableName As String)
        Select Case SelectedTableName
            Case "Male Female Curve"
                TableObj = New AC2000_Breeder.MaleFemaleCurve()
                _TableRelatedObjectList.Add(New AC2000_Breeder.CurveFemale())
                _TableRelatedObjectList.Add(New AC2000_Breeder.CurveMale)
            Case "Configuration"
                TableObj = New AC2000_Breeder.Configuration
            Case Else
                MyBase.InstallMenuTables(SelectedTableName)
        End Select
    End Sub

    ''' <summary>
    ''' Installs the breeder main-screen table. InitiateTablePreferences bypasses this override by
    ''' calling the base version explicitly.
    ''' </summary>
    Public Overrides Sub CreateMainScreenObject()
        m_objMainScreen = New AC2000_Breeder.General.MainScreen
    End Sub


    ''' <summary>
    ''' Reports one of three outcomes: EXIT_WITH_ERROR when the table or alarm read fails,
    ''' EXIT_WITH_PROCESS_ERROR when converting or displaying throws, and EXIT_WITH_SUCCESS
    ''' otherwise.
    ''' </summary>
    Public Overrides Function ReadAndDisplayMainScreenData() As MainScreenTableReadProcessStates
        ' Uses the same both-parts version test as InitiateTablePreferences. Controllers that pass
        ' it are read entirely by the broiler base.
        If (m_intControllerVerMajor >= 8 And m_intControllerVerMinor >= 11) Then
            Return MyBase.ReadAndDisplayMainScreenData()
        End If
        Dim _enuMainScreenTableReadProcessState As MainScreenTableReadProcessStates
        Try
            ' A failed read ends the read before alarms or display values are
            ' touched.
            Dim conPhase As Object = m_objMainScreen.ReadData(m_intControllerNumber, 0)
            If Not conPhase Then
                Return MainScreenTableReadProcessStates.EXIT_WITH_ERROR
            End If
        Catch ex As Exception
            Return MainScreenTableReadProcessStates.EXIT_WITH_ERROR
        End Try

        ' Exceptions from this block are logged and return EXIT_WITH_PROCESS_ERROR, which
        ' separates display failures from the read failures above.
        Try
            If Not ReadAlaramsFromController() Then
                Return MainScreenTableReadProcessStates.EXIT_WITH_ERROR
            End If
            ' Vision data is read only when g_objVision exists and has a nonzero controller
            ' number. A new Vision object is built on each pass, and a failed vision read skips
            ' CopyData without failing the method.
            If Not g_objVision Is Nothing Then
                If g_objVision.ReadControllerNumber <> 0 Then
                    oVision = New AC2000_Broiler.Vision
                    oVision.InitializeTable(m_objTablesConfigurator)
                    Dim visionRead As Boolean = oVision.ReadData(m_intControllerNumber)
                    If visionRead Then
                        oVision.CopyData()
                    End If
                End If

            End If
            ' The main screen takes m_strControllerTime as it stands before ReadControllerTime
            ' runs further down.
            m_objMainScreen.Time = m_strControllerTime
            Call m_objMainScreen.CopyData()
            m_objMainScreen.TemperatureUnit = m_objTablesConfigurator.TemperatureUnit
            m_objMainScreen.PressureUnit = m_objTablesConfigurator.PressureUnit
            m_objMainScreen.WeightUnit = m_objTablesConfigurator.WeightUnit
            'Main Screen Controller Times.
            ReadControllerTime()

            ' Parameters are reset before alarms are loaded and each key is written, so this pass
            ' starts from reset values rather than the previous read's.
            m_objMainScreenParametersManager.ResetAllParametersValues(m_intControllerNumber)
            load_alarm_value_to_main_screen_array()
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_GrowthDay, m_objMainScreen.MainScreen.growth_day, m_intControllerNumber)
            ' The growth day is also stored in the configurator, where
            ' Collect_CreateNoneHistoryTablesObjects later uses it as the poultry-count table
            ' index.
            m_objTablesConfigurator.GrowthDay = m_objMainScreen.MainScreen.growth_day

            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_SystemTime, m_strControllerTime, m_intControllerNumber)
            ' Setpoints are integer-divided by 100 before TempToView, so a raw 2550 becomes 25 and
            ' any fraction is dropped.
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_TunnelTemperatureSetPoint, m_objMainScreen.TempToView(m_objMainScreen.MainScreen.target \ 100), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_HeatTempSetPoint, m_objMainScreen.TempToView(m_objMainScreen.MainScreen.heat_temp \ 100), m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_CoolTEmpSetPoint, m_objMainScreen.TempToView(m_objMainScreen.MainScreen.cool_temp \ 100), m_intControllerNumber)

            ' Raw humidity is in tenths and is rounded to a whole number: 653 becomes 65.3 and is
            ' shown as "65".
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_RelativeHumiditySetPoint, Format(m_objMainScreen.MainScreen.target_humidity / 10, "##0"), m_intControllerNumber)

            ' The pressure conversion depends only on the major version: 8 or higher uses
            ' PressureConvert_AC2000PLUS_SE with argument 1, and lower versions use
            ' Pressure_Convert_AC2000. The result is stored as a string.
            Dim lngTmp As Object = m_objMainScreen.MainScreen.target_pressure
            If m_intControllerVerMajor >= 8 Then
                lngTmp = m_objMainScreen.PressureConvert_AC2000PLUS_SE(lngTmp, 1).ToString
            Else
                lngTmp = m_objMainScreen.Pressure_Convert_AC2000(lngTmp).ToString
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_StaticPressureSetPoint, lngTmp, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_FanState, m_objMainScreen.VentMode, m_intControllerNumber)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_VentilationLevel, m_objMainScreen.MainScreen.vent_level, m_intControllerNumber)

            lngTmp = m_objMainScreen.MainScreen.inside_temp
            lngTmp = m_objMainScreen.TempToView_Int(lngTmp)
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_InsideTemprature, lngTmp, m_intControllerNumber)

            ' Inside humidity is also in tenths but is left unformatted, so 456 is sent as 45.6.
            lngTmp = Val(m_objMainScreen.MainScreen.humidity) / 10
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_InsideRelativeHumidity, lngTmp, m_intControllerNumber)

            ' An outside temperature below -2000 is treated as no reading and shown as "---"
            ' without being converted.
            If m_objMainScreen.MainScreen.Temp_out < -2000 Then
                lngTmp = "---"
            Else
                lngTmp = m_objMainScreen.MainScreen.Temp_out
                lngTmp = m_objMainScreen.TempToView_Int(lngTmp)
            End If
            If IsNumeric(lngTmp) Then
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_OutTemprature, lngTmp, m_intControllerNumber)
            Else
                m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_OutTemprature, lngTmp, m_intControllerNumber)
            End If
            lngTmp = m_objMainScreen.MainScreen.humidity_out
            ' Outside humidity keeps one decimal: a raw 603 becomes "60.3".
            lngTmp = Format(CInt(lngTmp) / 10, "#0.0")
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_OutRelativeHumidity, lngTmp, m_intControllerNumber)

            lngTmp = m_objMainScreen.MainScreen.static_pressure
            If m_intControllerVerMajor >= 8 Then
                lngTmp = m_objMainScreen.PressureConvert_AC2000PLUS_SE(lngTmp, 1).ToString
            Else
                lngTmp = m_objMainScreen.Pressure_Convert_AC2000(lngTmp).ToString
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_StaticPressure, lngTmp, m_intControllerNumber)

            ' The weight array holds male, female and mixed weights at indexes 0, 1 and 2. Each is
            ' divided by 1000 with three decimals, so 2345 becomes "2.345".
            lngTmp = Format((m_objMainScreen.MainScreen.weight(0) / 1000), "#0.000")
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_MaleAvgWeight, lngTmp, m_intControllerNumber)
            lngTmp = Format((m_objMainScreen.MainScreen.weight(1) / 1000), "#0.000")
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_FemaleAvgWeight, lngTmp, m_intControllerNumber)
            lngTmp = Format((m_objMainScreen.MainScreen.weight(2) / 1000), "#0.000")
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_MixAvgWeight, lngTmp, m_intControllerNumber)
            ' Daily water and feed are shown as whole numbers with no scaling.
            lngTmp = Format(m_objMainScreen.MainScreen.daily_water, "#####0")
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_WaterDailyConsumption, lngTmp, m_intControllerNumber)
            lngTmp = Format(m_objMainScreen.MainScreen.daily_feed, "#####0")
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_FeedDailyConsumption, lngTmp, m_intControllerNumber)

            ' Only a raw value of exactly 1 shows the localized "On" text, and any other value
            ' shows "Off". The same rule applies to cooling and foggers below.
            If m_objMainScreen.MainScreen.heater = 1 Then
                lngTmp = m_objLanguageControl("Ac2_On")
            Else
                lngTmp = m_objLanguageControl("Ac2_Off")
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_Heaters_Ret_Status, lngTmp, m_intControllerNumber)
            If m_objMainScreen.MainScreen.cooling = 1 Then
                lngTmp = m_objLanguageControl("Ac2_On")
            Else
                lngTmp = m_objLanguageControl("Ac2_Off")
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_Heaters_CoolingValveRetStatus, lngTmp, m_intControllerNumber)

            If m_objMainScreen.MainScreen.foggers = 1 Then
                lngTmp = m_objLanguageControl("Ac2_On")
            Else
                lngTmp = m_objLanguageControl("Ac2_Off")
            End If
            m_objMainScreenParametersManager.UpdateItemValueByKey(MainScreenParametersKeys.MainScreen_Fogger_CoolingRetStatus, lngTmp, m_intControllerNumber)

            ' The grid is loaded last so that it reflects every key written above.
            LoadMainScreenParametersToGrid()
            _enuMainScreenTableReadProcessState = MainScreenTableReadProcessStates.EXIT_WITH_SUCCESS
        Catch ex As Exception
            Utilities.WriteErrorToFile("cControl_AC2000Breeder", "ReadMainScreen", ControlNumber, , ex.ToString)
            _enuMainScreenTableReadProcessState = MainScreenTableReadProcessStates.EXIT_WITH_PROCESS_ERROR 'ErrorState
        End Try
        Return _enuMainScreenTableReadProcessState
    End Function
    ''' <summary>
    ''' Returns the two AC type keys, "AC" and "AC_BREEDER", used to filter saved and loaded
    ''' settings.
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As List(Of String)
        Return New List(Of String)(New String() {"AC", "AC_BREEDER"})
    End Function

    ''' <summary>
    ''' Names both assemblies because this class builds tables from both the breeder and the broiler
    ''' namespaces.
    ''' </summary>
    Public Overrides Function TablesAssemblyName() As String
        Return "AC2000_Breeder,AC2000_Broiler"
    End Function

    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object))
        Try
            ClearTableRelatedObjectsList()
            If IsTableSelectForCollect("Temperature") Then
                AddCollectTableToCollectList(ListCollectTables, "Temperature", New AC2000_Broiler.NewHistoryTemperature)
            End If

            ' This check reads ControllerInfo rather than the m_intControllerVer fields. Versions
            ' that pass collect the combined humidity and CO2 table, and others collect humidity
            ' only.
            If ControllerInfo.ControllerVersionMajor >= 8 And ControllerInfo.ControllerVersionMinor >= 11 Then
                If IsTableSelectForCollect("Humidity and CO2") Then
                    AddCollectTableToCollectList(ListCollectTables, "Humidity and CO2", New AC2000_Broiler.NewHistoryHumidityCO2)
                End If
            Else
                If IsTableSelectForCollect("Humidity") Then
                    AddCollectTableToCollectList(ListCollectTables, "Humidity", New AC2000_Broiler.NewHistoryHumidity)
                End If
            End If

            If IsTableSelectForCollect("Water") Then
                AddCollectTableToCollectList(ListCollectTables, "Water", New AC2000_Broiler.NewHistoryWater)
            End If
            If IsTableSelectForCollect("Heaters") Then
                AddCollectTableToCollectList(ListCollectTables, "Heaters", New AC2000_Broiler.NewHistoryHeaters)
            End If
            If IsTableSelectForCollect("Scale History") Then
                AddCollectTableToCollectList(ListCollectTables, "Scale History", New AC2000_Broiler.NewScaleHistory)
            End If
            If IsTableSelectForCollect("Alarms") Then
                AddCollectTableToCollectList(ListCollectTables, "Alarms", New AC2000_Broiler.NewHistoryAlarm)
            End If
            If IsTableSelectForCollect("Mortality") Then
                AddCollectTableToCollectList(ListCollectTables, "Mortality", New AC2000_Breeder.NewHistoryMortality)
            End If
            If IsTableSelectForCollect("Eggs") Then
                AddCollectTableToCollectList(ListCollectTables, "Eggs", New AC2000_Breeder.NewHistoryEggs)
            End If
            If IsTableSelectForCollect("Feed") Then
                AddCollectTableToCollectList(ListCollectTables, "Feed", New AC2000_Broiler.NewHistoryFeed)
            End If


            ' Each table gets a fresh related list and a cleared flag, so companions added for one
            ' table do not carry over to the next.
            Dim i As Integer = 0
            For i = 0 To ListCollectTables.Count - 1 Step 1
                Dim _strTableName As String = CStr(ListCollectTables(i).TableName)
                _TableRelatedObjectList = New List(Of Object)
                m_boolRelaytedTableAdded = False

                Select Case _strTableName
                    ' Both "Last 24" and "Water" attach the water-pulse table.
                    Case "Last 24", "Water"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "NewWaterPulse", New AC2000_Broiler.NewWaterPulse)
                    Case "Heaters"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater2", New AC2000_Broiler.HistoryHeater2)
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater3", New AC2000_Broiler.HistoryHeater3)
                        ' Heater tables 4 to 6 are attached only when the minor version is above
                        ' 2. Heater tables 2 and 3 are always attached.
                        If CtrlVerMinor > 2 Then
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater4", New AC2000_Broiler.HistoryHeater4)
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater5", New AC2000_Broiler.HistoryHeater5)
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryHeater6", New AC2000_Broiler.HistoryHeater6)
                        End If
                    Case "Mortality"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "MaleMortalityHistory", New AC2000_Breeder.MaleMortalityHistory)
                    Case "Eggs"
                        _TableRelatedObjectList.Add(New AC2000_Breeder.HatchesHistory)
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HatchesHistory", New AC2000_Breeder.HatchesHistory)
                End Select

                ' IsBreeder on each table follows m_enumACType rather than this class's fixed
                ' IsBreeder property.
                ListCollectTables(i).IsBreeder = IIf(m_enumACType = AC2000Type.AC2_Breeder, True, False)
                ' The flag holds only the result of the last add call in the case above, so for
                ' Heaters it reflects the final table attached.
                If m_boolRelaytedTableAdded Then InitiateRelatedTable()
                ' The configurator is shared across tables, so its TableName must be set to this
                ' table just before InitializeTable reads it.
                m_objTablesConfigurator.TableName = _strTableName
                ListCollectTables(i).InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
            Next
            ' After the loop, the list still points at the last table's companions and is emptied
            ' here.
            If Not _TableRelatedObjectList Is Nothing Then _TableRelatedObjectList.Clear()

        Catch ex As Exception
            ' The error is rethrown as a plain Exception that carries the original text, so
            ' callers cannot catch it by its original type.
            Throw New Exception(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The poultry-count table is the entry just added at the end of the list. It and its
    ''' MaleMortalityHistory companion at index 1 use the growth day stored by the last main-screen
    ''' read as their table index.
    ''' </summary>
    Protected Overrides Sub Collect_CreateNoneHistoryTablesObjects(ByRef ListCollectTables As List(Of Object))
        If IsTableSelectForCollect("Poultry Count") Then
            AddCollectTableToCollectList(ListCollectTables, "Poultry Count", New AC2000_Breeder.PoultryCount)
            ListCollectTables(ListCollectTables.Count - 1).CurrentControllerTableIndex = m_objTablesConfigurator.GrowthDay
            _TableRelatedObjectList = New List(Of Object)
            _TableRelatedObjectList.Add(New AC2000_Breeder.InitiatePoultry)
            _TableRelatedObjectList.Add(New AC2000_Breeder.MaleMortalityHistory)
            _TableRelatedObjectList(1).CurrentControllerTableIndex = m_objTablesConfigurator.GrowthDay
        End If
        MyBase.Collect_CreateNoneHistoryTablesObjects(ListCollectTables)
    End Sub
End Class
