' Builds the rows of the standard-version system parameter grid. Settings are read from the
' inherited parameter objects (temperature curve, static pressure, minimum ventilation, stir fan,
' radiant heaters, cool pad, curtains, attic, lights, water and feed, feed inventory, emergency,
' alarm, foggers and variable speed) and written into a DalnoMex datagridTable. One running row
' counter places every row, and section header rows, decimal rows and combo rows are recorded in
' the shared header_rows_list, Decimal_rows and combo_rows collections. StartRowToLockCell and
' m_intTableTotalRows are left set for the rest of the class.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits Controller_403_Tables.SystemParameters


    ''' <summary>
    ''' Overrides the inherited standard-version layout. It fills dg_table top to bottom in one
    ''' pass, always in the same order. Every data row uses four columns: 0 is the localized label,
    ''' 1 is the display value, 2 is the key string that names the field shown, and 3 is the row's
    ''' own index. The method depends on Utilities.increase advancing the counter passed to it,
    ''' because no other statement moves intTotalRows or the other counters from one row to the
    ''' next.
    ''' </summary>
    Public Overrides Sub UpdateDataGridVerStandard(ByRef dg_table As DalnoMex.datagridTable)
        ' Index of the row being written. It starts at 0 and is advanced once per row, so by the
        ' end it equals the number of rows written.
        Dim intTotalRows As Integer = 0
        Dim intTotalCombo As Integer = 0
        ' Next insert position in header_rows_list. Headers are inserted at positions 0, 1, 2 and
        ' so on, so they sit at the front of the list in display order.
        Dim intHeaderCount As Integer = 0
        ' Next insert position in Decimal_rows. It works the same way as intHeaderCount, but only
        ' for rows whose value is a non-integer number.
        Dim intDecimalrows As Integer = 0

        ' Inside the With block, .Item and dg_table.AddRow act on the same table. AddRow is called
        ' once before each row is filled, so the table always has a row at index intTotalRows
        ' before that row is written.
        With dg_table


            'Temperature Curve Paramters*********************************************************************
            'header Temperature curve 
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            dg_table.AddRow()

            ' The counter advances as the header label is written, so the Offset row below lands
            ' on the next row. Unlike the later headers, this one leaves column 1 unset.
            .Item(Utilities.increase(intTotalRows), 0) = Language.Item("Sys_Param_Temp_Curve_Header").ToString.ToUpper
            dg_table.AddRow()
            'System Tempreture Curve slope
            .Item(intTotalRows, 0) = Language.Item("Sys_TempCurve_Struct.Offset")
            ' Difference-type values go through the base DiffToView before display. The same row
            ' index is then added to Decimal_rows so the grid treats the cell as a decimal value.
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
            .Item(intTotalRows, 2) = "Sys_TempCurve_Struct.Offset"
            ' The row is recorded as decimal before column 3 is written. The counter advances only
            ' in the column 3 assignment, so Decimal_rows receives this row's index and not the
            ' next one.
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            ' Column 3 gets the current row index, and the same call moves intTotalRows on. Every
            ' plain value row in this method ends this way.
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'System Tempreture Curve Reminder
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_TempCurve_Struct.Reminder")
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
            .Item(intTotalRows, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'pressure paramters
            dg_table.AddRow()
            ' Later headers follow this pattern: add a row, record its index in header_rows_list,
            ' put the upper-cased localized title in column 0, and put an empty string in column
            ' 1. The counter advances on that last write.
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            'headers
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Pressuer_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Wind Gust
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.Wind_Gust")
            ' Plain numeric settings are written to column 1 exactly as stored, with no conversion
            ' and no decimal registration.
            .Item(intTotalRows, 1) = m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Pressure Tunnel Fan
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.Tunnel_press")
            ' Combo values are shown by building a language key from a list prefix plus the stored
            ' number. For example, Tunnel_press = 1 looks up "PP_Yes_No1" and 0 looks up
            ' "PP_Yes_No0".
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.Tunnel_press"

            ' Combo rows write column 3 without advancing. The advance happens inside the
            ' define_grid_cell_combo call, so the same row index goes into column 3 and is then
            ' registered in combo_rows with the "PP_Yes_No" list.
            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)


            'Transitional Tunnel
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.TransitionTunnel")
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)

            'Side Vent Close 
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.SideVent")
            ' Same key-building scheme with a different prefix. The stored SideVent number is
            ' appended to "PP_Min_Vent_Press_Combo", and the same prefix is passed when the row is
            ' registered as a combo.
            .Item(intTotalRows, 1) = Language.Item("PP_Min_Vent_Press_Combo" & m_objSys_StaticPressure.m_structSysPressure.SideVent)
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.SideVent"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Min_Vent_Press_Combo", combo_rows)

            'Pressure Emergency Opening Delay
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.PressEmergencyDelay")
            .Item(intTotalRows, 1) = m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Pressure Emergency Ventilation Opening 
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.EmergecyOpen")
            .Item(intTotalRows, 1) = m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'STD Minimum Tunnel Ventilation level
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.STD_MinTunLevel")
            .Item(intTotalRows, 1) = m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.STD_MinTunLevel"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'TR Start Fan
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.TR_Start_Fan")
            .Item(intTotalRows, 1) = m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.TR_Start_Fan"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Motor
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.Motor")
            ' Motor uses the "PP_Slow_Fast" prefix in both the display lookup and the combo
            ' registration, so the two must stay in step if the prefix changes.
            .Item(intTotalRows, 1) = Language.Item("PP_Slow_Fast" & m_objSys_StaticPressure.m_structSysPressure.Motor)
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.Motor"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Slow_Fast", combo_rows)

            'Pressure Produce Time
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.Press_Produce_Time")
            .Item(intTotalRows, 1) = m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"

            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Pressure Produce Time Fan
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StaticPressure_Struct.SecondPressureFan")
            ' The stored fan number is turned into a Relays value before lookup. Zero stays at
            ' Relays.NONE plus zero. A positive value n is offset from Relays.RADIANT16IGNITION,
            ' so a stored 3 looks up RADIANT16IGNITION + 3.
            Dim relay_code As Relays = Relays.NONE
            If m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan > 0 Then
                relay_code = Relays.RADIANT16IGNITION
            End If
            relay_code += m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan

            ' GetRelayLanguageString from the base class turns the adjusted relay code into the
            ' text shown in the cell.
            .Item(intTotalRows, 1) = MyBase.GetRelayLanguageString(relay_code)
            .Item(intTotalRows, 2) = "Sys_StaticPressure_Struct.SecondPressureFan"

            .Item(intTotalRows, 3) = intTotalRows
            ' Relay rows are registered with the "RelayCode_" prefix and the number 30, where
            ' yes/no rows pass 1. Any change to the relay numbering must keep this registration
            ' and the offset above consistent.
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 30, "RelayCode_", combo_rows)

            'Minimun ventilaion Paramters
            dg_table.AddRow()
            ' Minimum ventilation section header, built in the header pattern described above.
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            'Minimun Vent Header
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Curtains_Minimun_Vent_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""
            dg_table.AddRow()


            'Sys_MinVent_Struct.Curtain1
            .Item(intTotalRows, 0) = Language.Item("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "1")
            ' The five yes/no rows below all read one bit field, Curtain. Bit 0 already yields 0
            ' or 1, so this row needs no division. For example, Curtain = 13 (binary 01101) gives
            ' "PP_Yes_No1".
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & (m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 1))
            .Item(intTotalRows, 2) = "Sys_MinVent_Struct.Curtain1"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)


            dg_table.AddRow()
            'Sys_MinVent_Struct.Curtain2
            .Item(intTotalRows, 0) = Language.Item("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "2")
            ' Masking with 2 leaves 0 or 2, and dividing by 2 brings it to 0 or 1. VB's / produces
            ' a Double, but 1.0 concatenates as "1", so the key is still "PP_Yes_No0" or
            ' "PP_Yes_No1". For Curtain = 13 this row shows the 0 entry.
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & (m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 2) / 2)
            .Item(intTotalRows, 2) = "Sys_MinVent_Struct.Curtain2"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            'Sys_MinVent_Struct.Curtain3
            .Item(intTotalRows, 0) = Language.Item("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "3")
            ' Bit 2, worked the same way. For Curtain = 13, 13 And 4 = 4, and 4 / 4 gives the 1
            ' entry.
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & (m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 4) / 4)
            .Item(intTotalRows, 2) = "Sys_MinVent_Struct.Curtain3"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            'Sys_MinVent_Struct.Curtain4
            .Item(intTotalRows, 0) = Language.Item("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "4")
            ' Bit 3. For Curtain = 13, 13 And 8 = 8, which gives the 1 entry.
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & (m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 8) / 8)
            .Item(intTotalRows, 2) = "Sys_MinVent_Struct.Curtain4"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)

            ' The column 2 keys Curtain1 to Curtain4 differ from the shared label key, whose "#"
            ' is replaced with the curtain number. The key, not the label, tells the rows apart.
            dg_table.AddRow()
            'Sys_MinVent_Struct.Tunnel
            .Item(intTotalRows, 0) = Language.Item("Sys_MinVent_Struct.Tunnel")
            ' The tunnel row reads bit 4 (mask 16) of the same Curtain field, not a separate
            ' member. For Curtain = 13, 13 And 16 = 0, which gives "PP_Yes_No0".
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & (m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 16) / 16)
            .Item(intTotalRows, 2) = "Sys_MinVent_Struct.Tunnel"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)

            'Temperature and timer paramters
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            ' Here the header index is recorded before AddRow, unlike most later headers. Either
            ' order stores the same intTotalRows value.
            dg_table.AddRow()
            'headers
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Temp_And_Timer_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Min_Temp_Fan_in_tunnel_house
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_TempCurve_Struct.Min_Tun_Fan_On")
            ' This minimum tunnel fan temperature is shown raw, without TempToView or DiffToView,
            ' and is not registered as a decimal row.
            .Item(intTotalRows, 1) = m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On
            .Item(intTotalRows, 2) = "Sys_TempCurve_Struct.Min_Tun_Fan_On"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            dg_table.AddRow()
            'Tunnel Exit Delay
            .Item(intTotalRows, 0) = Language.Item("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            .Item(intTotalRows, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay
            .Item(intTotalRows, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'System Tempreture differance
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_TempCurve_Struct.Non_Brood_diff")
            ' Non-brood difference uses the DiffToView conversion and the decimal registration,
            ' like the other difference rows.
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff)
            .Item(intTotalRows, 2) = "Sys_TempCurve_Struct.Non_Brood_diff"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Stir Fan Header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            'headers
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Stir_Fan_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Stir Dev
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StirFan_Struct.Stir_Dev")
            .Item(intTotalRows, 1) = m_objSys_StirFan.m_structSetStirFan.Stir_Dev
            .Item(intTotalRows, 2) = "Sys_StirFan_Struct.Stir_Dev"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Stir Duration
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StirFan_Struct.stir_Duration")
            .Item(intTotalRows, 1) = m_objSys_StirFan.m_structSetStirFan.stir_Duration
            .Item(intTotalRows, 2) = "Sys_StirFan_Struct.stir_Duration"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Stir Flag
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_StirFan_Struct.StirFlag")
            ' The stop/continue flag uses the "PP_Stop_Cont" prefix for both the lookup and the
            ' combo registration.
            .Item(intTotalRows, 1) = Language.Item("PP_Stop_Cont" & m_objSys_StirFan.m_structSetStirFan.StirFlag)
            .Item(intTotalRows, 2) = "Sys_StirFan_Struct.StirFlag"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Stop_Cont", combo_rows)

            'radiant header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Radiant_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'High_rad_diff
            dg_table.AddRow()
            ' The label and key use High_Rad_Diff_ForStandard while the value comes from
            ' High_Rad_Diff. Column 2 does not have to match the structure member name.
            .Item(intTotalRows, 0) = Language.Item("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
            .Item(intTotalRows, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Ignition_rad_time
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            .Item(intTotalRows, 1) = m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
            .Item(intTotalRows, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Cooling Pad Header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Cool_Pad_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Cool_Temp_Hyst
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst)
            .Item(intTotalRows, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Cool_Hum_Hyst
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            ' Humidity hysteresis is written unconverted but still registered in Decimal_rows.
            ' Decimal registration and DiffToView conversion are chosen separately for each row.
            .Item(intTotalRows, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst
            .Item(intTotalRows, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Cool_Flush_Time
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Flush_Time")
            ' Flush time is stored as a number and shown as text through Utilities.FromNumToTime.
            ' The attic from and to times below use the same conversion.
            .Item(intTotalRows, 1) = Utilities.FromNumToTime(m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time)
            .Item(intTotalRows, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Cool_Flush_Duration
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Flush_Duration")
            .Item(intTotalRows, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration
            .Item(intTotalRows, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Cool PadDiff
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CoolPad_Struct.Cool_PadDiff")
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff)
            .Item(intTotalRows, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Curtains header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Curtains_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Curtain step size
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Step_Size")
            .Item(intTotalRows, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Step_Size
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Step_Size"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'Curtain Step
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Curtain_Step")
            .Item(intTotalRows, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Stage Delay
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Stage_Delay")
            .Item(intTotalRows, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Stage_Delay
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Stage_Delay"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'TR_Curt_Stop_Fan
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .Item(intTotalRows, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Curt_Stop_Fan
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            .Item(intTotalRows, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curt_Stop_Fan
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Curtain Lock
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.CurtRelayLock")
            ' The curtain relay lock is a yes/no combo built from the CurtRelayLock number.
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & m_objSys_VentAndCurtainLevels.m_structSysCurtain.CurtRelayLock)
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.CurtRelayLock"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)


            'Attic header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Attic_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Attic min outdoor temp
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' Attic minimum temperature goes through the base TempToView with False as its second
            ' argument, not DiffToView, and is registered as decimal.
            .Item(intTotalRows, 1) = MyBase.TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp, False)
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)
            'Attic From Time
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_From_Time")
            ' Key and label use Attic_From_Time while the member is AtticFromTime. The "To" row
            ' below follows the same split.
            .Item(intTotalRows, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime)
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Attic to time
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(intTotalRows, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime)
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Attic Stop Ventilation Fan
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")

            ' Same relay-code scheme as the second pressure fan. Zero keeps Relays.NONE, and a
            ' positive n becomes RADIANT16IGNITION + n before the language lookup.
            Dim atticStopFanCode As Relays = Relays.NONE
            If m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan > 0 Then
                atticStopFanCode = Relays.RADIANT16IGNITION
            End If
            atticStopFanCode += m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan

            .Item(intTotalRows, 1) = MyBase.GetRelayLanguageString(atticStopFanCode)
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"

            .Item(intTotalRows, 3) = intTotalRows
            ' Registered with the same "RelayCode_" prefix and number 30 as the other relay row.
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 30, "RelayCode_", combo_rows)

            'Max Temp For Attic
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            ' Uses the same TempToView call with False and the same decimal registration as the
            ' attic minimum temperature.
            .Item(intTotalRows, 1) = MyBase.TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic, False)
            .Item(intTotalRows, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Lights Setup header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Lights_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Sunrise
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.Sunrise")
            ' Light settings in this block are written raw. None is converted or registered as
            ' decimal.
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.Sunrise
            .Item(intTotalRows, 2) = "Sys_Light_Struct.Sunrise"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Sunset
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.Sunset")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.Sunset
            .Item(intTotalRows, 2) = "Sys_Light_Struct.Sunset"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)
            'SpikeDay
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.SpikeDay")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.SpikeDay
            .Item(intTotalRows, 2) = "Sys_Light_Struct.SpikeDay"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'SpikeCycle
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.SpikeCycle")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.SpikeCycle
            .Item(intTotalRows, 2) = "Sys_Light_Struct.SpikeCycle"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'SpikeTime
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.SpikeTime")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.SpikeTime
            .Item(intTotalRows, 2) = "Sys_Light_Struct.SpikeTime"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'SpikeAdd
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.SpikeAdd")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.SpikeAdd
            .Item(intTotalRows, 2) = "Sys_Light_Struct.SpikeAdd"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Signal
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.Signal")
            ' The signal relay number is adjusted before lookup. Zero is passed unchanged, and any
            ' non-zero value is shifted by 145, so a stored 2 becomes 147.
            Dim Signal As Short = m_objSys_Light.m_structSysLight.Signal
            If Signal <> 0 Then
                Signal += 145
            End If

            ' The adjusted Short is passed straight to GetRelayLanguageString, so zero and shifted
            ' values both resolve through the same base lookup.
            .Item(intTotalRows, 1) = MyBase.GetRelayLanguageString(Signal)
            .Item(intTotalRows, 2) = "Sys_Light_Struct.Signal"

            .Item(intTotalRows, 3) = intTotalRows
            ' Unlike the other relay rows, the signal combo is registered with its own key
            ' "Sys_Light_Struct.Signal" as the list prefix and 4 as the number.
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 4, "Sys_Light_Struct.Signal", combo_rows)

            'SignalBefore
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.SignalBefore")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.SignalBefore
            .Item(intTotalRows, 2) = "Sys_Light_Struct.SignalBefore"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'SignalDuring
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.SignalDuring")
            .Item(intTotalRows, 1) = m_objSys_Light.m_structSysLight.SignalDuring
            .Item(intTotalRows, 2) = "Sys_Light_Struct.SignalDuring"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Sensor
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Light_Struct.Sensor")
            Dim sensor As Short = m_objSys_Light.m_structSysLight.Sensor
            ' The light sensor setting is copied to a local Short and shown through the yes/no key
            ' scheme.
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & sensor)
            .Item(intTotalRows, 2) = "Sys_Light_Struct.Sensor"

            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)

            'Water and feed algorithim****************************************************************
            'water and feed Header
            dg_table.AddRow()
            ' Water and feed section header.
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_WaterAndFeed_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""


            'Feed Cycle Options
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_WaterAndFeed_Struct.FeedCycle")
            ' The display text is taken from FeedCycleOptions indexed by the stored FeedCycle, so
            ' FeedCycle must be a valid index into that collection.
            .Item(intTotalRows, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle)
            .Item(intTotalRows, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"

            .Item(intTotalRows, 3) = intTotalRows
            ' Feed cycle combo, registered with the "FeedCycle" prefix and the number 7.
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 7, "FeedCycle", combo_rows)


            'Feed Header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Feed_Header").ToString.ToUpper
            ' Feed header. The next row index is saved in StartRowToLockCell right after this, so
            ' it points at the first silo inventory row.
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'feed inventory list (scroll for all times that defined)
            StartRowToLockCell = intTotalRows

            'Get number of feed to handle
            For i As Integer = 0 To m_intNumberOfSilos - 1
                ' One row per silo, m_intNumberOfSilos in total. With zero silos the loop does not
                ' run, and StartRowToLockCell then points at the Active Silo row instead.
                dg_table.AddRow()
                ' The shared label has "#" replaced with the 1-based silo number, so index 0 is
                ' shown as silo 1.
                .Item(intTotalRows, 0) = Language.Item("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (i + 1).ToString)
                ' The inventory value is formatted with "{0:0}", which rounds to a whole number.
                ' m_snlArrayFeedInventory must hold at least m_intNumberOfSilos entries.
                .Item(intTotalRows, 1) = String.Format("{0:0}", m_snlArrayFeedInventory(i))
                ' The key gets the 1-based silo number appended, for example
                ' "Sys_FeedInv_Struct.Total_Feed_In_Bin1" for the first silo.
                .Item(intTotalRows, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
                .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)
            Next

            'Active Silo
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_FeedInv_Struct.Active_Silo")
            ' The active feeder text is indexed by ActiveFeedBin, so that value must be a valid
            ' index into m_strListActiveFeeder.
            .Item(intTotalRows, 1) = m_strListActiveFeeder(m_objActiveSilo.ActiveFeedBin)
            .Item(intTotalRows, 2) = "Sys_FeedInv_Struct.Active_Silo"

            .Item(intTotalRows, 3) = intTotalRows
            ' The active silo combo is sized by m_intNumberOfSilos, so its registration changes
            ' with the silo count.
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)

            'Emergency Header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Emergency_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Back_High_Diff
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.Back_High_Diff")
            ' The two emergency backup differences use DiffToView and decimal registration. The
            ' minimum ventilation on/off values below are raw.
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Backup_Low_Diff
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.Backup_Low_Diff")
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'MV_Day_1_On
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_1_On")
            ' Day 1 and day 50 minimum ventilation on/off values are written as stored.
            .Item(intTotalRows, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'MV_Day_1_Off
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_1_Off")
            .Item(intTotalRows, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'MV_Day_50_On
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_50_On")
            .Item(intTotalRows, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


            'MV_Day_50_Off
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_50_Off")
            .Item(intTotalRows, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Fans_Delay
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_EmergencySet_Struct.Fans_Delay")
            .Item(intTotalRows, 1) = m_objSys_EmergencySet.m_structEmergency.Fans_Delay
            .Item(intTotalRows, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'Alarm header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            ' Alarm section header.
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Alarm_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'Advanced Alarm
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_Alarm_Setting_Struct.Advanced")
            ' The "advanced" yes/no row is driven by AlarmMode, so the key scheme assumes
            ' AlarmMode holds a value with a matching "PP_Yes_No" entry.
            .Item(intTotalRows, 1) = Language.Item("PP_Yes_No" & m_objSys_Alarm_Setting.AlarmMode)
            .Item(intTotalRows, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            .Item(intTotalRows, 3) = intTotalRows
            Utilities.define_grid_cell_combo(Utilities.increase(intTotalRows), 1, "PP_Yes_No", combo_rows)


            'Foggers header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_Fogger_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'STD Band 
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_STDFoggers_struct.m_floatBand")
            ' The fogger band is written as stored, without DiffToView, but is registered as
            ' decimal.
            .Item(intTotalRows, 1) = m_objSys_STDFoggers.m_floatBand
            .Item(intTotalRows, 2) = "Sys_STDFoggers_struct.m_floatBand"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'System Variable speed header
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(intHeaderCount), intTotalRows)
            .Item(intTotalRows, 0) = Language.Item("Sys_Param_V_Speed_Header").ToString.ToUpper
            .Item(Utilities.increase(intTotalRows), 1) = ""

            'MV_Off
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_SpeedFan_struct.MV_Off")
            ' MV_Off is treated as a difference value: converted with DiffToView and registered as
            ' decimal.
            .Item(intTotalRows, 1) = MyBase.DiffToView(m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Off)
            .Item(intTotalRows, 2) = "Sys_SpeedFan_struct.MV_Off"
            Decimal_rows.Insert(Utilities.increase(intDecimalrows), intTotalRows)
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)

            'MV_Day
            dg_table.AddRow()
            .Item(intTotalRows, 0) = Language.Item("Sys_SpeedFan_struct.MV_Day")
            ' MV_Day is written raw and is the last data row.
            .Item(intTotalRows, 1) = m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Day
            .Item(intTotalRows, 2) = "Sys_SpeedFan_struct.MV_Day"
            .Item(intTotalRows, 3) = Utilities.increase(intTotalRows)


        End With
        ' After the last advance, intTotalRows equals the number of rows written. It is stored in
        ' m_intTableTotalRows as the table's row count.
        m_intTableTotalRows = intTotalRows
    End Sub
End Class
