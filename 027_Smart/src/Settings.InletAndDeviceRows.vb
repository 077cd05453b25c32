' Builds the air-inlet and device sections of the settings grid. Each section first checks that
' its device is present, then adds an upper-case header row and one row per setting: the label
' goes in column 0, the current value in column 1, a key naming the settings field in column 2 and
' the value returned by increase in column 3. All methods share the running counters
' m_intRowIndex, m_intHeaderRowIndex and m_intDecimalRowIndex, so rows land in call order.
' header_rows_list and Decimal_rows record which grid rows are headers and which hold decimal
' values.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class Settings
    Inherits cSmartTable

#Region "Air Inlet"

    ''' <summary>
    ''' The inlet section is gated by the analog-output function list, not by m_objDeviceManager
    ''' like the device sections below. Without INLET no row is added and no counter moves.
    ''' </summary>
    Private Sub AddInletSettingRows(ByRef dg_table As datagridTable)
        'does device EXIST?
        If Not m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.INLET) Then Exit Sub

        dg_table.AddRow()
        ' The header's row index is recorded while m_intRowIndex still points at the new row. The
        ' next line writes the title there and only then advances the counter.
        header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
        dg_table(increase(m_intRowIndex), 0, -1) = Language("SM_Air").ToString.ToUpper & " " & Language("SM_Inlet").ToString.ToUpper

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Fan") & " " & "1" & Language("SM_Minimum") & " " & Language("SM_Open") & " %"
        ' Open percentages and the fan 2 position are shown raw and are not added to Decimal_rows,
        ' unlike the volt rows below.
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.InletSetting.Min_Open

        dg_table(m_intRowIndex, 2, -1) = "InletSetting.Min_Open"
        ' increase moves m_intRowIndex on, so the next AddRow/write pair targets the following
        ' row. Column 3 holds whatever increase returns.
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Fan") & " " & "1" & Language("SM_Maximum") & " " & Language("SM_Open") & " %"
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.InletSetting.Max_Open

        dg_table(m_intRowIndex, 2, -1) = "InletSetting.Max_Open"
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Position") & " " & Language("SM_On") & " " & Language("SM_Fan") & " " & "2"
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.InletSetting.Fan2_Pos

        dg_table(m_intRowIndex, 2, -1) = "InletSetting.Fan2_Pos"
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Minimum") & " " & Language("SM_Volt")
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.InletSetting.Volt_Min
        dg_table(m_intRowIndex, 2, -1) = "InletSetting.Volt_Min"
        ' The row is registered in Decimal_rows before column 3 advances the row counter, so the
        ' stored index is this volt row's own index.
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Maximum") & " " & Language("SM_Volt")
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.InletSetting.Volt_Max
        dg_table(m_intRowIndex, 2, -1) = "InletSetting.Volt_Max"
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

    End Sub

#End Region

