' Fills a four-column grid table, section by section, from the values held in
' m_objSystemParameters and a few silo and feeder lists. Each data row gets a localized label in
' column 0, a display value in column 1, a parameter key string in column 2 and its own row index
' in column 3, while a running row counter moves down the table. The method also records, by row
' index, which rows are section headers, which hold fractional values and which are edited through
' a combo cell. These go into header_rows_list, Decimal_rows and combo_rows. Table_Version changes
' two pressure labels and where the curtain calibration and attic rows fall, so every recorded
' index depends on the version.
Imports DalnoMex.Utilities
Imports SolnoLio.cPlatinumTable

Partial Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Rows are written from index 0 on, and nothing here clears dg_table or the three row lists
    ''' first. Each row's index depends on every row written before it. Adding, removing or moving
    ''' one row therefore shifts all later grid positions and all later entries in header_rows_list,
    ''' Decimal_rows and combo_rows together.
    ''' </summary>
    Private Sub UpdateDataGridVer7P(ByRef dg_table As DalnoMex.datagridTable)
        Dim i, j As Integer
        Dim row, header_row, decimal_row As Integer
        ' row is the grid row being filled; every write below uses it, and the table layout rests
        ' on it advancing exactly once per row.
        row = 0
        header_row = 0
        decimal_row = 0
        header_row = 0
        ' header_counter and decimal_row are the next insert positions in header_rows_list and
        ' Decimal_rows, both starting at 0, so entries are placed in the order their rows are
        ' written.
        Dim header_counter = 0
        With dg_table
            'Temp Curve
            header_rows_list.Insert(increase(header_counter), row)
            ' Only this first header writes its label through increase(row). The later headers
            ' write the label first and then advance row with a blank write to column 1.
            .Item(increase(row), 0) = Language("Sys_Param_Temp_Curve_Header")
            ' A typical numeric row: the localized label, the value passed through DiffToView, and
            ' in column 2 the key string naming this parameter.
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Offset")
            .Item(row, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Offset)
            .Item(row, 2) = "Sys_TempCurve_Struct.Offset"
            ' A row shown with a fractional part is added to Decimal_rows while row still points
            ' at it. Take increase to yield its argument before advancing it. Then this section
            ' holds header 0 and data rows 1 to 8, and Decimal_rows receives 1, 2, 3, 4, 6 and 8;
            ' rows 5 and 7 are left out.
            Decimal_rows.Insert(increase(decimal_row), row)
            ' Column 3 takes the value of increase(row), which also moves row on. Every non-combo
            ' row ends this way, and the next label write lands on the following row only because
            ' of it.
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Reminder")
            .Item(row, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Reminder)
            .Item(row, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
            .Item(row, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Target_Hyst)
            .Item(row, 2) = "Sys_TempCurve_Struct.Target_Hyst"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
            .Item(row, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Heater_Hyst)
            .Item(row, 2) = "Sys_TempCurve_Struct.Heater_Hyst"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
            ' Temp_Comp_Percent is shown as stored, with no DiffToView conversion, so it stays out
            ' of Decimal_rows.
            .Item(row, 1) = m_objSystemParameters.Temp_Curve.Temp_Comp_Percent
            .Item(row, 2) = "Sys_TempCurve_Struct.Temp_Comp_Percent"
            .Item(row, 3) = increase(row) 'not decimal number 
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
            .Item(row, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Fast_Cool_respond)
            .Item(row, 2) = "Sys_TempCurve_Struct.Fast_Cool_respond"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Min_Heater")
            ' Combo values are shown by appending the stored number to the combo's key and looking
            ' that up in Language. A Min_Heater of 2 looks up PP_Min_Vent_Combo2, so the stored
            ' value has to match one of that combo's numbered entries.
            .Item(row, 1) = Language("PP_Min_Vent_Combo" & m_objSystemParameters.Temp_Curve.Min_Heater)
            .Item(row, 2) = "Sys_TempCurve_Struct.Min_Heater"
            ' In combo rows, column 3 is set from row without advancing it. The advance happens
            ' inside the define_grid_cell_combo call, which also receives the combo key and
            ' combo_rows.
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 2, "PP_Min_Vent_Combo", combo_rows)
            .Item(row, 0) = Language("Sys_TempCurve_Struct.Non_Brood_diff")
            ' Non_Brood_diff closes the temperature curve section as a decimal row, so the radiant
            ' header is recorded at the row after it.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Non_Brood_diff)
            .Item(row, 2) = "Sys_TempCurve_Struct.Non_Brood_diff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            'Radiant heaters
            header_rows_list.Insert(increase(header_counter), row)
            ' From here on, each header label goes on the current row.
            .Item(row, 0) = Language("Sys_Param_Radiant_Header")
            ' Column 1 of every later header row gets an empty string, and the same indexed write
            ' advances row past the header.
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
            ' Both radiant differentials go through DiffToView and are registered as decimal rows.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Rad_Heat.Rad_Diff)
            .Item(row, 2) = "Sys_RadiantHeaters_Struct.Rad_Diff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
            .Item(row, 1) = DiffToView(m_objSystemParameters.Rad_Heat.High_Rad_Diff)
            .Item(row, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            ' Ignition_Rad_Time is shown unconverted and is not registered as decimal.
            .Item(row, 1) = m_objSystemParameters.Rad_Heat.Ignition_Rad_Time
            .Item(row, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            .Item(row, 3) = increase(row) 'not decimal number 
            'Humidity
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Humidity_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_Humidity_struct.Humidity_Hyst")
            ' Humidity_Hyst is shown as stored and kept out of Decimal_rows.
            .Item(row, 1) = m_objSystemParameters.Humidity.Humidity_Hyst
            .Item(row, 2) = "Sys_Humidity_struct.Humidity_Hyst"
            .Item(row, 3) = increase(row) 'not decimal number 
            .Item(row, 0) = Language("Sys_Humidity_struct.Humidity_Below_heat")
            ' With a Humidity_Below_heat of 0, the text comes from the key PP_Yes_No0. The combo
            ' for this row uses the PP_Yes_No list with 1 as its second argument.
            .Item(row, 1) = Language("PP_Yes_No" & m_objSystemParameters.Humidity.Humidity_Below_heat)
            .Item(row, 2) = "Sys_Humidity_struct.Humidity_Below_heat"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 1, "PP_Yes_No", combo_rows)

            'soft levels
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Soft_Level_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_MinMaxLevel_Struct.Soft_Diff") 'TExtBoxSoft_Diff
            ' Soft_Diff is the only soft-level row converted by DiffToView and listed as decimal.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Min_Max_Level.Soft_Diff)
            .Item(row, 2) = "Sys_MinMaxLevel_Struct.Soft_Diff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_MinMaxLevel_Struct.Temp_Choice") 'CBSoftLevelTemp
            ' Temp_Choice is used directly as an index into m_listStrInOutAtticText, so it must be
            ' a valid position in that list for the lookup to succeed. The combo for the row uses
            ' the PP_Out_In keys.
            .Item(row, 1) = m_listStrInOutAtticText(m_objSystemParameters.Min_Max_Level.Temp_Choice)
            .Item(row, 2) = "Sys_MinMaxLevel_Struct.Temp_Choice"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 2, "PP_Out_In", combo_rows)
            'Pressure
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Pressuer_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust") 'Text_WindGust
            ' Wind_Gust is shown unconverted and not registered as decimal.
            .Item(row, 1) = m_objSystemParameters.Pressure.Wind_Gust
            .Item(row, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            .Item(row, 3) = increase(row) 'not decimal number 
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press") 'Combo_tunnel_press
            ' Tunnel_press and TransitionTunnel each take their text from PP_Yes_No plus the
            ' stored value. Each is followed by its own combo call, which advances row.
            .Item(row, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.Tunnel_press)
            .Item(row, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 1, "PP_Yes_No", combo_rows)

            .Item(row, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel") 'CBTransitionPress
            .Item(row, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.TransitionTunnel)
            .Item(row, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 1, "PP_Yes_No", combo_rows)
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.SideVent") 'Combo_SideVent
            ' SideVent uses a separate key prefix, PP_Min_Vent_Press_Combo, for both its text and
            ' its combo list.
            .Item(row, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSystemParameters.Pressure.SideVent)
            .Item(row, 2) = "Sys_StaticPressure_Struct.SideVent"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 1, "PP_Min_Vent_Press_Combo", combo_rows)
            ' Only versions above 9 take this branch, so 10 and later use the labels
            ' PP_Set_Points24 and PP_Set_Points25. Both branches show the same values through
            ' TempToView with False and write the same keys. The row count and Decimal_rows
            ' entries are therefore identical; only the labels differ.
            If (Table_Version > 9) Then
                .Item(row, 0) = Language("PP_Set_Points24") 'Text_Press_L_Temp
                .Item(row, 1) = TempToView(m_objSystemParameters.Pressure.Pressure_Low_Temp, False)
                .Item(row, 2) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
                Decimal_rows.Insert(increase(decimal_row), row)
                .Item(row, 3) = increase(row)
                .Item(row, 0) = Language("PP_Set_Points25") 'Text_Press_H_Temp
                .Item(row, 1) = TempToView(m_objSystemParameters.Pressure.Pressure_Hi_Temp, False)
                .Item(row, 2) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
                Decimal_rows.Insert(increase(decimal_row), row)
                .Item(row, 3) = increase(row)
            Else
                .Item(row, 0) = Language("Sys_StaticPressure_Struct.Pressure_Low_Temp")
                .Item(row, 1) = TempToView(m_objSystemParameters.Pressure.Pressure_Low_Temp, False)
                .Item(row, 2) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
                Decimal_rows.Insert(increase(decimal_row), row)
                .Item(row, 3) = increase(row)
                .Item(row, 0) = Language("Sys_StaticPressure_Struct.Pressure_Hi_Temp")
                .Item(row, 1) = TempToView(m_objSystemParameters.Pressure.Pressure_Hi_Temp, False)
                .Item(row, 2) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
                Decimal_rows.Insert(increase(decimal_row), row)
                .Item(row, 3) = increase(row)
            End If
            ' The remaining pressure rows show their stored values directly and none of them is
            ' registered as decimal.
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay") 'TextPress_emergency
            .Item(row, 1) = m_objSystemParameters.Pressure.PressEmergencyDelay
            .Item(row, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen") 'TextPress_Emergency_Open()
            .Item(row, 1) = m_objSystemParameters.Pressure.EmergecyOpen
            .Item(row, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.Min_Level_Low_Press")
            .Item(row, 1) = m_objSystemParameters.Pressure.Min_Level_Low_Press
            .Item(row, 2) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.Tunnel_Low_Press")
            .Item(row, 1) = m_objSystemParameters.Pressure.Tunnel_Low_Press
            .Item(row, 2) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            .Item(row, 1) = m_objSystemParameters.Pressure.Press_Produce_Time
            .Item(row, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_StaticPressure_Struct.AtticAdvanceOpen")
            .Item(row, 1) = m_objSystemParameters.Pressure.AtticAdvanceOpen
            .Item(row, 2) = "Sys_StaticPressure_Struct.AtticAdvanceOpen"
            .Item(row, 3) = increase(row)
            'Ventilation
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Vent_Level_Header")
            ' Like every later header, the ventilation header writes its label on the current row
            ' before the blank column 1 write advances row.
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_VentLevels_Struct.Max_levels") 'Text_Max_levels
            ' Level counts, delays and cycle time are shown unconverted and stay out of
            ' Decimal_rows.
            .Item(row, 1) = m_objSystemParameters.Vent_Level.Max_levels
            .Item(row, 2) = "Sys_VentLevels_Struct.Max_levels"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.First_Tunnel_Level") 'Text_First_Tunnel_Level
            .Item(row, 1) = m_objSystemParameters.Vent_Level.First_Tunnel_Level
            .Item(row, 2) = "Sys_VentLevels_Struct.First_Tunnel_Level"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel") 'Text_Max_Fan_To_Tunnel
            .Item(row, 1) = m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel
            .Item(row, 2) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel") 'Text_Diff_To_Exit_Tunnel
            ' The two tunnel exit values are the only ventilation rows passed through DiffToView
            ' and listed as decimal.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel)
            .Item(row, 2) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel") 'Text_T_Out_To_Exit_Tunnel
            .Item(row, 1) = DiffToView(m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel)
            .Item(row, 2) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.High_Level_Delay") 'Text_High_Level_Delay
            .Item(row, 1) = m_objSystemParameters.Vent_Level.High_Level_Delay
            .Item(row, 2) = "Sys_VentLevels_Struct.High_Level_Delay"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.Low_Level_Delay") 'Text_Low_Level_Delay
            .Item(row, 1) = m_objSystemParameters.Vent_Level.Low_Level_Delay
            .Item(row, 2) = "Sys_VentLevels_Struct.Low_Level_Delay"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.Cycle_Time_Sec") 'Text_Cycle_Time_sec
            .Item(row, 1) = m_objSystemParameters.Vent_Level.Cycle_Time_Sec
            .Item(row, 2) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay") 'TextVentTunnel_Delay
            .Item(row, 1) = m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay
            .Item(row, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
            .Item(row, 3) = increase(row)
            'Curtains
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Curtains_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step") 'Text_Curtain_step
            ' The first four curtain rows show their stored values and are not registered as
            ' decimal.
            .Item(row, 1) = m_objSystemParameters.Curtains.Curtain_Step
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan") 'TextTR_Curt_Stop_Fan
            .Item(row, 1) = m_objSystemParameters.Curtains.TR_Curt_Stop_Fan
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day") 'Text_Inlet2_Day
            .Item(row, 1) = m_objSystemParameters.Curtains.Inlet2_Day
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level") 'Text_Inlet2_Level
            .Item(row, 1) = m_objSystemParameters.Curtains.Inlet2_Level
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
            .Item(row, 3) = increase(row)
            ' From version 11, Inlet2_Calib and Power_Up_Calib follow Inlet2_Level and are
            ' followed by an extra attic header row. Below 11 the same two rows come after
            ' TemperatureToDisableAttic, with no attic header. Version 11 and later also add the
            ' two attic time rows. Every index after this point is therefore three rows larger
            ' there than in older versions.
            If (Table_Version >= 11) Then
                .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib") 'Text_Inlet2_Level
                .Item(row, 1) = m_objSystemParameters.Curtains.Inlet2_Calib
                .Item(row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
                .Item(row, 3) = increase(row)
                .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
                .Item(row, 1) = Language("PP_Yes_No" & m_objSystemParameters.Curtains.Power_Up_Calib)
                .Item(row, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
                .Item(row, 3) = row
                define_grid_cell_combo(increase(row), 1, "PP_Yes_No", combo_rows)
                'adding separation row as requested by client
                header_rows_list.Insert(increase(header_counter), row)
                .Item(row, 0) = Language("Sys_Param_Attic_Header")
                .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            End If
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day") 'Text_Attic_To_Day
            .Item(row, 1) = m_objSystemParameters.Curtains.Attic_To_Day
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Day"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level") 'Text_Attic_To_Level
            .Item(row, 1) = m_objSystemParameters.Curtains.Attic_To_Level
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .Item(row, 3) = increase(row)
            If (Table_Version >= 11) Then
                .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
                ' Both attic times are stored as numbers and shown through FromNumToTime. Neither
                ' is registered as decimal.
                .Item(row, 1) = FromNumToTime(m_objSystemParameters.Curtains.AtticFromTime)
                .Item(row, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                .Item(row, 3) = increase(row)
                .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
                .Item(row, 1) = FromNumToTime(m_objSystemParameters.Curtains.AtticToTime)
                .Item(row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                .Item(row, 3) = increase(row)
            End If
            .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic") 'Text_TemperatureToDisableAttic
            ' TemperatureToDisableAttic is the only curtain row converted by TempToView and added
            ' to Decimal_rows.
            .Item(row, 1) = TempToView(m_objSystemParameters.Curtains.TemperatureToDisableAttic, False)
            .Item(row, 2) = "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            ' This condition is the exact complement of the version check above, so every version
            ' shows Inlet2_Calib and Power_Up_Calib exactly once.
            If (Table_Version < 11) Then
                .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib") 'Text_Inlet2_Level
                .Item(row, 1) = m_objSystemParameters.Curtains.Inlet2_Calib
                .Item(row, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
                .Item(row, 3) = increase(row)
                .Item(row, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
                .Item(row, 1) = Language("PP_Yes_No" & m_objSystemParameters.Curtains.Power_Up_Calib)
                .Item(row, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
                .Item(row, 3) = row
                define_grid_cell_combo(increase(row), 1, "PP_Yes_No", combo_rows)
            End If
            'Cool Pad 
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Cool_Pad_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            ' Cool_Temp_Hyst and Cool_PadDiff go through DiffToView and are listed as decimal.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst)
            .Item(row, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst") 'Text_Cool_Hum_Hyst
            ' Cool_Hum_Hyst skips DiffToView and is formatted with one decimal place, so a value
            ' of 5 is shown as 5.0. It is still added to Decimal_rows.
            .Item(row, 1) = String.Format("{0:0.0}", m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst)
            .Item(row, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time") 'TextCool_Flush_Time
            ' Cool_Flush_Time is shown through FromNumToTime and not registered as decimal.
            .Item(row, 1) = FromNumToTime(m_objSystemParameters.Cool_Pad.Cool_Flush_Time)
            .Item(row, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration") 'TextCool_Flush_Duration
            ' Flush duration and minimum level are shown as stored.
            .Item(row, 1) = m_objSystemParameters.Cool_Pad.Cool_Flush_Duration
            .Item(row, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff") 'Text_Cool_PadDiff
            .Item(row, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_PadDiff)
            .Item(row, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level") 'Text_Cool_Min_Level
            .Item(row, 1) = m_objSystemParameters.Cool_Pad.Cool_Min_Level
            .Item(row, 2) = "Sys_CoolPad_Struct.Cool_Min_Level"
            .Item(row, 3) = increase(row)
            'Foggers
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Foggers_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")
            ' Foog_Temp_Hyst follows the usual differential path through DiffToView and
            ' Decimal_rows.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Foggers.Foog_Temp_Hyst)
            .Item(row, 2) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst") 'Text_Foog_Hum_Hyst
            ' Foog_Hum_Hyst is shown as stored, without conversion or formatting, yet it is still
            ' registered as a decimal row.
            .Item(row, 1) = m_objSystemParameters.Foggers.Foog_Hum_Hyst
            .Item(row, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Foggers_Struct.FoggMinLevel") 'Text_FoggMinLevel
            ' The fogger minimum and maximum levels are plain values and end the section.
            .Item(row, 1) = m_objSystemParameters.Foggers.FoggMinLevel
            .Item(row, 2) = "Sys_Foggers_Struct.FoggMinLevel"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel") 'Text_FoggMaxLevel
            .Item(row, 1) = m_objSystemParameters.Foggers.FoggMaxLevel
            .Item(row, 2) = "Sys_Foggers_Struct.FoggMaxLevel"
            .Item(row, 3) = increase(row)
            'Light
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Lights_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_Light_Struct.Sunrise") 'TextSunrice
            ' All light rows show their stored values and none is registered as decimal.
            .Item(row, 1) = m_objSystemParameters.Light.Sunrise
            .Item(row, 2) = "Sys_Light_Struct.Sunrise"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Light_Struct.Sunset") 'TextSunset
            .Item(row, 1) = m_objSystemParameters.Light.Sunset
            .Item(row, 2) = "Sys_Light_Struct.Sunset"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Light_Struct.SpikeDay") 'TextSpikeDay
            ' From here on, the column 2 keys use the Spike names while the values come from the
            ' Increase_ fields of Light, so key and field name differ in these four rows.
            .Item(row, 1) = m_objSystemParameters.Light.Increase_Day
            .Item(row, 2) = "Sys_Light_Struct.SpikeDay"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Light_Struct.SpikeCycle") 'TextSpikeCycle
            .Item(row, 1) = m_objSystemParameters.Light.Increase_Cycle
            .Item(row, 2) = "Sys_Light_Struct.SpikeCycle"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Light_Struct.SpikeTime") 'TextSpikeTime
            .Item(row, 1) = m_objSystemParameters.Light.Increase_Time
            .Item(row, 2) = "Sys_Light_Struct.SpikeTime"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_Light_Struct.SpikeAdd") 'TextSpikeAdd
            .Item(row, 1) = m_objSystemParameters.Light.Increase_Addition
            .Item(row, 2) = "Sys_Light_Struct.SpikeAdd"
            .Item(row, 3) = increase(row)
            'FEED INVENTORY
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Feed_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            ' One row is written per silo. When m_intNumberOfSilos is 0 the loop writes nothing,
            ' and Active_Silo follows the feed header directly.
            For i = 0 To m_intNumberOfSilos - 1 Step 1
                ' The # in the localized label is replaced by the 1-based silo number, and the
                ' same number is appended to the key. With i = 0, the key is
                ' Sys_FeedInv_Struct.Total_Feed_In_Bin1.
                .Item(row, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString().Replace("#", (i + 1).ToString)
                ' Each inventory value is converted by WeightToView, rounded to 0 places by
                ' RoundNumber and formatted with no decimals. This is why these rows stay out of
                ' Decimal_rows.
                .Item(row, 1) = String.Format("{0:0}", RoundNumber(WeightToView(m_snlArrayFeedInventory(i), False), 0))
                .Item(row, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
                .Item(row, 3) = increase(row)
            Next
            .Item(row, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
            ' ActiveSilo is used as an index into m_strListActiveFeeder, so it must be a valid
            ' position in that list. The combo uses the PP_ActiveFeedBin keys with 2 as its second
            ' argument.
            .Item(row, 1) = m_strListActiveFeeder(m_objSystemParameters.ActiveSilo)
            .Item(row, 2) = "Sys_FeedInv_Struct.Active_Silo"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 2, "PP_ActiveFeedBin", combo_rows)
            'Emergency 
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Emergency_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
            ' The two backup differentials are the only emergency rows passed through DiffToView
            ' and listed as decimal.
            .Item(row, 1) = DiffToView(m_objSystemParameters.Emergency.Back_High_Diff)
            .Item(row, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff") 'TextBackup_Low_Diff
            .Item(row, 1) = DiffToView(m_objSystemParameters.Emergency.Backup_Low_Diff)
            .Item(row, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(increase(decimal_row), row)
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On") 'Text_MV_Day1_On()
            ' The minimum-ventilation on and off values for days 1 and 50 are shown as stored.
            .Item(row, 1) = m_objSystemParameters.Emergency.MV_Day_1_On
            .Item(row, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off") 'Text_MV_Day1_off()
            .Item(row, 1) = m_objSystemParameters.Emergency.MV_Day_1_Off
            .Item(row, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On") 'Text_MV_Day50_On()
            .Item(row, 1) = m_objSystemParameters.Emergency.MV_Day_50_On
            .Item(row, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off") 'Text_MV_Day50_Off()
            .Item(row, 1) = m_objSystemParameters.Emergency.MV_Day_50_Off
            .Item(row, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
            .Item(row, 3) = increase(row)
            .Item(row, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay") 'TextFans_Delay_emergency
            ' Fans_Delay is the last numeric row; it advances row to the alarm header.
            .Item(row, 1) = m_objSystemParameters.Emergency.Fans_Delay
            .Item(row, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            .Item(row, 3) = increase(row)
            'Alarm
            header_rows_list.Insert(increase(header_counter), row)
            .Item(row, 0) = Language("Sys_Param_Alarm_Header")
            .Item(increase(row), 1) = "" 'fix 99% not fe which cannot be stored as number
            .Item(row, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
            ' AlarmMode fills the Advanced row through the PP_Yes_No text and combo. The combo
            ' call is the final advance of row in the method.
            .Item(row, 1) = Language("PP_Yes_No" & m_objSystemParameters.AlarmMode)
            .Item(row, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            .Item(row, 3) = row
            define_grid_cell_combo(increase(row), 1, "PP_Yes_No", combo_rows)
        End With
    End Sub

End Class
