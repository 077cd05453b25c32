' Builds the system parameter grid. It adds one row per setting and groups the rows under
' upper-cased section headers. A setting row holds a localized label in column 0, a display value
' in column 1, a key string in column 2 and its own row index in column 3. Values come from the
' m_objSys_* objects and are shown raw, through DiffToView or TempToView, through FromNumToTime,
' as a formatted string, or as localized option text. While rows are added, the method records
' header rows, decimal rows, combo cells and the first silo row, and it stores the total row count
' at the end.
Imports DalnoMex
Partial Public Class SystemParameters
    Inherits Controller_403_Tables.SystemParameters

    ''' <summary>
    ''' Writing starts at row 0 and follows one pattern in every block: dg_table.AddRow, then write
    ''' the cells at row_index, then advance row_index. The rows are therefore addressed as though
    ''' dg_table starts empty. Inserting or removing a block moves the index of every later row,
    ''' which changes what lands in header_rows_list, Decimal_rows, combo_rows and
    ''' StartRowToLockCell.
    ''' </summary>
    Public Overrides Sub UpdateDataGridPrecision(ByRef dg_table As DalnoMex.datagridTable)
        ' Row being filled. Each block adds one row and increments this, so the first header is
        ' row 0, Offset is row 1, Reminder is row 2, and so on.
        Dim row_index As Integer = 0
        ' Position in header_rows_list where the next header index goes. It grows by one per
        ' header, so it also counts the headers written by this call.
        Dim header_array_index As Integer = 0
        ' Position in Decimal_rows where the next decimal row goes. It has no initializer, and a
        ' Visual Basic local Integer starts at 0, so the first decimal row (Offset, row 1) goes in
        ' at position 0.
        Dim cellRows As Integer
        ' Scratch Short for the attic and flush times and the light signal and sensor. The
        ' assignments narrow to Short, so a source value outside -32768 to 32767 would throw
        ' OverflowException there.
        Dim ind As Short
        ' Loop counter over the silos in the feed section.
        Dim x As Integer

        ' table refers to the same table object as dg_table. Writing through table fills the rows that
        ' dg_table.AddRow creates.
        Dim table As datagridTable = dg_table

        dg_table.AddRow()
        ' Header indices go in at increasing positions starting from 0, so this call's headers
        ' stay in table order: 0 here, 9 for the radiant header, 13 for humidity, 16 for CO2, and
        ' so on.
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        ' A header row gets only a label, shown in upper case. Columns 2 and 3 stay unset, and the
        ' row is not put in Decimal_rows.
        table(row_index, 0) = (Language("Sys_Param_Temp_Curve_Header")).ToString.ToUpper
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Offset")
        ' Difference values are shown through DiffToView. The row is also listed in Decimal_rows,
        ' which here receives row 1 at position 0.
        table(row_index, 1) = Me.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
        table(row_index, 2) = "Sys_TempCurve_Struct.Offset"
        ' Over the temperature curve section, Decimal_rows collects rows 1, 2, 3, 4, 6 and 8,
        ' which leaves cellRows at 6.
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Reminder")
        table(row_index, 1) = Me.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
        table(row_index, 2) = "Sys_TempCurve_Struct.Reminder"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
        table(row_index, 1) = Me.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst)
        table(row_index, 2) = "Sys_TempCurve_Struct.Target_Hyst"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
        table(row_index, 1) = Me.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst)
        table(row_index, 2) = "Sys_TempCurve_Struct.Heater_Hyst"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
        ' Temp_Comp_Percent is written as stored, without DiffToView. It is not added to
        ' Decimal_rows, so cellRows stays unchanged for row 5.
        table(row_index, 1) = m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent
        table(row_index, 2) = "Sys_TempCurve_Struct.Temp_Comp_Percent"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
        table(row_index, 1) = Me.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond)
        table(row_index, 2) = "Sys_TempCurve_Struct.Fast_Cool_respond"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1


        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Min_Heater")
        ' Option rows build the Language key by appending the stored number to the option prefix.
        ' For example, a Min_Heater of 1 gives the key PP_Min_Vent_Combo1, so the grid shows that
        ' text rather than the number.
        table(row_index, 1) = Language("PP_Min_Vent_Combo" & m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater)
        table(row_index, 2) = "Sys_TempCurve_Struct.Min_Heater"
        table(row_index, 3) = row_index
        ' Registers this row as a combo cell under the PP_Min_Vent_Combo key in combo_rows. This
        ' row passes 2 as the second argument, while the PP_Yes_No rows pass 1.
        Utilities.define_grid_cell_combo(row_index, 2, "PP_Min_Vent_Combo", combo_rows)
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_TempCurve_Struct.Non_Brood_diff")
        table(row_index, 1) = Me.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff)
        table(row_index, 2) = "Sys_TempCurve_Struct.Non_Brood_diff"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Radiant_Header")).ToString.ToUpper
        ' Unlike the first header, this one and the later headers also set column 1 to an empty
        ' string.
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
        table(row_index, 1) = Me.DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff)
        table(row_index, 2) = "Sys_RadiantHeaters_Struct.Rad_Diff"
        ' Radiant differences are also decimal rows. Rows 10 and 11 go in at positions 6 and 7,
        ' leaving cellRows at 8.
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1


        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
        table(row_index, 1) = Me.DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
        table(row_index, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
        ' Ignition_Rad_Time is written as stored, without conversion, and is not a decimal row.
        table(row_index, 1) = m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
        table(row_index, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
        table(row_index, 3) = row_index
        row_index += 1


        '========  Registration Settings Humidity ========
        dg_table.AddRow()
        ' The humidity header lands at row 13, after the three radiant setting rows.
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Humidity_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Humidity_struct.Humidity_Hyst")
        ' The humidity hysteresis is read through HumidityHyst on m_objSys_Humidity rather than
        ' through a struct field. It is written as stored and is not listed in Decimal_rows.
        table(row_index, 1) = m_objSys_Humidity.HumidityHyst
        table(row_index, 2) = "Sys_Humidity_struct.Humidity_Hyst"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Humidity_struct.Humidity_Below_heat")
        ' A stored value v is shown as Language("PP_Yes_No" & v). For example, 0 gives the key
        ' PP_Yes_No0 and 1 gives PP_Yes_No1.
        table(row_index, 1) = Language("PP_Yes_No" & m_objSys_Humidity.HumidityBelowheat)
        table(row_index, 2) = "Sys_Humidity_struct.Humidity_Below_heat"
        table(row_index, 3) = row_index
        ' Registers this row as a PP_Yes_No combo cell with 1 as the second argument. The CO2,
        ' tunnel, transition, curtain calibration, light sensor and alarm rows register the same
        ' way.
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Yes_No", combo_rows)
        row_index += 1

        '========  Registration Settings CO2 ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_CO2_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        ' The CO2 yes/no text comes from m_intCO2Treatment, while the column 2 key is
        ' Sys_CO2Level_Struct.CO2TreatmentBelowHeat.
        table(row_index, 1) = Language("PP_Yes_No" & m_objSys_CO2.m_intCO2Treatment)
        table(row_index, 2) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Yes_No", combo_rows)
        row_index += 1

        '========  Registration Settings Soft Min Max Level ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Soft_Level_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_MinMaxLevel_Struct.Soft_Diff")
        ' Soft_Diff follows the difference pattern: DiffToView for display and an entry in
        ' Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff)
        table(row_index, 2) = "Sys_MinMaxLevel_Struct.Soft_Diff"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_MinMaxLevel_Struct.Temp_Choice")
        ' Temp_Choice is used directly as an index into m_listStrInOutAtticText, so it must lie
        ' within that list's bounds. The combo uses the PP_Out_In key with 2 as the second
        ' argument.
        table(row_index, 1) = m_listStrInOutAtticText(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice)
        table(row_index, 2) = "Sys_MinMaxLevel_Struct.Temp_Choice"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 2, "PP_Out_In", combo_rows)
        row_index += 1


        '========  Registration Settings Static Pressure ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Pressuer_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
        ' Wind_Gust is shown as stored and is not a decimal row.
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
        table(row_index, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press")
        table(row_index, 1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
        table(row_index, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Yes_No", combo_rows)
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
        table(row_index, 1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
        table(row_index, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Yes_No", combo_rows)
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.SideVent")
        ' SideVent uses its own option prefix, PP_Min_Vent_Press_Combo, for both the shown text
        ' and the combo key.
        table(row_index, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSys_StaticPressure.m_structSysPressure.SideVent)
        table(row_index, 2) = "Sys_StaticPressure_Struct.SideVent"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Min_Vent_Press_Combo", combo_rows)
        row_index += 1

        dg_table.AddRow()
        ' The label key differs from the column 2 key Sys_StaticPressure_Struct.Pressure_Low_Temp,
        ' so column 2 holds the field key, which does not always match the label key.
        table(row_index, 0) = Language("Static_pressure_Set_Low_Incoming_Air")
        table(row_index, 1) = Me.DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp)
        table(row_index, 2) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Static_pressure_Set_High_Incoming_Air")
        ' The high incoming-air value follows the same pattern: a separate label key, DiffToView
        ' display and an entry in Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp)
        table(row_index, 2) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
        ' This row and the five that follow write the static pressure values as stored, with no
        ' conversion and no Decimal_rows entry.
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
        table(row_index, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
        table(row_index, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.Min_Level_Low_Press")
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press
        table(row_index, 2) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.Tunnel_Low_Press")
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press
        table(row_index, 2) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
        table(row_index, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_StaticPressure_Struct.AtticAdvanceOpen")
        table(row_index, 1) = m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen
        table(row_index, 2) = "Sys_StaticPressure_Struct.AtticAdvanceOpen"
        table(row_index, 3) = row_index
        row_index += 1

        '========  Registration Vent Level  ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Vent_Level_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.Max_levels")
        ' The ventilation level values are written as stored, except the two tunnel-exit
        ' differences further down.
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels
        table(row_index, 2) = "Sys_VentLevels_Struct.Max_levels"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.First_Tunnel_Level")
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level
        table(row_index, 2) = "Sys_VentLevels_Struct.First_Tunnel_Level"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel
        table(row_index, 2) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
        ' Diff_To_Exit_Tunnel and T_Out_To_Exit_Tunnel both go through DiffToView and are listed
        ' in Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel)
        table(row_index, 2) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
        table(row_index, 1) = Me.DiffToView(m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel)
        table(row_index, 2) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.High_Level_Delay")
        ' The delay and cycle values in this section are written as stored.
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay
        table(row_index, 2) = "Sys_VentLevels_Struct.High_Level_Delay"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.Low_Level_Delay")
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay
        table(row_index, 2) = "Sys_VentLevels_Struct.Low_Level_Delay"
        table(row_index, 3) = row_index
        row_index += 1


        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.Cycle_Time_Sec")
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec
        table(row_index, 2) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
        table(row_index, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay
        table(row_index, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
        table(row_index, 3) = row_index
        row_index += 1

        '========  Registration Vent And Curtains ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Curtains_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
        ' The curtain step, fan stop and inlet 2 settings are written as stored. Only
        ' Power_Up_Calib becomes a yes/no combo.
        table(row_index, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
        table(row_index, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
        table(row_index, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
        table(row_index, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
        table(row_index, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
        ' Power_Up_Calib is shown through the PP_Yes_No key, built the same way as the other
        ' yes/no rows.
        table(row_index, 1) = Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib)

        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Yes_No", combo_rows)
        row_index += 1


        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Attic_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
        ' AtticMinTemp is shown through TempToView rather than DiffToView and is not added to
        ' Decimal_rows.
        table(row_index, 1) = Me.TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp)
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
        ' Attic_To_Level is written as stored.
        table(row_index, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
        table(row_index, 3) = row_index
        row_index += 1



        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
        ' The stored attic start time passes through ind to FromNumToTime, which returns the
        ' display text. The same ind is reused for Attic_To_Time and Cool_Flush_Time.
        ind = m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime
        table(row_index, 1) = Utilities.FromNumToTime(ind)
        ' The column 2 key is written with underscores (Attic_From_Time), while the field read is
        ' AtticFromTime.
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
        ind = m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime
        table(row_index, 1) = Utilities.FromNumToTime(ind)
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
        ' MaxTempForAttic also uses TempToView, but unlike AtticMinTemp it is added to
        ' Decimal_rows.
        table(row_index, 1) = Me.TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic)
        table(row_index, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        '========  Registration Settings Cool Pad ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Cool_Pad_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
        ' The cool pad temperature hysteresis uses DiffToView and is listed in Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst)
        table(row_index, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
        ' The humidity hysteresis skips DiffToView and is formatted to one decimal place. For
        ' example, 5 becomes 5.0 and 12.34 becomes 12.3. The row is still listed in Decimal_rows.
        table(row_index, 1) = String.Format("{0:0.0}", m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst)
        table(row_index, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
        ' The flush time goes through ind and FromNumToTime, like the attic times.
        ind = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time
        table(row_index, 1) = Utilities.FromNumToTime(ind)
        table(row_index, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
        ' Cool_Flush_Duration is written as stored.
        table(row_index, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration
        table(row_index, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
        ' Cool_PadDiff is a difference row: DiffToView display and an entry in Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff)
        table(row_index, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")
        table(row_index, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level
        table(row_index, 2) = "Sys_CoolPad_Struct.Cool_Min_Level"
        table(row_index, 3) = row_index
        row_index += 1

        '========  Registration Settings Foggers ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Foggers_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")
        ' The fogger temperature hysteresis uses DiffToView and is listed in Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst)
        table(row_index, 2) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
        ' The fogger humidity hysteresis is written as stored, without DiffToView or formatting,
        ' but it is still listed in Decimal_rows.
        table(row_index, 1) = m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst
        table(row_index, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Foggers_Struct.FoggMinLevel")
        ' The fogger minimum and maximum levels are written as stored.
        table(row_index, 1) = m_objSys_Foggers.m_structFoggers.FoggMinLevel
        table(row_index, 2) = "Sys_Foggers_Struct.FoggMinLevel"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel")
        table(row_index, 1) = m_objSys_Foggers.m_structFoggers.FoggMaxLevel
        table(row_index, 2) = "Sys_Foggers_Struct.FoggMaxLevel"
        table(row_index, 3) = row_index
        row_index += 1


        '========  Registration Settings Lights ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Lights_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.Sunrise")
        ' The sunrise, sunset and spike values are written as stored, with no conversion or combo.
        table(row_index, 1) = m_objSys_Light.m_structSysLight.Sunrise
        table(row_index, 2) = "Sys_Light_Struct.Sunrise"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.Sunset")
        table(row_index, 1) = m_objSys_Light.m_structSysLight.Sunset
        table(row_index, 2) = "Sys_Light_Struct.Sunset"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.SpikeDay")
        table(row_index, 1) = m_objSys_Light.m_structSysLight.SpikeDay
        table(row_index, 2) = "Sys_Light_Struct.SpikeDay"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.SpikeCycle")
        table(row_index, 1) = m_objSys_Light.m_structSysLight.SpikeCycle
        table(row_index, 2) = "Sys_Light_Struct.SpikeCycle"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.SpikeTime")
        table(row_index, 1) = m_objSys_Light.m_structSysLight.SpikeTime
        table(row_index, 2) = "Sys_Light_Struct.SpikeTime"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.SpikeAdd")
        table(row_index, 1) = m_objSys_Light.m_structSysLight.SpikeAdd
        table(row_index, 2) = "Sys_Light_Struct.SpikeAdd"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()

        table(row_index, 0) = Language("Sys_Light_Struct.Signal")
        ' For Signal, zero stays 0 and any nonzero value is raised by 145 before
        ' GetRelayLanguageString turns it into text. For example, 3 becomes 148. If ind Then
        ' treats any nonzero Short as True.
        ind = m_objSys_Light.m_structSysLight.Signal
        If ind Then ind = ind + 145

        table(row_index, 1) = Me.GetRelayLanguageString(ind)
        table(row_index, 2) = "Sys_Light_Struct.Signal"
        table(row_index, 3) = row_index
        ' The combo key here is the field key Sys_Light_Struct.Signal itself, with 4 as the second
        ' argument.
        Utilities.define_grid_cell_combo(row_index, 4, "Sys_Light_Struct.Signal", combo_rows)
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.SignalBefore")
        ' The signal before and during values are written as stored.
        table(row_index, 1) = m_objSys_Light.m_structSysLight.SignalBefore
        table(row_index, 2) = "Sys_Light_Struct.SignalBefore"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.SignalDuring")
        table(row_index, 1) = m_objSys_Light.m_structSysLight.SignalDuring
        table(row_index, 2) = "Sys_Light_Struct.SignalDuring"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Light_Struct.Sensor")
        ' Sensor passes through ind into the PP_Yes_No key, so 1 gives PP_Yes_No1.
        ind = m_objSys_Light.m_structSysLight.Sensor
        table(row_index, 1) = Language("PP_Yes_No" & ind)
        table(row_index, 2) = "Sys_Light_Struct.Sensor"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 1, "PP_Yes_No", combo_rows)
        row_index += 1

        '========  Registration Settings Water And Feed ========
        dg_table.AddRow()

        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_WaterAndFeed_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
        ' FeedCycle is used as an index into FeedCycleOptions to get the shown text. The combo
        ' uses key FeedCycle with 7 as the second argument.
        table(row_index, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle)
        table(row_index, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, 7, "FeedCycle", combo_rows)
        row_index += 1


        '========  Registration Settings Feed ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Feed_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        ' Records the index of the first silo row, which is the row right after the feed header.
        ' It is set before the loop, so it holds that index even when there are no silos.
        Me.StartRowToLockCell = row_index
        ' Adds one row per silo. With m_intNumberOfSilos at 0 the body does not run, and the
        ' Active_Silo row directly follows the feed header. With 3 silos, three rows are added,
        ' labelled 1 to 3.
        For x = 0 To Me.m_intNumberOfSilos - 1
            dg_table.AddRow()
            ' The # placeholder in the label becomes the 1-based silo number, so x = 0 gives 1.
            table(row_index, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (x + 1).ToString)
            ' The inventory is rounded to a whole number by the {0:0} format.
            ' m_snlArrayFeedInventory must hold at least m_intNumberOfSilos entries.
            table(row_index, 1) = String.Format("{0:0}", Me.m_snlArrayFeedInventory(x))
            ' The key gets the same 1-based suffix, for example
            ' Sys_FeedInv_Struct.Total_Feed_In_Bin1, so each silo row has its own key. Silo rows
            ' are neither combos nor decimal rows.
            table(row_index, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (x + 1).ToString
            table(row_index, 3) = row_index
            row_index += 1
        Next x

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
        ' ActiveFeedBin is used as an index into m_strListActiveFeeder for the shown text. The
        ' combo's second argument is the silo count rather than a fixed number.
        table(row_index, 1) = m_strListActiveFeeder(m_objActiveSilo.ActiveFeedBin)
        table(row_index, 2) = "Sys_FeedInv_Struct.Active_Silo"
        table(row_index, 3) = row_index
        Utilities.define_grid_cell_combo(row_index, Me.m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)
        row_index += 1


        '========  Registration Emergency Settings ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Emergency_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
        ' The emergency high and low differences use DiffToView and are listed in Decimal_rows.
        table(row_index, 1) = Me.DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
        table(row_index, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
        table(row_index, 1) = Me.DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
        table(row_index, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
        Me.Decimal_rows.Insert(cellRows, row_index)
        table(row_index, 3) = row_index
        cellRows += 1
        row_index += 1


        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
        ' The day 1 and day 50 on/off values and the fan delay are written as stored.
        table(row_index, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
        table(row_index, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
        table(row_index, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
        table(row_index, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
        table(row_index, 3) = row_index
        row_index += 1


        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
        table(row_index, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
        table(row_index, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
        table(row_index, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
        table(row_index, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
        table(row_index, 3) = row_index
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
        table(row_index, 1) = m_objSys_EmergencySet.m_structEmergency.Fans_Delay
        table(row_index, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
        table(row_index, 3) = row_index
        row_index += 1


        '========  Registration Settings Alarm ========
        dg_table.AddRow()
        Me.header_rows_list.Insert(header_array_index, row_index)
        header_array_index += 1
        table(row_index, 0) = (Language("Sys_Param_Alarm_Header")).ToString.ToUpper
        table(row_index, 1) = ""
        row_index += 1

        dg_table.AddRow()
        table(row_index, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
        ' The alarm row shows AlarmMode as a yes/no option.
        table(row_index, 1) = Language("PP_Yes_No" & Me.m_objSys_Alarm_Setting.AlarmMode)
        table(row_index, 2) = "Sys_Alarm_Setting_Struct.Advanced"
        table(row_index, 3) = row_index
        ' This is the last row; row_index moves past it.
        Utilities.define_grid_cell_combo(Utilities.increase(row_index), 1, "PP_Yes_No", combo_rows)

        ' Clears only the local alias. dg_table still refers to the filled table, which the caller
        ' sees through the ByRef parameter.
        table = Nothing
        ' row_index was advanced after the alarm row, so this stores the number of rows added.
        Me.m_intTableTotalRows = row_index
    End Sub

End Class