#Region "Device Settings"


    ''' <summary>
    ''' Sections are appended in exactly this call order. Each Add method skips itself when its
    ''' device is absent, so missing devices leave no gap in the row numbering.
    ''' </summary>
    Private Sub AddDevicesSetting(ByRef dg_table As datagridTable)
        AddFloorHeatSetting(dg_table)
        AddRoomHeatSetting(dg_table)

        AddMVFansSetting(dg_table, MV_FAN.Fan1)
        AddMVFansSetting(dg_table, MV_FAN.Fan2)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan3)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan4)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan5)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan6)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan7)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan8)
        AddOnOffFansSetting(dg_table, ON_OFF_FAN.Fan9)
        AddCoolingSetting(dg_table)


        ' Table versions 1 and 2 use the original curtain rows. Any other version, including ones
        ' added later, falls to the Ver3 layout.
        Select Case Table_Version
            Case 1, 2
                AddCurtainsSetting(dg_table, Curtains.Curtain1)
                AddCurtainsSetting(dg_table, Curtains.Curtain2)

            Case Else
                AddCurtainsSettingVer3(dg_table, Curtains.Curtain1)
                AddCurtainsSettingVer3(dg_table, Curtains.Curtain2)

        End Select

        ' Timers are indexed from 0 here but labelled from 1, so 0, 1, 2 show as TIMER 1, 2, 3.
        AddTimersSetting(dg_table, 0)
        AddTimersSetting(dg_table, 1)
        AddTimersSetting(dg_table, 2)
        AddLightSetting(dg_table)

    End Sub

    ''' <summary>
    ''' Non-indexed device groups are looked up with -1 as the index.
    ''' </summary>
    Private Sub AddFloorHeatSetting(ByRef dg_table As datagridTable)
        'does device EXIST?
        If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.FLOOR_HEAT, -1) Then Exit Sub

        dg_table.AddRow()
        header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
        dg_table(increase(m_intRowIndex), 0, -1) = Language("SM_FloorHeat").ToString.ToUpper

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strTempOn
        ' Temperatures pass through DiffToView before display and are flagged as decimal rows.
        dg_table(m_intRowIndex, 1, -1) = DiffToView(m_structSettings.FloorHeatSetting.Temp_On)
        dg_table(m_intRowIndex, 2, -1) = "FloorHeatSetting.Temp_On"
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strTempOff
        dg_table(m_intRowIndex, 1, -1) = DiffToView(m_structSettings.FloorHeatSetting.Temp_Off)
        dg_table(m_intRowIndex, 2, -1) = "FloorHeatSetting.Temp_Off"
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Sensor")
        ' The stored Sensor value is used as a position in m_listStrSensor3Combo, so the cell
        ' shows that entry's text rather than the number.
        dg_table(m_intRowIndex, 1, -1) = m_listStrSensor3Combo.Item(m_structSettings.FloorHeatSetting.Sensor)
        dg_table(m_intRowIndex, 2, -1) = "Floor_Heat.Sensor"
        ' Column 3 gets the plain row index here because the counter is advanced inside the
        ' define_grid_cell_combo call instead.
        dg_table(m_intRowIndex, 3, -1) = m_intRowIndex
        ' Marks this row as a combo cell whose choices run from 0 to Count - 1 of the sensor list,
        ' tracked in combo_rows.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrSensor3Combo.Count - 1, "Temperature3Sensor", combo_rows, Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Room-heat keys use the "Room_Heat." prefix while its values come from RoomHeatSetting;
    ''' column 2 keeps the prefix as written.
    ''' </summary>
    Private Sub AddRoomHeatSetting(ByRef dg_table As datagridTable)
        'does device EXIST?
        If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.ROOM_HEAT, -1) Then Exit Sub

        dg_table.AddRow()
        header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
        dg_table(increase(m_intRowIndex), 0, -1) = Language("SM_RoomHeat").ToString.ToUpper

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strTempOn
        dg_table(m_intRowIndex, 1, -1) = DiffToView(m_structSettings.RoomHeatSetting.Temp_On)
        dg_table(m_intRowIndex, 2, -1) = "Room_Heat.Temp_On"
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strTempOff
        dg_table(m_intRowIndex, 1, -1) = DiffToView(m_structSettings.RoomHeatSetting.Temp_Off)
        dg_table(m_intRowIndex, 2, -1) = "Room_Heat.Temp_Off"
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)
    End Sub

    ''' <summary>
    ''' FanNumber indexes both the existence check and MvFanSetting directly, while labels and keys
    ''' show FanNumber + 1.
    ''' </summary>
    Private Sub AddMVFansSetting(ByRef dg_table As datagridTable, FanNumber As MV_FAN)
        'does device EXIST?
        If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.MV_FAN, FanNumber) Then Exit Sub

        dg_table.AddRow()
        header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
        ' In VB, + binds tighter than &, so FanNumber + 1 is computed before concatenation. A fan
        ' value of 0 gives "FAN 1".
        dg_table(increase(m_intRowIndex), 0, -1) = Language("SM_Fan").ToString.ToUpper & " " & FanNumber + 1

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strTempOn & m_strDegree
        dg_table(m_intRowIndex, 1, -1) = DiffToView(m_structSettings.MvFanSetting(FanNumber).TemperatureOn)
        ' The "#n" suffix carries the one-based fan number into the key, e.g. FanNumber 1 gives
        ' "MvFanSetting.TemperatureOn#2".
        dg_table(m_intRowIndex, 2, -1) = "MvFanSetting.TemperatureOn#" & FanNumber + 1
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strTempOff & m_strDegree
        dg_table(m_intRowIndex, 1, -1) = DiffToView(m_structSettings.MvFanSetting(FanNumber).TemperatureOff)
        dg_table(m_intRowIndex, 2, -1) = "MvFanSetting.TemperatureOff#" & FanNumber + 1
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_MV") & " " & Language("SM_Off") & m_strDegree
        ' MV_Off is shown without DiffToView but is still flagged as a decimal row.
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.MvFanSetting(FanNumber).MV_Off
        dg_table(m_intRowIndex, 2, -1) = "MvFanSetting.MV_Off#" & FanNumber + 1
        Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_MV") & " " & Language("SM_Day")
        ' FromDay is neither converted nor flagged decimal, so it appears as a plain number.
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.MvFanSetting(FanNumber).FromDay
        dg_table(m_intRowIndex, 2, -1) = "MvFanSetting.FromDay#" & FanNumber + 1
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

    End Sub

    Private Sub AddTimersSetting(ByRef dg_table As datagridTable, TimerNumber As Integer)
        'does device EXIST?
        If Not m_objDeviceManager.DeviceGroupExist(DevicesGroups.TIMER, TimerNumber) Then Exit Sub

        dg_table.AddRow()
        header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
        dg_table(increase(m_intRowIndex), 0, -1) = Language("SM_Timer").ToString.ToUpper & " " & TimerNumber + 1

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strFromTime
        ' From and To times are stored as numbers and shown as time text through FromNumToTime. On
        ' and Off durations below are shown as stored.
        dg_table(m_intRowIndex, 1, -1) = FromNumToTime(m_structSettings.TimerSetting(TimerNumber).FromTime)
        dg_table(m_intRowIndex, 2, -1) = "TimerSetting.FromTime#" & TimerNumber + 1
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = m_strToTime
        dg_table(m_intRowIndex, 1, -1) = FromNumToTime(m_structSettings.TimerSetting(TimerNumber).ToTime)
        dg_table(m_intRowIndex, 2, -1) = "TimerSetting.ToTime#" & TimerNumber + 1
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Timer") & " " & Language("SM_On")
        ' TimeOn and TimeOff rows are not added to Decimal_rows.
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.TimerSetting(TimerNumber).TimeOn
        dg_table(m_intRowIndex, 2, -1) = "TimerSetting.TimeOn#" & TimerNumber + 1
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0, -1) = Language("SM_Timer") & " " & Language("SM_Off")
        dg_table(m_intRowIndex, 1, -1) = m_structSettings.TimerSetting(TimerNumber).TimeOff
        dg_table(m_intRowIndex, 2, -1) = "TimerSetting.TimeOff#" & TimerNumber + 1
        dg_table(m_intRowIndex, 3, -1) = increase(m_intRowIndex)

    End Sub

#End Region

End Class
