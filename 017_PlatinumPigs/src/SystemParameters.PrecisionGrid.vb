' Builds the system-parameter grid by appending one row per setting, group by group, in a fixed
' order, to the table passed in. Column 0 holds the localized label, column 1 the value as shown,
' column 2 the parameter key, and column 3 the row's own index. While writing rows, the method
' records header row indexes in header_rows_list and indexes of rows shown with a decimal in
' Decimal_rows. It registers rows edited through drop-downs with define_grid_cell_combo and
' combo_rows. At the end it stores the final row count in m_intTableTotalRows. Because every index
' comes from a running counter, inserting, removing or reordering a row shifts the index of every
' row after it.
Imports Velvono.Platinum.cPlatinumTable
Imports SolnoLio
Imports DalnoMex
Imports Controller_403_Tables
Imports Controller_406_Tables

Partial Public Class SystemParameters
	Inherits Controller_406_Tables.SystemParameters

#Region " Differet filling of control2-fix no.pidgeon "

#Region " Numeric value "


	''' <summary>
	''' Fills dg_table in a single forward pass; rows are only appended, never reordered. Each
	''' utilities.increase call here works as a post-increment: it yields the counter's current
	''' value and moves the counter on by one. The first header therefore lands at row 0 and at
	''' position 0 of header_rows_list. The first decimal row lands at position 0 of Decimal_rows.
	''' Each list is filled at consecutive positions from 0 on every call.
	''' </summary>
	Overrides Sub UpdateDataGridPrecision(ByRef dg_table As DalnoMex.datagridTable)

		' Next free position in Decimal_rows; it advances only when a row is registered as a
		' decimal row.
		Dim NumbertOfCategory As Integer = 0
		' Index of the row being written. Before each AddRow it equals the number of rows already
		' added, so after AddRow it points at the new, last row.
		Dim intRowindex As Integer = 0
		Dim row As Integer = 0
		' Next free position in header_rows_list; it advances once per group header.
		Dim intCounterheader As Integer = 0
		Dim intCounterHeaderRows As Integer = 0
		' Cells are written through table, while rows are added through dg_table.
		Dim table As datagridTable

		table = dg_table
		' Creates row 0 for the first group header, which is written just below.
		dg_table.AddRow()


		'temp curve header
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		' The first header takes row 0, and the increase inside the index moves intRowindex to 1.
		' Unlike later headers, this one does not blank column 1.
		table(utilities.increase(intRowindex), 0) = Language("Sys_Param_Temp_Curve_Header").ToString ().ToUpper


		' Every data row follows the same order. AddRow comes first, so the cells below have a row
		' to land in; the row index advances only in the last step.
		dg_table.AddRow()
		'''''temp curve set'''''
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Offset")
		' Difference-type values go through DiffToView before display. Such rows are also
		' registered in Decimal_rows.
		table(intRowindex, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Offset"
		' Records the row as a decimal row. Here position 0 gets row 1, Reminder gets position 1
		' at row 2, and Target_Hyst gets position 2 at row 3.
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		' Column 3 gets the row's own index, and the same increase call moves intRowindex to the
		' next row. Dropping this call would make the next AddRow's cells overwrite this row.
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Reminder")
		table(intRowindex, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Reminder"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Target_Hyst")
		table(intRowindex, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst)
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Target_Hyst"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Heater_Hyst")
		table(intRowindex, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst)
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Heater_Hyst"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
		' Shown raw, without DiffToView, and not registered in Decimal_rows. Fast_Cool_respond
		' below, at row 6, therefore takes Decimal_rows position 4.
		table(intRowindex, 1) = m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Temp_Comp_Percent"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
		table(intRowindex, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond)
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Fast_Cool_respond"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_TempCurve_Struct.Min_Heater")
		' The combo text key is built by appending the stored number to the prefix. A Min_Heater
		' of 1 looks up "PP_Min_Vent_Combo1".
		table(intRowindex, 1) = Language("PP_Min_Vent_Combo" & m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater)
		table(intRowindex, 2) = "Sys_TempCurve_Struct.Min_Heater"
		' For combo rows, column 3 is written without advancing. The increase happens instead in
		' the define_grid_cell_combo call, so that call receives this row's index.
		table(intRowindex, 3) = intRowindex
		' Registers row intRowindex as a drop-down cell using the "PP_Min_Vent_Combo" list,
		' together with combo_rows. The row counter moves on only after the index has been passed
		' in.
		define_grid_cell_combo(utilities.increase(intRowindex), 2, "PP_Min_Vent_Combo", combo_rows, Nothing, Nothing)

		'radiant header
		dg_table.AddRow()
		' Group headers follow one pattern: record the row in header_rows_list, write the
		' upper-cased title, then blank column 1 and advance. With the rows above, this header is
		' position 1 at row 8.
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Radiant_Header").ToString ().ToUpper
		' Blanks column 1 of the header row and advances intRowindex in the same statement.
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
		table(intRowindex, 1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff)
		table(intRowindex, 2) = "Sys_RadiantHeaters_Struct.Rad_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
		table(intRowindex, 1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
		table(intRowindex, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
		' Shown as stored, with no formatting and no Decimal_rows entry. Rad_Diff and
		' High_Rad_Diff above take rows 9 and 10, so this row is 11.
		table(intRowindex, 1) = m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
		table(intRowindex, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		''''''V.H params
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_VariableHeaters_Header").ToString ().ToUpper
		' Third header row; with the rows above it sits at row 12, and its two data rows take rows
		' 13 and 14.
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")
		table(intRowindex, 1) = DiffToView(m_objSys_VariabletHeaters.m_structVariableHeaters.Low_Output_Temp_Diff)
		table(intRowindex, 2) = "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VariableHeaters_Struct.High_Output_Temp_Diff")
		table(intRowindex, 1) = DiffToView(m_objSys_VariabletHeaters.m_structVariableHeaters.High_Output_Temp_Diff)
		table(intRowindex, 2) = "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		'Humidity
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Humidity_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Humidity_struct.Humidity_Hyst")
		' Value comes from a property of the humidity object rather than a structure field, and is
		' shown without formatting.
		table(intRowindex, 1) = m_objSys_Humidity.HumidityHyst
		table(intRowindex, 2) = "Sys_Humidity_struct.Humidity_Hyst"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Humidity_struct.Humidity_Below_heat")
		' Yes/no settings look up "PP_Yes_No" plus the stored number, for example "PP_Yes_No0" for
		' a stored 0. The text therefore depends on that key existing in the language table.
		table(intRowindex, 1) = Language("PP_Yes_No" & m_objSys_Humidity.HumidityBelowheat)
		table(intRowindex, 2) = "Sys_Humidity_struct.Humidity_Below_heat"
		table(intRowindex, 3) = intRowindex
		' Yes/no combos pass 1 as the second argument, while other lists pass other values (2 for
		' the vent and in/out lists, 0 for feed cycle, the silo count for the active silo).
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

		'CO2
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_CO2_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
		' CO2 treatment uses the same yes/no text key and combo pattern as the humidity row above.
		table(intRowindex, 1) = Language("PP_Yes_No" & m_objSys_CO2.m_intCO2Treatment)
		table(intRowindex, 2) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
		table(intRowindex, 3) = intRowindex
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

		'Soft_min_max level
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Soft_Level_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_MinMaxLevel_Struct.Soft_Diff")
		table(intRowindex, 1) = DiffToView(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff)
		table(intRowindex, 2) = "Sys_MinMaxLevel_Struct.Soft_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_MinMaxLevel_Struct.Temp_Choice")
		' The display text is picked from m_listStrInOutAtticText by the stored Temp_Choice
		' number, so the number must be a valid position in that list.
		table(intRowindex, 1) = m_listStrInOutAtticText(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice)
		table(intRowindex, 2) = "Sys_MinMaxLevel_Struct.Temp_Choice"
		table(intRowindex, 3) = intRowindex
		' The drop-down uses the "PP_Out_In" list, while column 1 text came from
		' m_listStrInOutAtticText.
		define_grid_cell_combo(utilities.increase(intRowindex), 2, "PP_Out_In", combo_rows, Nothing, Nothing)

		'Pressure
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Pressuer_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
		' Pressure group data rows start here; this one is shown raw and takes a plain
		' row-advance.
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press")
		' Tunnel_press and TransitionTunnel below both use the yes/no key-and-combo pattern, each
		' taking one row.
		table(intRowindex, 1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
		table(intRowindex, 3) = intRowindex
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
		table(intRowindex, 1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
		table(intRowindex, 3) = intRowindex
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.SideVent")
		' Side vent text uses its own prefix, "PP_Min_Vent_Press_Combo", both for the cell text
		' and for the combo list.
		table(intRowindex, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSys_StaticPressure.m_structSysPressure.SideVent)
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.SideVent"
		table(intRowindex, 3) = intRowindex
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Min_Vent_Press_Combo", combo_rows, Nothing, Nothing)

		dg_table.AddRow()
		' The label key differs from the parameter key in column 2. Code that looks rows up by
		' column 2 sees "Sys_StaticPressure_Struct.Pressure_Low_Temp", not the label key.
		table(intRowindex, 0) = Language("Static_pressure_Set_Low_Incoming_Air")
		table(intRowindex, 1) = DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp)
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Static_pressure_Set_High_Incoming_Air")
		' Same split as the row above: the label says high incoming air, and column 2 names
		' Pressure_Hi_Temp.
		table(intRowindex, 1) = DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp)
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
		' The remaining pressure values through AtticAdvanceOpen are shown as stored, each taking
		' one plain row.
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.Min_Level_Low_Press")
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.Tunnel_Low_Press")
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_StaticPressure_Struct.AtticAdvanceOpen")
		table(intRowindex, 1) = m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen
		table(intRowindex, 2) = "Sys_StaticPressure_Struct.AtticAdvanceOpen"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		'Vent Level
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Vent_Level_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.Max_levels")
		' Ventilation level counts and delays are shown raw. Only the two tunnel-exit values below
		' go through DiffToView and Decimal_rows.
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels
		table(intRowindex, 2) = "Sys_VentLevels_Struct.Max_levels"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.First_Tunnel_Level")
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level
		table(intRowindex, 2) = "Sys_VentLevels_Struct.First_Tunnel_Level"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel
		table(intRowindex, 2) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
		' Both tunnel-exit values are differences, so they are formatted and registered as decimal
		' rows.
		table(intRowindex, 1) = DiffToView(m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel)
		table(intRowindex, 2) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
		table(intRowindex, 1) = DiffToView(m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel)
		table(intRowindex, 2) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.High_Level_Delay")
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay
		table(intRowindex, 2) = "Sys_VentLevels_Struct.High_Level_Delay"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.Low_Level_Delay")
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay
		table(intRowindex, 2) = "Sys_VentLevels_Struct.Low_Level_Delay"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.Cycle_Time_Sec")
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec
		table(intRowindex, 2) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
		table(intRowindex, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay
		table(intRowindex, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		'Curtains Setup
		'''''curtains header'''''
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Curtains_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
		' Curtain values are read from m_structSysCurtain of m_objSys_VentAndCurtainLevels. The
		' attic group below reads from the same object.
		table(intRowindex, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
		table(intRowindex, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
		table(intRowindex, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
		table(intRowindex, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
		table(intRowindex, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
		' Power-up calibration is the only combo row in the curtains group; it closes the group
		' before the attic header.
		table(intRowindex, 1) = Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib)
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
		table(intRowindex, 3) = intRowindex
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

		''''Attic'''
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Attic_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
		' Converted with TempToView (second argument False), but not registered in Decimal_rows,
		' unlike MaxTempForAttic below.
		table(intRowindex, 1) = TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp, False)
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
		table(intRowindex, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
		' The attic start time is stored as a Short number and turned into display text by
		' FromNumToTime. The attic end time below is handled the same way.
		Dim AtticFromNumericTime As Short = m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime
		table(intRowindex, 1) = DalnoMex.Utilities.FromNumToTime(AtticFromNumericTime)
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
		Dim AtticToNumericTime As Short = m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime
		table(intRowindex, 1) = DalnoMex.Utilities.FromNumToTime(AtticToNumericTime)
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
		' Same TempToView conversion as AtticMinTemp, but this row is added to Decimal_rows.
		table(intRowindex, 1) = TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic, False)
		table(intRowindex, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)


		'Cool pad
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Cool_Pad_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
		' Cool pad temperature hysteresis uses DiffToView and is a decimal row.
		table(intRowindex, 1) = DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst)
		table(intRowindex, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
		' Formatted to exactly one decimal place rather than through DiffToView. A value of 3
		' shows as "3.0" and 2.46 shows as "2.5". It is still registered as a decimal row.
		table(intRowindex, 1) = String.Format("{0:0.0}", m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst)
		table(intRowindex, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
		Dim CoolPadFlushNumericTime As Short = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time
		' The flush start time goes through FromNumToTime like the attic times, while the flush
		' duration below is shown raw.
		table(intRowindex, 1) = DalnoMex.Utilities.FromNumToTime(CoolPadFlushNumericTime)
		table(intRowindex, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
		table(intRowindex, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration
		table(intRowindex, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
		' Pad difference uses DiffToView and is the cool pad group's last decimal row.
		table(intRowindex, 1) = DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff)
		table(intRowindex, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_CoolPad_Struct.Cool_Min_Level")
		table(intRowindex, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level
		table(intRowindex, 2) = "Sys_CoolPad_Struct.Cool_Min_Level"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		'Foggers
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Foggers_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Foggers_Struct.Foog_Temp_Hyst")
		table(intRowindex, 1) = DiffToView(m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst)
		table(intRowindex, 2) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Foggers_Struct.Foog_Hum_Hyst")
		' Shown without formatting, yet still registered in Decimal_rows.
		table(intRowindex, 1) = m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst
		table(intRowindex, 2) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Foggers_Struct.FoggMinLevel")
		' Fogger min and max levels are shown raw and take plain row-advances.
		table(intRowindex, 1) = m_objSys_Foggers.m_structFoggers.FoggMinLevel
		table(intRowindex, 2) = "Sys_Foggers_Struct.FoggMinLevel"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Foggers_Struct.FoggMaxLevel")
		table(intRowindex, 1) = m_objSys_Foggers.m_structFoggers.FoggMaxLevel
		table(intRowindex, 2) = "Sys_Foggers_Struct.FoggMaxLevel"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		'Water and feed
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_WaterAndFeed_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
		' The feed-cycle text is picked from FeedCycleOptions by the stored FeedCycle value.
		table(intRowindex, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle)
		table(intRowindex, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"
		table(intRowindex, 3) = intRowindex
		' The feed-cycle combo passes 0 as the second argument and uses the "FeedCycle" list key.
		define_grid_cell_combo(utilities.increase(intRowindex), 0, "FeedCycle", combo_rows, Nothing, Nothing)

		'Feed
		dg_table.AddRow()
		' The feed header is followed by a variable number of rows, so every later row index
		' depends on m_intNumberOfSilos.
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Feed_Header").ToString ().ToUpper()
		table(utilities.increase(intRowindex), 1) = ""

		Dim n As Integer
		' Adds one row per silo. With 0 silos no inventory rows are written; with 3 silos the loop
		' adds three rows.
		For n = 0 To m_intNumberOfSilos - 1

			dg_table.AddRow()

			' The "#" in the label text is replaced with the 1-based silo number, so the loop's n
			' = 0 shows as silo 1.
			table(intRowindex, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString ().Replace("#", (n + 1).ToString ())
			' The "{0:0}" format rounds the inventory to a whole number, so 1234.6 shows as
			' "1235".
			table(intRowindex, 1) = String.Format("{0:0}", m_snlArrayFeedInventory(n))
			' The parameter key gets the 1-based silo number appended. The first silo's key ends
			' in "Total_Feed_In_Bin1".
			table(intRowindex, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (n + 1).ToString ()
			table(intRowindex, 3) = utilities.increase(intRowindex)
		Next

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
		' The active silo text is picked from m_strListActiveFeeder by ActiveFeedBin, so that
		' value must be a valid position in the list.
		table(intRowindex, 1) = m_strListActiveFeeder(m_objActiveSilo.ActiveFeedBin)
		table(intRowindex, 2) = "Sys_FeedInv_Struct.Active_Silo"
		table(intRowindex, 3) = intRowindex
		' The active-silo combo passes the silo count as its second argument, where fixed lists
		' pass a constant.
		define_grid_cell_combo(utilities.increase(intRowindex), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows, Nothing, Nothing)

		'Emergency
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Emergency_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
		' Both backup differences in the emergency group go through DiffToView and are decimal
		' rows.
		table(intRowindex, 1) = DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
		table(intRowindex, 1) = DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
		Decimal_rows.Insert(utilities.increase(NumbertOfCategory), intRowindex)
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
		' Day-based on/off values and the fan delay are shown as stored, each taking one plain
		' row.
		table(intRowindex, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
		table(intRowindex, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
		table(intRowindex, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
		table(intRowindex, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
		table(intRowindex, 1) = m_objSys_EmergencySet.m_structEmergency.Fans_Delay
		table(intRowindex, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
		table(intRowindex, 3) = utilities.increase(intRowindex)

		'Alarm Clock
		dg_table.AddRow()
		header_rows_list.Insert(utilities.increase(intCounterheader), intRowindex)
		table(intRowindex, 0) = Language("Sys_Param_Alarm_Header").ToString ().ToUpper
		table(utilities.increase(intRowindex), 1) = ""

		dg_table.AddRow()
		table(intRowindex, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
		' The alarm mode uses the yes/no pattern. Its combo call makes the final row advance of
		' the method.
		table(intRowindex, 1) = Language("PP_Yes_No" & m_objSys_Alarm_Setting.AlarmMode)
		table(intRowindex, 2) = "Sys_Alarm_Setting_Struct.Advanced"
		table(intRowindex, 3) = intRowindex
		define_grid_cell_combo(utilities.increase(intRowindex), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

		' Clearing the local variable only drops this reference; the rows stay in dg_table.
		table = Nothing
		' The call above advances intRowindex past the alarm row, so this stores the number of
		' rows added.
		m_intTableTotalRows = intRowindex
	End Sub

#End Region

#End Region

End Class
