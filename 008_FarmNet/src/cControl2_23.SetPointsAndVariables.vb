' Registers this controller's setting tables, routes a selected table to its set-point table, and
' copies table values into controller-wide state. Set_Refernce starts from the current TableObj
' and passes control to a per-menu method chosen by m_strSelectedMenu; that method fills
' SetTableObj and _TableRelatedObjectList, which are then initialized and shown. UpdateVariables
' later reads TableObj and SetTableObj back into m_objTablesConfigurator and member fields.
' EnableDisableTablesSetpointBtn reads some of those same fields, such as LevelControl,
' MinimumVentilation and NaturalVentilation. CheckPassword and the BI test helpers each read a
' table from the controller, change it and transmit it back.
Imports Ralsator
Imports DalnoMex
Imports SolnoLio

Partial Public Class cControl2_23
    Inherits FarmNet.BasePlatinumController

    ''' <summary>
    ''' Rebuilds the registration from scratch by emptying the related-table list first. On each
    ''' line that uses If, related tables are recorded only when
    ''' AddTableToControllerSettingTablesList returned True, so a name that was already registered
    ''' gets no second set of related tables.
    ''' </summary>
    Protected Overridable Sub CreateSettingsTypeTable()
        _TableRelatedObjectListForSaveSetting.RemoveAll()
        ' Example: the first TempTimerSettings registration returns True, so STD and Setup are
        ' recorded as its related tables. A repeat registration returns False and records nothing.
        If AddTableToControllerSettingTablesList(New TempTimerSettings) Then AddRelatedTableForSavedTable("TempTimerSettings", New STD, New Setup)
        AddTableToControllerSettingTablesList(New STD)
        AddTableToControllerSettingTablesList(New TemperatureCurve)
        AddTableToControllerSettingTablesList(New StirFanLevels)
        AddTableToControllerSettingTablesList(New MinMaxLevelDay)
        AddTableToControllerSettingTablesList(New MinMaxLevelByTime)
        AddTableToControllerSettingTablesList(New MinimumVentTimer)
        AddTableToControllerSettingTablesList(New HumidityTreatment)
        AddTableToControllerSettingTablesList(New TimerSettings)
        AddTableToControllerSettingTablesList(New CoolPad)
        AddTableToControllerSettingTablesList(New Foggers)
        AddTableToControllerSettingTablesList(New Light)
        AddTableToControllerSettingTablesList(New WaterAndFeed)
        AddTableToControllerSettingTablesList(New ExtraSystems)
        AddTableToControllerSettingTablesList(New StaticPressure_Standatd)
        AddTableToControllerSettingTablesList(New StaticPressure_Precision)
        If AddTableToControllerSettingTablesList(New ControlMode) Then AddRelatedTableForSavedTable("ControlMode", New Setup)
        If AddTableToControllerSettingTablesList(New BirdCurve) Then AddRelatedTableForSavedTable("BirdCurve", New ReferenceWeight, New GlobalSetting, New Time)
        AddTableToControllerSettingTablesList(New LevelsOfVentilation)
        AddRelatedTableForSavedTable("LevelsOfVentilation", New Sys_VentilationLevels, New FanAirCapacity, New HouseDimensions)
        AddTableToControllerSettingTablesList(New FeedCalibration)
        AddTableToControllerSettingTablesList(New WaterCalibration)
        AddTableToControllerSettingTablesList(New Setup)
        If AddTableToControllerSettingTablesList(New RelayLayout) Then AddRelatedTableForSavedTable("RelayLayout", New Ralsator.SwitchCards)
        AddTableToControllerSettingTablesList(New AnalogSensors)
        AddTableToControllerSettingTablesList(New DigitalSensors)
        AddTableToControllerSettingTablesList(New TempDefinition)
        AddTableToControllerSettingTablesList(New CurtainSetup)
        If AddTableToControllerSettingTablesList(New VentAndCurtainLevels) Then AddRelatedTableForSavedTable("VentAndCurtainLevels", New Sys_StaticPressure, New Setup)
        AddTableToControllerSettingTablesList(New ScaleLayout)
        If AddTableToControllerSettingTablesList(New SystemParameters) Then AddRelatedTableForSavedTable("SystemParameters", New Sys_FeedInventory)
        If AddTableToControllerSettingTablesList(New AlarmSetting) Then AddRelatedTableForSavedTable("AlarmSetting", New Sys_Alarm_Setting)
        If AddTableToControllerSettingTablesList(New EmergencySetting) Then AddRelatedTableForSavedTable("EmergencySetting", New Sys_EmergencySet)
        AddTableToControllerSettingTablesList(New StirFanProgram)
        AddTableToControllerSettingTablesList(New Sys_RelayLayout)
        AddTableToControllerSettingTablesList(New AnalogOutput)
        AddTableToControllerSettingTablesList(New SolnoLio.TempReminder)
        AddTableToControllerSettingTablesList(New FanAirCapacity)
        AddTableToControllerSettingTablesList(New HouseDimensions)
        AddTableToControllerSettingTablesList(New SpeedFanLevels)
        AddTableToControllerSettingTablesList(New FeedBinSetting)
        AddTableToControllerSettingTablesList(New GlobalSetting)
        If AddTableToControllerSettingTablesList(New BirdScaleSetting_MIXED) Then AddRelatedTableForSavedTable("BirdScaleSetting_MIXED", New ReferenceWeight, New ScaleTimes)
        If AddTableToControllerSettingTablesList(New BirdScaleSetting_SEXED) Then AddRelatedTableForSavedTable("BirdScaleSetting_SEXED", New ReferenceWeight, New ScaleTimes)
        AddTableToControllerSettingTablesList(New ScaleTimes)
        AddTableToControllerSettingTablesList(New FeederAndDrinkers)
        AddTableToControllerSettingTablesList(New Sys_FeedersAndDrinkers)
        AddTableToControllerSettingTablesList(New NippleFlush)
        AddTableToControllerSettingTablesList(New Sys_NippleFlushing)
        AddTableToControllerSettingTablesList(New FailSave)
    End Sub

    ''' <summary>
    ''' Returns True and appends the table together with its short name when that name is new.
    ''' Returns False and adds nothing when the name is already in m_strListSettingTablesList.
    ''' Because this method always appends the object and the name together, both lists grow in
    ''' step.
    ''' </summary>
    Protected Function AddTableToControllerSettingTablesList(ByVal table As SolnoLio.cTable) As Boolean
        ' The table name is the text after the first dot of ToString, so "Ralsator.STD" gives
        ' "STD". Only that second segment is kept, and a string without a dot throws
        ' IndexOutOfRangeException.
        Dim tableName As String = table.ToString.Split(".")(1)
        If Not m_strListSettingTablesList.Contains(tableName) Then
            m_objListSettingTablesList.Add(table)
            m_strListSettingTablesList.Add(tableName)
            Return True
        Else
            ' The parameter is ByVal, so this clears only the local reference; the caller's
            ' variable still refers to the object.
            table = Nothing
            Return False
        End If
    End Function

    ''' <summary>
    ''' Picks the broadcast scope for a table. It starts at SendToAllUnit, narrows to Setups for
    ''' setup tables and to Relays for relay tables, and any name containing StaticPressure
    ''' overrides all of these with PressureRange.
    ''' </summary>
    Public Overrides Function ValidTOTransmitTableToOtherController(ByVal table As SolnoLio.cTable) As SendToAllOptions
        Dim result As SendToAllOptions = SendToAllOptions.SendToAllUnit ' init value is all screen
        If TableWithSetup(table) Then result = SendToAllOptions.Setups
        ' A table that is both a setup table and a relay table goes back to SendToAllUnit. With
        ' the two name lists these overrides use, no name is in both. Example:
        ' "Ralsator.EmergencySetting" is not a setup table but is a relay table, so the result
        ' becomes Relays.
        If TableWithRelays(table) Then result = IIf(result = SendToAllOptions.Setups, SendToAllOptions.SendToAllUnit, SendToAllOptions.Relays)

        ' Example: "Ralsator.StaticPressure_Precision" becomes "StaticPressure_Precision",
        ' contains "StaticPressure", and returns PressureRange even if an earlier line set Setups
        ' or Relays.
        If table.ToString.Replace("Ralsator.", "").Replace("Controller_403_Tables.", "").Contains("StaticPressure") Then result = SendToAllOptions.PressureRange
        Return result
    End Function

    ''' <summary>
    ''' Matches exact names only after the two namespace prefixes are stripped. A name that carries
    ''' any other prefix keeps it and is not matched.
    ''' </summary>
    Protected Overrides Function TableWithRelays(table As cTable) As Boolean
        Dim result As Boolean = False

        Dim tableListWithRelayList = New List(Of String)({"EmergencySetting", "TempTimerSettings", "EmergencySetting_PCI"})
        Dim tableName As String = table.ToString.Replace("Ralsator.", "").Replace("Controller_403_Tables.", "")

        If tableListWithRelayList.Contains(tableName) Then result = True

        Return result
    End Function

    ''' <summary>
    ''' Uses the same prefix stripping and exact matching as TableWithRelays, against the
    ''' ControlMode and TempDefinition names.
    ''' </summary>
    Protected Overrides Function TableWithSetup(table As cTable) As Boolean
        Dim result As Boolean = False
        Dim tableListWithSetupList = New List(Of String)({"ControlMode", "TempDefinition"})
        Dim tableName As String = table.ToString.Replace("Ralsator.", "").Replace("Controller_403_Tables.", "")

        If tableListWithSetupList.Contains(tableName) Then result = True
        Return result
    End Function

    ''' <summary>
    ''' With no name given, it checks the current TableObj's type name. Only names in
    ''' m_listStrTablesWithSetPoint can ever return True; the branches below then narrow a few of
    ''' them by controller state.
    ''' </summary>
    Protected Overrides Function EnableDisableTablesSetpointBtn(Optional ByVal SetPointTableName As String = "") As Boolean
        If SetPointTableName = "" Then SetPointTableName = TableObj.GetType.Name
        If m_listStrTablesWithSetPoint.Contains(SetPointTableName) Then
            ' Matches InstallMenuTablesSetPointReference, which maps CurtainSetup to a set-point
            ' table only in VentMode.CURTAIN.
            If SetPointTableName = "CurtainSetup" And m_enumVentMode <> VentMode.CURTAIN Then
                Return False
            ElseIf SetPointTableName = "MinMaxLevel" Then
                ' LevelControl is set in UpdateVariables from the ControlMode table's second
                ' variable, so the button follows the last ControlMode update.
                If m_objTablesConfigurator.LevelControl = LevelControl.BY_DAY_TIME Then Return True
                Return False
            ElseIf SetPointTableName = "WaterAndFeed" Then
                ' WaterAndFeed stays disabled even when it is in the set-point list.
                Return False
            ElseIf SetPointTableName = "MinimumVentTimer" Then
                ' Enabled only when minimum ventilation is No and natural ventilation is Yes, the
                ' values UpdateVariables takes from Setup positions 6 and 7.
                If m_objTablesConfigurator.MinimumVentilation = YES_NO.No And m_objTablesConfigurator.NaturalVentilation = YES_NO.Yes Then Return True
                Return False
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The caption "RETURN" does nothing. The previous SetTableObj and related tables are cleared
    ''' before dispatch, so a menu or table with no mapping leaves SetTableObj Nothing and shows the
    ''' message instead of the earlier set-point table. A menu name not listed in the Select matches
    ''' no case.
    ''' </summary>
    Public Overrides Sub Set_Refernce(ByVal table_caption As String)
        If (table_caption = "RETURN") Then
            Exit Sub
        End If

        If (TableObj Is Nothing) Then
            MessageBox.Show("No Set Point!    ", My.Application.Info.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            modGlobals.SetTableObj = Nothing
            _TableRelatedObjectList.Clear()
            Select Case m_strSelectedMenu
                Case "CONTROL" : ControlMenuTablesSetPointReference()
                Case "DEVICE" : DeviceMenuTablesSetPointReference()
                Case "MANAGEMENT" : ManagementMenuTablesSetPointReference()
                Case "SCALE" : ScaleMenuTablesSetPointReference()
                Case "SERVICE" : ServiceMenuTablesSetPointReference()
                Case "INSTALLATION" : InstallMenuTablesSetPointReference()
            End Select
            ' The related tables collected during dispatch go through InitiateRelatedTable and are
            ' then passed to InitializeTable, before Show_Set displays the result.
            If (Not SetTableObj Is Nothing) Then
                InitiateRelatedTable()
                modGlobals.SetTableObj.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
                Show_Set()
            Else
                MessageBox.Show("No Set Point!   ", g_frmMainForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the first matching name. Both static pressure variants open the same Sys_StaticPressure
    ''' table.
    ''' </summary>
    Protected Overrides Sub ControlMenuTablesSetPointReference()

        If CheckTableObjName(TableObj, "TemperatureCurve") Then
            SetTableObj = New Sys_Temp_Curve
            _TableRelatedObjectList.Add(New Sys_RadiantHeaters)
        ElseIf CheckTableObjName(TableObj, "HumidityTreatment") Then
            SetTableObj = New Sys_Humidity
        ElseIf CheckTableObjName(TableObj, "StaticPressure_Precision") Then
            SetTableObj = New Sys_StaticPressure
        ElseIf CheckTableObjName(TableObj, "StaticPressure_Standatd") Then
            SetTableObj = New Sys_StaticPressure
        ElseIf CheckTableObjName(TableObj, "MinMaxLevel") Then
            ' In any level-control mode other than BY_DAY_TIME, SetTableObj stays Nothing, so
            ' Set_Refernce reports "No Set Point!".
            If DirectCast(TableObj, MinMaxLevel).MinMaxLevel = Ralsator.modConsts.LevelControl.BY_DAY_TIME Then SetTableObj = New Sys_SoftMinMaxLevel
        ElseIf CheckTableObjName(TableObj, "MinimumVentTimer") Then
            SetTableObj = New Sys_MinimumVentTimer
        End If
    End Sub

    Protected Overrides Sub DeviceMenuTablesSetPointReference()

        If CheckTableObjName(TableObj, "LevelsOfVentilation") Then
            SetTableObj = New Sys_VentilationLevels
        ElseIf CheckTableObjName(TableObj, "TempTimerSettings") Then
            ' The temperature/timer set-point table is opened with four related tables, collected
            ' here in this order.
            SetTableObj = New Sys_TempAndTimerSetting
            _TableRelatedObjectList.Add(New Sys_RadiantHeaters)
            _TableRelatedObjectList.Add(New Sys_VentilationLevels)
            _TableRelatedObjectList.Add(New Sys_StirFan)
            _TableRelatedObjectList.Add(New Sys_Temp_Curve)
        ElseIf CheckTableObjName(TableObj, "VentAndCurtainLevels") Then
            SetTableObj = New Sys_VentAndCurtainLevels
        ElseIf CheckTableObjName(TableObj, "StirFanProgram") Then
            SetTableObj = New Sys_StirFanProgram
        ElseIf CheckTableObjName(TableObj, "CoolPad") Then
            SetTableObj = New Sys_CoolPad
        ElseIf CheckTableObjName(TableObj, "Foggers") Then
            SetTableObj = New Sys_Foggers
        ElseIf CheckTableObjName(TableObj, "Light") Then
            SetTableObj = New Sys_Light
        ElseIf CheckTableObjName(TableObj, "EmergencySetting") Then
            SetTableObj = New Sys_EmergencySet
        End If
    End Sub

    ''' <summary>
    ''' The Management menu maps FeedInventory, with FeedQuantityUpdate as its related table, and
    ''' AlarmSetting; any other table gets no set-point table.
    ''' </summary>
    Protected Overrides Sub ManagementMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "FeedInventory") Then
            SetTableObj = New Sys_FeedInventory
            _TableRelatedObjectList.Add(New FeedQuantityUpdate)
        ElseIf CheckTableObjName(TableObj, "AlarmSetting") Then
            SetTableObj = New Sys_Alarm_Setting
        End If

    End Sub

    ''' <summary>
    ''' The Service menu has exactly two mappings, for nipple flushing and for feeders and drinkers.
    ''' </summary>
    Protected Overrides Sub ServiceMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "NippleFlush") Then
            SetTableObj = New Sys_NippleFlushing
        ElseIf CheckTableObjName(TableObj, "FeederAndDrinkers") Then
            SetTableObj = New Sys_FeedersAndDrinkers
        End If

    End Sub

    Protected Overrides Sub InstallMenuTablesSetPointReference()

        ' Or evaluates both checks, and either table name maps to the same Sys_RelayLayout.
        If CheckTableObjName(TableObj, "RelayLayout") Or CheckTableObjName(TableObj, "RelayLayout_PCI") Then
            SetTableObj = New Sys_RelayLayout
        ElseIf CheckTableObjName(TableObj, "CurtainSetup") And m_enumVentMode = VentMode.CURTAIN Then
            SetTableObj = New Sys_VentAndCurtainLevels
        End If
    End Sub

    ''' <summary>
    ''' In the Scale menu, only GlobalSetting has a set-point table, Sys_BirdCurve.
    ''' </summary>
    Protected Overrides Sub ScaleMenuTablesSetPointReference()
        If CheckTableObjName(TableObj, "GlobalSetting") Then
            SetTableObj = New Sys_BirdCurve
        End If
    End Sub

    ''' <summary>
    ''' Compares the relay code stored at index with MIXING_DAMPER in the Relays enum. Any
    ''' exception, such as an index outside _RelaysLayout, returns False instead of propagating.
    ''' </summary>
    Protected Overridable Function IsTemperatureRelaytedRelay(ByVal index As Integer) As Boolean
        Try
            If _RelaysLayout(index) < Relays.MIXING_DAMPER Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Sub CheckPassword()
        ' Both flags are reset first, so a failed read, whether by early exit or by exception,
        ' leaves no password prompt requested.
        AskUserForPWD = False
        PasswordRequired = False
        Try
            password = New Password
            password.InitializeTable(m_objTablesConfigurator)
            If Not password.ReadData(m_intControllerNumber, 0) Then
                Utilities.WriteLoggerFile("2.23 Controller", "CheckPassword", 0, 0, " FAILED to read PWD Data -> return status SEARCH_BARN_DONE_FAILED")
                Exit Sub
            End If

            password.CopyData(DataDirection.FromTableToForm)

            ' control_pass is filled as slot 0 for the master password, slots 1 to 5 for user
            ' passwords and slot 6 for the visitor password.
            control_pass(0) = password.MasterPassword
            For i = 1 To 5
                control_pass(i) = password.UserPassword(i)
            Next
            control_pass(6) = password.VisitorPassword

            ' MasterPassword is tested as a Boolean, so any nonzero value counts as set and
            ' triggers the prompt.
            If password.MasterPassword Then
                Utilities.WriteLoggerFile("2.23 Controller", "CheckPassword", 0, 0, " password.MasterPassword <> 0 -> return status CHECK_PASSWORD")
                AskUserForPWD = True
            Else
                Utilities.WriteLoggerFile("2.23 Controller", "CheckPassword", 0, 0, " password.MasterPassword = 0 -> return status SEARCH_BARN_DONE_OK")
            End If

        Catch ex As Exception
            Utilities.WriteLoggerFile("2.23 Controller", "CheckPassword", 0, 0, " FAILED to read PWD Data -> return status SEARCH_BARN_DONE_FAILED")
        End Try

    End Sub

    ''' <summary>
    ''' Each If block checks the current table independently, so every block whose condition holds
    ''' runs. The positions in varray are fixed by each table's UpdateVariables.
    ''' </summary>
    Public Overrides Sub UpdateVariables()
        Dim varray As New List(Of Object)

        If CheckTableObjName(TableObj, "RelayLayout") Then
            TableObj.UpdateRelayArray(_RelaysLayout)
        End If

        If CheckTableObjName(TableObj, "RelayLayout_PCI") Then
            TableObj.UpdateRelayArray(_RelaysLayout)
        End If

        If CheckTableObjName(TableObj, "AnalogOutput") Then
            DirectCast(TableObj, AnalogOutput).UpdateAnalogOutputArray(m_arrayObjAnalogOutput)
            m_objTablesConfigurator.AnalogOutputs = m_arrayObjAnalogOutput.ToArray
        End If

        If CheckTableObjName(TableObj, "ControlMode") Then
            varray = New List(Of Object)
            TableObj.UpdateVariables(varray)
            ' Position 0 holds the empty-house mode and position 1 the level control that
            ' EnableDisableTablesSetpointBtn tests for MinMaxLevel.
            m_enumEmptyHouse = CByte(varray(0))
            m_objTablesConfigurator.LevelControl = varray(1)
        End If
        ' Setup variables are read by fixed position (units first, then growing zone and minimum
        ' ventilation), and positions 7 to 10 only when present. Example: with 9 items, natural
        ' and tunnel ventilation are updated while vent mode and PressureCardFailed keep their
        ' earlier values.
        If CheckTableObjName(TableObj, "Setup", New List(Of String)({"Curtain"})) Then
            varray = New List(Of Object)
            TableObj.UpdateVariables(varray)
            m_objTablesConfigurator.TemperatureUnit = varray(0)
            m_objTablesConfigurator.WeightUnit = varray(1)
            m_objTablesConfigurator.LengthUnit = varray(4)
            m_objTablesConfigurator.PressureUnit = varray(2)
            m_objTablesConfigurator.CapacityUnit = varray(3)
            m_objTablesConfigurator.GrowingZone = varray(5)
            m_objTablesConfigurator.MinimumVentilation = varray(6)
            If varray.Count >= 8 Then m_objTablesConfigurator.NaturalVentilation = varray(7)
            If varray.Count >= 9 Then m_objTablesConfigurator.TunnelVentilation = varray(8)
            If varray.Count >= 10 Then m_enumVentMode = CByte(varray(9))
            If varray.Count >= 11 Then m_objTablesConfigurator.PressureCardFailed = varray(10)
            ' These run after units and vent mode are refreshed, so the levels and main screen are
            ' rebuilt from the new values.
            VentAndCurtainsLevelBL()
            InitMainScreenTableData()
        End If

        If CheckTableObjName(TableObj, "GrowthDay") Then
            varray = New List(Of Object)
            TableObj.UpdateVariables(varray)
            m_objTablesConfigurator.GrowthDay = varray(0)
            ' The growth day is stored both in the configurator and in the controller's own field.
            m_intGrowthDay = varray(0)
        End If

        If CheckTableObjName(TableObj, "ScaleLayout") Then
            varray = New List(Of Object)
            TableObj.UpdateVariables(varray)
            m_objTablesConfigurator.SiloSelected = varray(0)

        End If
        ' Scale setting tables return a single byte for ScaleMode rather than a list.
        Dim byVar As Byte
        If IsScaleSettingTableInclude(TableObj) Then
            TableObj.UpdateVariables(byVar)
            m_objTablesConfigurator.ScaleMode = byVar
        End If

        ' SetTableObj is whatever the last Set_Refernce opened. Temperature curve tables return
        ' the reminder change, and static pressure tables return the side vent selection, after
        ' which the levels are recomputed.
        If Not SetTableObj Is Nothing Then
            If TypeOf SetTableObj Is Sys_Temp_Curve Then
                SetTableObj.UpdateVariables(m_floatTemperatueReminderChange)
            End If
            If TypeOf SetTableObj Is Sys_StaticPressure Then
                varray = New List(Of Object)
                SetTableObj.UpdateVariables(varray)
                m_enumSideVentSelection = varray(0)
                VentAndCurtainsLevelBL()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Accepts the table as Object and relies only on its ToString, so any object whose string
    ''' matches a listed name counts as a scale setting table.
    ''' </summary>
    Protected Overridable Function IsScaleSettingTableInclude(ByVal table As Object) As Boolean
        Dim SetTableList = New List(Of String)({"GlobalSetting", "ScaleHistory", "BirdCurve", "GlobalSetting", "Last100Weights"})
        ' Only the Ralsator prefix is removed, so only names in that form match the list.
        Dim tableName As String = table.ToString.Replace("Ralsator.", "")
        If SetTableList.Contains(tableName) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Runs ValueValidation with zero and Nothing arguments, only when GlobalSetting is the current
    ''' table.
    ''' </summary>
    Public Sub update_skip_settings()
        If CheckTableObjName(TableObj, "GlobalSetting") Then
            TableObj.ValueValidation(0, 0, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string for every group id.
    ''' </summary>
    Public Overrides Function GetDeviceGroupName(ByVal GroupId As Byte) As String
        Return ""
    End Function


    ''' <summary>
    ''' Enum.GetNames returns the Relays member names ordered by their underlying values.
    ''' </summary>
    Protected Overrides Function GetRelaysNames() As List(Of String)
        Dim result As List(Of String) = New List(Of String)(System.Enum.GetNames(GetType(Relays)))

        Return result
    End Function

    Protected Overrides Function GetAnalogSensorsCodes() As List(Of String)
        Return New List(Of String)(System.Enum.GetNames(GetType(AnalogSensorsCodes)))
    End Function

    ''' <summary>
    ''' Read, copy to form, change, copy back, transmit. Copying from the table first keeps the
    ''' other fields as read, so only SetTime changes. UpdateTimeOnly is set before InitializeTable.
    ''' </summary>
    Protected Overrides Sub UpdateControllerTimeToMidnightForBITest()


        Dim timeTable As New Time
        timeTable.UpdateTimeOnly = True
        timeTable.InitializeTable(m_objTablesConfigurator, Nothing)
        timeTable.ReadData(m_intControllerNumber, 0)
        timeTable.CopyData(DataDirection.FromTableToForm)
        timeTable.SetTime = "23:59"
        timeTable.CopyData(DataDirection.FromFormToTable)
        timeTable.TransmitData(m_intControllerNumber)
        DisposeObject(timeTable)
    End Sub

    ''' <summary>
    ''' Writes random mortality to the controller for the BI test. Random.Next(1, 199) returns 1 to
    ''' 198, because the upper bound is exclusive.
    ''' </summary>
    Protected Overrides Sub UpdateMortalityForBITest()

        Dim randomGenerator = New Random
        Dim birdInv = New BirdInventory
        ' Creates the list if needed and clears it, so this test replaces any related tables left
        ' by Set_Refernce.
        If _TableRelatedObjectList Is Nothing Then _TableRelatedObjectList = New List(Of Object)
        _TableRelatedObjectList.Clear()

        ' The bird inventory table is initialized with one related entry, an empty table whose
        ' command is set to BirdInventory.
        _TableRelatedObjectList.Add(New cEmptyTable)
        _TableRelatedObjectList(0).TableCmd = Commands.BirdInventory

        InitializeRequestedTableObject(birdInv, "Mortality")

        birdInv.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)

        birdInv.ReadData(m_intControllerNumber, 0)
        birdInv.CopyData(DataDirection.FromTableToForm)
        birdInv.UpdateMortality(randomGenerator.Next(1, 199), randomGenerator.Next(1, 199), randomGenerator.Next(1, 199), randomGenerator.Next(1, 199))
        birdInv.CopyData(DataDirection.FromFormToTable)
        birdInv.TransmitData(m_intControllerNumber)
        DisposeObject(birdInv)
        DisposeObject(randomGenerator)

    End Sub


End Class
