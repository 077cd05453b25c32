' Builds the table objects this controller uses for relay testing, history lookup, history
' collection and calibration settings, and fills the shared g_objVision items with live readings
' and relay states. Most table setups follow one pattern: related tables are gathered first,
' m_objTablesConfigurator.TableName is set to the table's name, and then InitializeTable runs with
' the configurator and any related tables. UpdateVision clears the vision items, fills status
' values, relay states and the alarm flag, and then writes the data file. Relay states are looked
' up through _RelaysLayout and read from m_objMainScreen.
Imports Ralsator
Imports Ralsator.modConsts
Imports Ralsator.CommonFunctions
Imports Ralsator.modRegisters
Imports Ralsator.svDefaultPlatinumPig
Imports Ralsator.svDefaultPlatinumPiglet
Imports System.IO.Ports
Imports FarmNet.cControllerbase
Imports DalnoMex
Imports SolnoLio
Imports SmartFarm
Imports System.Xml.Serialization

Partial Public Class cControl2_23
    Inherits BasePlatinumController

#Region "Commands"
    Public Overrides Sub LoadRelayTest(ByVal load_tab As Boolean, ByVal show_relay_extension As Boolean)
        ' read_relay_extension is stored even when the method leaves early below, so it reflects
        ' the last request either way.
        read_relay_extension = show_relay_extension
        If show_relay_extension And Not _RelayExtensionExist Then
            ' When the extension is requested but _RelayExtensionExist is false, only a message is
            ' shown. No tables, form or timer are touched.
            MessageBox.Show(m_objLanguageControl("PP_Extension_Msg0") & vbNewLine &
                            m_objLanguageControl("PP_Extension_Msg1"), My.Application.Info.ProductName,
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If

        ' The related list is cleared and refilled with exactly these four layout tables, in this
        ' order, before InitiateRelatedTable and the relay test's InitializeTable consume it.
        ClearTableRelatedObjectsList()
        g_objRelaysTest = New Ralsator.RelaysTest
        _TableRelatedObjectList.Add(New SwitchCards)
        _TableRelatedObjectList.Add(New MainScreen)
        _TableRelatedObjectList.Add(New RelayLayout)
        _TableRelatedObjectList.Add(New Sys_RelayLayout)
        InitiateRelatedTable()
        g_objRelaysTest.InitializeTable(m_objTablesConfigurator, _TableRelatedObjectList)
        ' CloseRelayTestForm runs before m_frmRelaysTestLayout is replaced with a new frmRelays
        ' instance.
        CloseRelayTestForm()
        m_frmRelaysTestLayout = New frmRelays
        If show_relay_extension Then

            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form1")
        Else
            m_frmRelaysTestLayout.Text = Language("COMMON_Relays_Form0")
        End If
        m_frmRelaysTestLayout.load_tabs = load_tab

        ' The communication info form is shown for a read, the status is set to WaitForReply, and
        ' only then is relaysTableTimer started.
        g_frmMainForm.ShowCommunicationInfoForm(DataDirection.Read)
        _RelayTestStatus = RelayTestStaus.WaitForReply
        ApplicationTimersClassObj.relaysTableTimer.Start()
    End Sub
    ''' <summary>
    ''' Maps the requested key to a history index table and replaces the caller's _TableObj through
    ''' ByRef. Any key other than the three listed falls to DayHistoryTablesIndex; for example,
    ''' "Temperature" yields DayHistoryTablesIndex. The key is also kept in
    ''' m_strHistoryTableRequestedKey.
    ''' </summary>
    Public Overrides Sub SetReferenceToHistoryDBPropertyCommand(ByRef _TableObj As cTable, ByRef RequestedTableKey As String)
        m_strHistoryTableRequestedKey = RequestedTableKey
        Select Case m_strHistoryTableRequestedKey
            Case "Alarms"
                _TableObj = New HistoryAlarmIndex
                m_objTablesConfigurator.TableName = "HistoryAlarmIndex"
            Case "Table Of Events"
                _TableObj = New HistoryEventsIndex
                m_objTablesConfigurator.TableName = "HistoryEventsIndex"
            Case "History View"
                _TableObj = New HistoryViewIndex
                m_objTablesConfigurator.TableName = "HistoryViewIndex"
            Case Else
                _TableObj = New DayHistoryTablesIndex
                m_objTablesConfigurator.TableName = "DayHistoryTablesIndex"
        End Select
        ' TableName is set in every branch before this call, so initialization always sees the
        ' name that matches the chosen table.
        _TableObj.InitializeTable(m_objTablesConfigurator, Nothing)
    End Sub

    ''' <summary>
    ''' Appends one history table object to the caller's list for each table name that
    ''' IsTableSelectForCollect accepts. The list order follows the order of the checks below. Each
    ''' appended table then gets its related tables and is initialized.
    ''' </summary>
    Protected Overrides Sub Collect_CreateTablesObjects(ByRef ListCollectTables As List(Of Object), ByVal clearRelayted As Boolean)
        Dim tableName As String
        Dim rowsCount As Integer
        Dim i As Integer
        Try
            ClearTableRelatedObjectsList()
            m_objListCollectTables.Clear()
            If IsTableSelectForCollect("Temperature") Then AddCollectTableToCollectList(ListCollectTables, "Temperature", New NewHistoryTemperature)
            If IsTableSelectForCollect("Humidity") Then AddCollectTableToCollectList(ListCollectTables, "Humidity", New NewHistoryHumidity)
            If IsTableSelectForCollect("Water") Then AddCollectTableToCollectList(ListCollectTables, "Water", New NewHistoryWater)
            If IsTableSelectForCollect("Feed") Then AddCollectTableToCollectList(ListCollectTables, "Feed", New NewHistoryFeed)
            If IsTableSelectForCollect("Mortality") Then AddCollectTableToCollectList(ListCollectTables, "Mortality", New NewHistoryMortality)
            If IsTableSelectForCollect("Heaters") Then AddCollectTableToCollectList(ListCollectTables, "Heaters", New NewHistoryHeaters)
            If IsTableSelectForCollect("Radiant Heaters") Then AddCollectTableToCollectList(ListCollectTables, "Radiant Heaters", New NewHistoryRadiant)
            If IsTableSelectForCollect("Scale History") Then AddCollectTableToCollectList(ListCollectTables, "Scale History", New NewScaleHistory)
            If IsTableSelectForCollect("Alarms") Then AddCollectTableToCollectList(ListCollectTables, "Alarms", New NewHistoryAlarm)
            If IsTableSelectForCollect("Table Of Events") Then AddCollectTableToCollectList(ListCollectTables, "Table Of Events", New NewHistoryEvent)
            If IsTableSelectForCollect("History View") Then AddCollectTableToCollectList(ListCollectTables, "History View", New NewHistoryView)
            ' With no tables selected, rowsCount is -1 and the loop body never runs.
            rowsCount = ListCollectTables.Count - 1
            For i = 0 To rowsCount
                tableName = ListCollectTables(i).TableName
                ' A fresh related list and a cleared flag for each table keep related objects from
                ' one collect table out of the next.
                _TableRelatedObjectList = New List(Of Object)
                m_boolRelaytedTableAdded = False
                Select Case tableName
                    Case "History View"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "HistoryViewItemsDefinition", New HistoryViewItemsDefinition)
                    Case "Water", "Feed"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "Time", New Time)
                    ' Each call overwrites m_boolRelaytedTableAdded, so after this case the flag
                    ' holds only the result of the CommonScaleData call. The female and male
                    ' tables are added only in FemaleMale scale mode.
                    Case "Scale History"
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "Scale2Male1Data", New Scale2Male1Data)
                        If m_objTablesConfigurator.ScaleMode = ScaleMode.FemaleMale Then
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "Female2ScaleData", New Female2ScaleData)
                            m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "Male2ScaleData", New Male2ScaleData)
                        End If
                        m_boolRelaytedTableAdded = AddRelaytedTableToCollectTable(ListCollectTables(i).TableName, "CommonScaleData", New CommonScaleData)
                End Select



                ' InitiateRelatedTableForCollect runs only when the last related table add
                ' reported success.
                If m_boolRelaytedTableAdded Then InitiateRelatedTableForCollect()
                m_objTablesConfigurator.TableName = tableName
                ' Related tables are passed only when m_listRelaytedTablesForCollectedTable has an
                ' entry under this table's name; otherwise InitializeTable receives Nothing.
                If m_listRelaytedTablesForCollectedTable.Keys.Contains(ListCollectTables(i).TableName) Then
                    ListCollectTables(i).InitializeTable(m_objTablesConfigurator, m_listRelaytedTablesForCollectedTable(ListCollectTables(i).TableName))
                Else
                    ListCollectTables(i).InitializeTable(m_objTablesConfigurator, Nothing)
                End If
            Next
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message is the full ex.ToString
            ' text. The original exception type is lost, but its stack text is kept in the
            ' message.
            Throw New Exception(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Passes a new empty list, so the result holds only the tables selected for collection, each
    ''' already initialized.
    ''' </summary>
    Public Overrides Function GetCollectHistoryTablesList() As System.Collections.Generic.List(Of Object)
        Dim TablesList As New List(Of Object)
        Collect_CreateTablesObjects(TablesList, False)
        Return TablesList
    End Function
    ''' <summary>
    ''' Always returns an empty list.
    ''' </summary>
    Public Overrides Function GetCollectNoneHistoryTablesList() As System.Collections.Generic.List(Of Object)
        Dim TablesList As New List(Of Object)
        Return TablesList
    End Function
    ''' <summary>
    ''' Reads the GrowthDay table for this controller with a second argument of 0. On success it
    ''' copies the data in the read direction and stores the value in m_intGrowthDay before
    ''' returning True. On failure m_intGrowthDay is left unchanged and False is returned.
    ''' </summary>
    Protected Function GetGrowthDayForAutoCollect() As Boolean
        Dim objTable = New GrowthDay
        objTable.InitializeTable(m_objTablesConfigurator, Nothing)
        If objTable.ReadData(m_intControllerNumber, 0) Then
            objTable.CopyData(DataDirection.Read)
            m_intGrowthDay = objTable.GrowthDay
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True for any in_table value.
    ''' </summary>
    Protected Function check_internet_connection_stil_alive(Optional ByVal in_table As String = "") As Boolean
        Return True
    End Function

#End Region 'Command

#Region "Function"
    ''' <summary>
    ''' TemperatureUnit enters the formula linearly. With 0 the value passes through unchanged, for
    ''' example 25 gives "25.0". With 1 it becomes 1.8*temp+32, for example 25 gives 77 and "77.0".
    ''' The result is always formatted with one decimal place.
    ''' </summary>
    Public Function TempToView(ByVal temp As Single) As String
        TempToView = String.Format("{0:0.0}", (1 + (0.8 * m_objTablesConfigurator.TemperatureUnit)) * temp _
                                                  + (32 * m_objTablesConfigurator.TemperatureUnit))
    End Function
#End Region 'Function

#Region "vision"
    Public Overrides Sub UpdateVision()
        ' The items are reset first, so values from the previous pass are not carried into this
        ' data file.
        g_objVision.Init_Items_Values()
        UpdateVisionStatusParameters()
        UpdateVisionRelaysParameters()
        ' The alarm item is raised only for a NewAlarm status. Otherwise it keeps whatever value
        ' the reset gave it.
        If m_objControllerAlarms.Global_Alarm_Status = Alarm_Status.NewAlarm Then
            g_objVision(VISION_ITEMS.alarm) = 1
        End If

        ' The data file is written last, after status, relay and alarm values are all in place.
        g_objVision.UpdateDataFile()
    End Sub
    Protected Sub UpdateVisionStatusParameters()

        'Battery 
        UpdateVisionParameterValue(VISION_ITEMS.battery_1, MainScreenParametersKeys.Battery1, "0.0")
        ' Each call copies a main screen parameter into a vision item, with the third argument as
        ' its text value. That argument is "0" for the requested opening percent and "0.0" for
        ' every other item.
        UpdateVisionParameterValue(VISION_ITEMS.battery_2, MainScreenParametersKeys.Battery2, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.battery_3, MainScreenParametersKeys.Battery3, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.battery_4, MainScreenParametersKeys.Battery4, "0.0")

        'outside
        UpdateVisionParameterValue(VISION_ITEMS.outside_avg, MainScreenParametersKeys.OutSideTemp, "0.0")
        ' outside_avg and out_side_temp_sensor_1 both come from OutSideTemp, so the two items
        ' always carry the same reading.
        UpdateVisionParameterValue(VISION_ITEMS.out_side_temp_sensor_1, MainScreenParametersKeys.OutSideTemp, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.outside_humidity, MainScreenParametersKeys.OutsideHumidity, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.out_side_humidity_sensor_1, MainScreenParametersKeys.OutsideHumiditySensor1, "0.0")

        UpdateVisionParameterValue(VISION_ITEMS.ventilation_timer_off, MainScreenParametersKeys.VentilationTimeOff, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.ventilation_timer_on, MainScreenParametersKeys.VentilationTimeOn, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.ventilation_differential_temperature, MainScreenParametersKeys.VentilationDifferenectialTemp, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.fan_1_run_time, MainScreenParametersKeys.FanM1RunTime, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.fan_1_speed, MainScreenParametersKeys.FanM1Speed, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.set_point_temp, MainScreenParametersKeys.TempSetPoint, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.average_temp, MainScreenParametersKeys.AverageTemp, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.humidity, MainScreenParametersKeys.Humidity, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.humidity_set_point, MainScreenParametersKeys.HumiditySetPoint, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.ventilation_requested_opening_percent, MainScreenParametersKeys.VentilationOpeningPercent, "0")
        UpdateVisionParameterValue(VISION_ITEMS.ventilation_active_opening_percent, MainScreenParametersKeys.VentilationSetPoint, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.CO2_value, MainScreenParametersKeys.CO2, "0.0")
        UpdateVisionParameterValue(VISION_ITEMS.CO2_set_point, MainScreenParametersKeys.CO2SetPoint, "0.0")

    End Sub
    Protected Overridable Sub UpdateVisionRelaysParameters()

        ' These three summary flags are cleared here because UpdateVisionRelaysStatus only ever
        ' sets them to 1, when a relay in their range is found in the layout.
        g_objVision(VISION_ITEMS.breeder_max_heat_15sec) = 0
        g_objVision(VISION_ITEMS.breeder_max_heat) = 0
        g_objVision(VISION_ITEMS.Dehumidifier_run) = 0

        Dim HeatersEndRelays As Relays = Relays.HEAT8
        ' With two analog input cards the heater range runs to HEAT16 instead of HEAT8.
        If m_objTablesConfigurator.NofAnalogInputCards = 2 Then
            HeatersEndRelays = Relays.HEAT16
        End If
        UpdateVisionRelaysStatus(VISION_ITEMS.heaters, Relays.HEAT1, HeatersEndRelays)
        UpdateVisionRelaysStatus(VISION_ITEMS.breeder_max_heat_15sec, Relays.Fan_1_inlet_1, Relays.CO2)
        UpdateVisionRelaysStatus(VISION_ITEMS.fan_1, Relays.Venti_1_off_change_over, Relays.Primer_terminal_2)
        UpdateVisionRelaysStatus(VISION_ITEMS.cooling_1, Relays.Cooling_1, Relays.Cooling_10)
        UpdateVisionRelaysStatus(VISION_ITEMS.Dehumidifier_run, Relays.Solenoid_3, Relays.Neutralization_terminal_2)

        ' Two ranges share one start item here, and the same happens for lights_relay_1 below. The
        ' second call writes from the same base slot, so overlapping slots end up with the second
        ' range's states.
        UpdateVisionRelaysStatus(VISION_ITEMS.window_control, Relays.Board_3_input_1, Relays.Board_3_input_8)
        UpdateVisionRelaysStatus(VISION_ITEMS.window_control, Relays.Board_7_output_5, Relays.Board_7_output_8)
        UpdateVisionRelaysStatus(VISION_ITEMS.lights_relay_1, Relays.Lamp_1_relay_1, Relays.Lamp_1_relay_2)
        UpdateVisionRelaysStatus(VISION_ITEMS.lights_relay_1, Relays.Lamp_2_relay_1, Relays.Lamp_2_relay_2)
        update_vision_lights()
    End Sub
    ''' <summary>
    ''' Relay at offset n from from_relay is written to vision slot vision_item_start_index+n,
    ''' whether or not earlier relays exist. A relay missing from _RelaysLayout (index -1) leaves
    ''' its slot untouched but still uses up its offset. For example, with HEAT1 to HEAT8 and HEAT3
    ''' absent, slot heaters+2 keeps its prior value and HEAT4 still goes to heaters+3.
    ''' </summary>
    Protected Sub UpdateVisionRelaysStatus(ByVal vision_item_start_index As VISION_ITEMS,
                                           ByVal from_relay As Relays,
                                           ByVal to_relays As Relays, Optional ByVal add_index As Boolean = True)
        Dim relay_index As Integer
        Dim vision_index As Integer = vision_item_start_index
        Try
            ' The loop steps through every integer value between the two enum members.
            For relay As Relays = from_relay To to_relays
                relay_index = DalnoMex.Utilities.RelayIndex(_RelaysLayout, relay)
                If relay_index > -1 Then
                    If vision_item_start_index = VISION_ITEMS.breeder_max_heat_15sec Then
                        g_objVision(VISION_ITEMS.breeder_max_heat_15sec) = 1
                        g_objVision(VISION_ITEMS.breeder_max_heat) = 1
                    End If
                    If vision_item_start_index = VISION_ITEMS.Dehumidifier_run Then
                        g_objVision(VISION_ITEMS.Dehumidifier_run) = 1
                    End If
                    ' The slot is set to 0 first and raised to 1 only when the main screen reports
                    ' the relay as on.
                    g_objVision(vision_index) = 0

                    If m_objMainScreen.is_relay_status_on(relay_index) Then g_objVision(vision_index) = 1
                End If
                vision_index += 1
            Next
        Catch ex As Exception
            ' On an exception the remaining relays of the range are skipped. The error is logged
            ' under the "update_vision_heaters" tag, whichever range was being processed.
            DalnoMex.Utilities.WriteErrorToFile("2.23 Controller", "update_vision_heaters", m_intControllerNumber, 0, ex.ToString, 0, False, "", False)
        End Try

    End Sub
    ''' <summary>
    ''' Fills three consecutive light status slots starting at light_1_status, one for each Lamp_3
    ''' relay listed. Each slot starts as "off". An on relay takes LightStatus(index), and that is
    ''' replaced by 1 when the paired analog output is not in m_arrayObjAnalogOutput.
    ''' </summary>
    Protected Overridable Sub update_vision_lights()
        Dim relay_index As Integer
        Try
            Dim lights_relay_status(2) As Relays
            lights_relay_status(0) = Relays.Lamp_3_relay_1
            lights_relay_status(1) = Relays.Lamp_3_relay_2
            lights_relay_status(2) = Relays.Lamp_3_relay_4
            ' This array is paired by position with lights_relay_status, so both arrays must keep
            ' the same length and order.
            Dim analog_output As Analog_Outputs() = {Analog_Outputs.Lamp_1_stepper_motor,
                                                     Analog_Outputs.Lamp_1_relay_2,
                                                     Analog_Outputs.Lamp_2_relay_3}

            Dim relay_vision_index = VISION_ITEMS.light_1_status
            For index As Integer = 0 To lights_relay_status.Length - 1
                g_objVision(relay_vision_index + index) = "off"
                relay_index = DalnoMex.Utilities.RelayIndex(_RelaysLayout, lights_relay_status(index))
                If relay_index > -1 Then
                    If m_objMainScreen.is_relay_status_on(relay_index) Then
                        g_objVision(relay_vision_index + index) = m_objMainScreen.LightStatus(index)
                        ' The analog output check is made only for relays that are present and on,
                        ' so "off" is never replaced by 1.
                        If Not m_arrayObjAnalogOutput.Contains(analog_output(index)) Then
                            g_objVision(relay_vision_index + index) = 1
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Always returns a one-element list holding "PP".
    ''' </summary>
    Public Overrides Function SaveAndLoadWhereClauseQuery() As System.Collections.Generic.List(Of String)
        Return New List(Of String)({"PP"})
    End Function

    ''' <summary>
    ''' The returned name matches the Ralsator namespace that the table classes here are imported
    ''' from.
    ''' </summary>
    Public Overrides Function TablesAssemblyName() As String
        Return "Ralsator"
    End Function
    ''' <summary>
    ''' Settings tables are added in this fixed order, so they appear in that order in the settings
    ''' list. ZeroPressure and Password are always added. The temperature calibration table is
    ''' chosen by m_boolControllerVersion301AndUp: TempCalibrationVersion3 when it is true,
    ''' TempCalibrationVersion6 when it is false.
    ''' </summary>
    Protected Overridable Sub CreateCalibrationTypeTable()
        AddTableToControllerSettingTablesList(New ZeroPressure)
        If m_boolControllerVersion301AndUp Then
            AddTableToControllerSettingTablesList(New TempCalibrationVersion3)
        Else
            AddTableToControllerSettingTablesList(New TempCalibrationVersion6)
        End If
        ' The related tables are registered only when adding the settings table returns True. The
        ' same rule holds for ScaleCalibration and its ScaleLayout below.
        If AddTableToControllerSettingTablesList(New HumidityFactor) Then
            AddRelatedTableForSavedTable("HumidityCalibration", {New AnalogSensors, New HumidityReading})
        End If
        If AddTableToControllerSettingTablesList(New ScaleCalibration) Then
            AddRelatedTableForSavedTable("ScaleCalibration", {New ScaleLayout})
        End If
        AddTableToControllerSettingTablesList(New Password)
    End Sub

End Class
