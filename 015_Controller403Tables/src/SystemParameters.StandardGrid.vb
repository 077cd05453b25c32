' Fills a four-column parameter grid, one row at a time, with the controller's system settings in
' a fixed order of sections: temperature curve, pressure, minimum-vent curtains, temperature and
' timers, stir fan, radiant heaters, cool pad, curtains, attic, lights, water and feed, feed
' inventory, emergency and alarm. Each data row holds a localized label in column 0, a display
' value in column 1, a key string in column 2 and the row's own index in column 3. While the rows
' are built, their indexes are also recorded in the class's header_rows_list, Decimal_rows and
' combo_rows lists. At the end the first feed-silo row and the total row count are stored in
' StartRowToLockCell and m_intTableTotalRows. Values are read from the class's m_objSys_* objects
' and turned into display text through DiffToView, TempToView, Utilities.FromNumToTime, language
' lookups and relay-name lookups.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable

    ''' <summary>
    ''' Rows are added strictly in display order. current_row is the index of the row being filled,
    ''' and it changes only through the Utilities.increase calls, one per row. Inserting, removing
    ''' or reordering a block therefore shifts every later index written to column 3 and to the row
    ''' lists. Neither dg_table nor the row lists are cleared here, and writing starts at row 0
    ''' right after the first AddRow, so the method expects an empty grid.
    ''' </summary>
    Public Overridable Sub UpdateDataGridVerStandard(ByRef dg_table As DalnoMex.datagridTable)
        Dim icnt As Integer = 0
        ' Index of the row being filled. Because it starts at 0 and moves once per row, after the
        ' last row it equals the number of rows built.
        Dim current_row As Integer = 0
        ' Position in header_rows_list for the next header row index. It is advanced only when a
        ' section header is recorded.
        Dim icnt_c As Integer = 0
        ' Position in Decimal_rows for the next decimal row index. It is advanced only for rows
        ' whose values are recorded as decimal.
        Dim icnt_d As Integer = 0

        With dg_table
            ' The first header index is recorded before its row is added. AddRow cannot change the
            ' local current_row, so the value stored is still 0, the header's own row.
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)

            dg_table.AddRow()
            ' Header rows show the upper-cased localized caption. This first header leaves column
            ' 1 unset and advances current_row in the same write, unlike the later headers, which
            ' finish on an empty column-1 write.
            dg_table(Utilities.increase(current_row), 0) = Language("Sys_Param_Temp_Curve_Header").ToString.ToUpper

            dg_table.AddRow()
            ' Value rows share one shape: label from the language table, value in column 1, and in
            ' column 2 the same key string that was used for the label lookup.
            dg_table(current_row, 0) = Language("Sys_TempCurve_Struct.Offset")
            dg_table(current_row, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
            dg_table(current_row, 2) = "Sys_TempCurve_Struct.Offset"
            ' Decimal_rows.Insert runs before the increase in the column-3 write, so it records
            ' the row being filled. If it were moved after that line, it would record the next row
            ' instead.
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_TempCurve_Struct.Reminder")
            ' Converted with DiffToView like Offset, and registered in Decimal_rows the same way.
            dg_table(current_row, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
            dg_table(current_row, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            ' pressure
            dg_table.AddRow()
            ' From here on, headers are recorded after AddRow. The index is the same either way,
            ' because AddRow leaves current_row alone.
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Pressuer_Header").ToString.ToUpper
            ' The empty column-1 write is where the header row advances current_row, so the label
            ' of the next block lands on a fresh row.
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
            ' Written raw, with no unit conversion and no entry in Decimal_rows.
            dg_table(current_row, 1) = m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press")
            ' The yes/no lookup appends the numeric setting to the key prefix. A Tunnel_press of 1
            ' looks up "PP_Yes_No1" and a Tunnel_press of 0 looks up "PP_Yes_No0".
            dg_table(current_row, 1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
            ' Combo rows write column 3 with the plain current_row and move the increase into the
            ' define_grid_cell_combo call. The combo is then defined for this row, and current_row
            ' still advances exactly once.
            dg_table(current_row, 3) = current_row
            ' combo_rows is handed to the call together with the row's list prefix, here
            ' "PP_Yes_No".
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
            dg_table(current_row, 1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.SideVent")
            ' Uses its own list prefix, "PP_Min_Vent_Press_Combo", so the stored value picks one
            ' entry from that list instead of the yes/no list.
            dg_table(current_row, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSys_StaticPressure.m_structSysPressure.SideVent)
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.SideVent"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Min_Vent_Press_Combo", combo_rows)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
            ' PressEmergencyDelay, EmergecyOpen, STD_MinTunLevel and TR_Start_Fan are all plain
            ' numeric rows, written raw with an increase on column 3.
            dg_table(current_row, 1) = m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
            dg_table(current_row, 1) = m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.STD_MinTunLevel")
            dg_table(current_row, 1) = m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.STD_MinTunLevel"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.TR_Start_Fan")
            dg_table(current_row, 1) = m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.TR_Start_Fan"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.Motor")
            ' Motor uses the "PP_Slow_Fast" list, so a stored value of 1 looks up "PP_Slow_Fast1".
            dg_table(current_row, 1) = Language("PP_Slow_Fast" & m_objSys_StaticPressure.m_structSysPressure.Motor)
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.Motor"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Slow_Fast", combo_rows)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            ' Written raw like the other numeric pressure settings.
            dg_table(current_row, 1) = m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StaticPressure_Struct.SecondPressureFan")
            ' A relay setting is turned into a Relays value before its name is looked up. Zero
            ' stays Relays.NONE. Any positive value is added to Relays.RADIANT16IGNITION, so a
            ' stored 3 becomes RADIANT16IGNITION + 3. A negative value gets no offset and is added
            ' to NONE.
            Dim nValue As Relays = Relays.NONE
            If m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan > 0 Then
                nValue = Relays.RADIANT16IGNITION
            End If
            nValue += m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan

            ' GetRelayLanguageString supplies the display name for the combined Relays value.
            dg_table(current_row, 1) = GetRelayLanguageString(nValue)
            dg_table(current_row, 2) = "Sys_StaticPressure_Struct.SecondPressureFan"
            dg_table(current_row, 3) = current_row
            ' Relay rows use the "RelayCode_" prefix with 30 as the numeric argument, unlike the 1
            ' passed for the two-choice lists.
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 30, "RelayCode_", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Curtains_Minimun_Vent_Header").ToString.ToUpper
            ' Closes the minimum-vent header row in the same way as the pressure header.
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            ' One label key serves all four curtains: "#" is replaced with the curtain number,
            ' while the column-2 key gets the number appended, for example
            ' "Sys_MinVent_Struct.Curtain1".
            dg_table(current_row, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "1")
            ' Curtain is a bit mask. Bit &H1 is curtain 1, &H2 curtain 2, &H4 curtain 3, &H8
            ' curtain 4 and &H10 the tunnel. Masking and then dividing by the bit's value gives 0
            ' or 1. For example, Curtain = 5 (binary 00101) shows yes for curtains 1 and 3 and no
            ' for curtains 2, 4 and the tunnel.
            dg_table(current_row, 1) = Language("PP_Yes_No" & (m_objSys_MinimumVentTimer.m_structMinVent.Curtain And &H1))
            dg_table(current_row, 2) = "Sys_MinVent_Struct.Curtain1"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "2")
            ' The / operator does floating division, so the result is the Double 0 or 1. It still
            ' concatenates as "0" or "1", which gives the same keys as the plain And &H1 used for
            ' curtain 1.
            dg_table(current_row, 1) = Language("PP_Yes_No" & ((m_objSys_MinimumVentTimer.m_structMinVent.Curtain And &H2) / 2))
            dg_table(current_row, 2) = "Sys_MinVent_Struct.Curtain2"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "3")
            ' (5 And &H4) / 4 = 1, so with Curtain = 5 this row looks up "PP_Yes_No1".
            dg_table(current_row, 1) = Language("PP_Yes_No" & ((m_objSys_MinimumVentTimer.m_structMinVent.Curtain And &H4) / 4))
            dg_table(current_row, 2) = "Sys_MinVent_Struct.Curtain3"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "4")
            ' Bit &H8 divided by 8 gives curtain 4's 0 or 1.
            dg_table(current_row, 1) = Language("PP_Yes_No" & ((m_objSys_MinimumVentTimer.m_structMinVent.Curtain And &H8) / 8))
            dg_table(current_row, 2) = "Sys_MinVent_Struct.Curtain4"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_MinVent_Struct.Tunnel")
            ' The tunnel flag is not a separate field. It is the fifth bit (&H10, divided by 16)
            ' of the same Curtain mask.
            dg_table(current_row, 1) = Language("PP_Yes_No" & ((m_objSys_MinimumVentTimer.m_structMinVent.Curtain And &H10) / 16))
            dg_table(current_row, 2) = "Sys_MinVent_Struct.Tunnel"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            ' second part
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Param_Temp_And_Timer_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")
            ' Min_Tun_Fan_On comes from the temperature-curve object and Tunnel_Exit_Delay from
            ' the ventilation-levels object. Both are raw numeric rows under the same header.
            dg_table(current_row, 1) = m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On
            dg_table(current_row, 2) = "Sys_TempCurve_Struct.Min_Tun_Fan_On"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            dg_table(current_row, 1) = m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay
            dg_table(current_row, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_TempCurve_Struct.Non_Brood_diff")
            ' A temperature difference, so it goes through DiffToView and is registered in
            ' Decimal_rows before current_row moves.
            dg_table(current_row, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff)
            dg_table(current_row, 2) = "Sys_TempCurve_Struct.Non_Brood_diff"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Stir_Fan_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StirFan_Struct.Stir_Dev")
            ' Stir-fan values are written raw. Only StirFlag below is a combo.
            dg_table(current_row, 1) = m_objSys_StirFan.m_structSetStirFan.Stir_Dev
            dg_table(current_row, 2) = "Sys_StirFan_Struct.Stir_Dev"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StirFan_Struct.stir_Duration")
            dg_table(current_row, 1) = m_objSys_StirFan.m_structSetStirFan.stir_Duration
            dg_table(current_row, 2) = "Sys_StirFan_Struct.stir_Duration"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_StirFan_Struct.StirFlag")
            ' StirFlag uses the "PP_Stop_Cont" list, so a stored 0 looks up "PP_Stop_Cont0".
            dg_table(current_row, 1) = Language("PP_Stop_Cont" & m_objSys_StirFan.m_structSetStirFan.StirFlag)
            dg_table(current_row, 2) = "Sys_StirFan_Struct.StirFlag"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Stop_Cont", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Radiant_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")
            ' The label and column-2 key use the name High_Rad_Diff_ForStandard, while the value
            ' is read from the High_Rad_Diff field. The key text therefore does not match the
            ' struct field name.
            dg_table(current_row, 1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
            dg_table(current_row, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            ' Ignition time is written raw, with no decimal registration.
            dg_table(current_row, 1) = m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
            dg_table(current_row, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Cool_Pad_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            ' Hysteresis goes through DiffToView and is registered as a decimal row.
            dg_table(current_row, 1) = DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst)
            dg_table(current_row, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            dg_table(current_row, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst
            dg_table(current_row, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            ' The flush time is stored as a number and shown through Utilities.FromNumToTime. The
            ' attic start and end times below use the same conversion.
            dg_table(current_row, 1) = Utilities.FromNumToTime(m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time)
            dg_table(current_row, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
            dg_table(current_row, 1) = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration
            dg_table(current_row, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            dg_table(current_row, 3) = Utilities.increase(current_row)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
            ' The pad difference goes through DiffToView and is registered in Decimal_rows.
            dg_table(current_row, 1) = DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff)
            dg_table(current_row, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Curtains_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
            ' Curtain setup values come from m_objSys_VentAndCurtainLevels.m_structSysCurtain and
            ' are written raw, up to the CurtRelayLock combo.
            dg_table(current_row, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Step_Size
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Step_Size"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            dg_table(current_row, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
            dg_table(current_row, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Stage_Delay
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Stage_Delay"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            dg_table(current_row, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            dg_table(current_row, 3) = Utilities.increase(current_row)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            dg_table(current_row, 1) = m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curt_Stop_Fan
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
            ' CurtRelayLock is shown as yes or no by appending its value to "PP_Yes_No".
            dg_table(current_row, 1) = Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.m_structSysCurtain.CurtRelayLock)
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.CurtRelayLock"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' Attic temperatures are absolute values, so they go through TempToView (second
            ' argument False) rather than DiffToView, and they are still registered as decimal
            ' rows.
            dg_table(current_row, 1) = TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp, False)
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            ' The key in column 2 is "Attic_From_Time", while the field read is AtticFromTime.
            dg_table(current_row, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime)
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            dg_table(current_row, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime)
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            dg_table(current_row, 3) = Utilities.increase(current_row)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")

            ' nValue is reused from the pressure section. The same rule applies: zero stays NONE,
            ' and a positive Attic_Stop_Fan is added to RADIANT16IGNITION.
            nValue = Relays.NONE
            If m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan > 0 Then
                nValue = Relays.RADIANT16IGNITION
            End If
            nValue += m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan

            dg_table(current_row, 1) = GetRelayLanguageString(nValue)
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"
            dg_table(current_row, 3) = current_row
            ' This uses the same relay combo shape as SecondPressureFan: the "RelayCode_" prefix
            ' with 30.
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 30, "RelayCode_", combo_rows)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            ' MaxTempForAttic uses the same TempToView conversion and decimal registration as
            ' AtticMinTemp.
            dg_table(current_row, 1) = TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic, False)
            dg_table(current_row, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Lights_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.Sunrise")
            ' Light settings from Sunrise to SpikeAdd are written raw, one numeric row each.
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.Sunrise
            dg_table(current_row, 2) = "Sys_Light_Struct.Sunrise"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.Sunset")
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.Sunset
            dg_table(current_row, 2) = "Sys_Light_Struct.Sunset"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.SpikeDay")
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.SpikeDay
            dg_table(current_row, 2) = "Sys_Light_Struct.SpikeDay"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.SpikeCycle")
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.SpikeCycle
            dg_table(current_row, 2) = "Sys_Light_Struct.SpikeCycle"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.SpikeTime")
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.SpikeTime
            dg_table(current_row, 2) = "Sys_Light_Struct.SpikeTime"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.SpikeAdd")
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.SpikeAdd
            dg_table(current_row, 2) = "Sys_Light_Struct.SpikeAdd"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.Signal")
            ' Signal is copied into a Short. The If treats any nonzero value as True, so zero is
            ' passed to GetRelayLanguageString unchanged and every other value, negatives
            ' included, is shifted by 145 first. For example, Signal = 2 gives index 147.
            Dim idxTemp As Short = m_objSys_Light.m_structSysLight.Signal
            If idxTemp Then idxTemp += 145
            dg_table(current_row, 1) = GetRelayLanguageString(idxTemp)
            dg_table(current_row, 2) = "Sys_Light_Struct.Signal"
            dg_table(current_row, 3) = current_row
            ' The signal combo uses "Sys_Light_Struct.Signal" as its list prefix with 4 as the
            ' numeric argument.
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 4, "Sys_Light_Struct.Signal", combo_rows)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.SignalBefore")
            ' SignalBefore and SignalDuring are raw numeric rows that follow the signal selector.
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.SignalBefore
            dg_table(current_row, 2) = "Sys_Light_Struct.SignalBefore"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.SignalDuring")
            dg_table(current_row, 1) = m_objSys_Light.m_structSysLight.SignalDuring
            dg_table(current_row, 2) = "Sys_Light_Struct.SignalDuring"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Light_Struct.Sensor")
            ' idxTemp is reused to hold Sensor, which is shown through the yes/no list.
            idxTemp = m_objSys_Light.m_structSysLight.Sensor
            dg_table(current_row, 1) = Language("PP_Yes_No" & idxTemp)
            dg_table(current_row, 2) = "Sys_Light_Struct.Sensor"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_WaterAndFeed_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_WaterAndFeed_Struct.FeedCycle")
            ' Column 1 shows the entry of FeedCycleOptions at the position given by FeedCycle, and
            ' the combo prefix is "FeedCycle" with 7.
            dg_table(current_row, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle)
            dg_table(current_row, 2) = "Sys_WaterAndFeed_Struct.FeedCycle"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 7, "FeedCycle", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Feed_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            ' Recorded before the silo loop, so it is the index of the first silo row. With zero
            ' silos the loop adds nothing, and this index falls on the Active_Silo row instead.
            StartRowToLockCell = current_row
            ' One row per silo. The label's "#" gets i + 1 and the key gets i + 1 appended, so
            ' silo index 0 becomes "Sys_FeedInv_Struct.Total_Feed_In_Bin1".
            For i As Integer = 0 To m_intNumberOfSilos - 1
                dg_table.AddRow()
                dg_table(current_row, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (i + 1).ToString)
                ' The format "{0:0}" drops the fraction by rounding, so a converted weight of 12.6
                ' is shown as "13".
                dg_table(current_row, 1) = String.Format("{0:0}", WeightToViewNoFormat(m_snlArrayFeedInventory(i)))
                dg_table(current_row, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString
                dg_table(current_row, 3) = Utilities.increase(current_row)
            Next i

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
            ' The active silo is shown as the m_strListActiveFeeder entry at position
            ' CInt(ActiveFeedBin).
            dg_table(current_row, 1) = m_strListActiveFeeder(CInt(m_objActiveSilo.ActiveFeedBin))
            dg_table(current_row, 2) = "Sys_FeedInv_Struct.Active_Silo"
            dg_table(current_row, 3) = current_row
            ' Unlike the fixed-size lists, this combo's numeric argument follows
            ' m_intNumberOfSilos.
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Emergency_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
            ' Both backup differences go through DiffToView and are registered in Decimal_rows.
            dg_table(current_row, 1) = DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
            dg_table(current_row, 1) = DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(Utilities.increase(icnt_d), current_row)
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
            ' The minimum-ventilation day settings and Fans_Delay are written raw.
            dg_table(current_row, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
            dg_table(current_row, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
            dg_table(current_row, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
            dg_table(current_row, 3) = Utilities.increase(current_row)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
            dg_table(current_row, 1) = m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
            dg_table(current_row, 3) = Utilities.increase(current_row)


            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
            dg_table(current_row, 1) = m_objSys_EmergencySet.m_structEmergency.Fans_Delay
            dg_table(current_row, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            dg_table(current_row, 3) = Utilities.increase(current_row)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(icnt_c), current_row)
            dg_table(current_row, 0) = Language("Sys_Param_Alarm_Header").ToString.ToUpper
            dg_table(Utilities.increase(current_row), 1) = ""

            dg_table.AddRow()
            dg_table(current_row, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
            ' The "Advanced" row shows AlarmMode through the yes/no list, so AlarmMode = 1 looks
            ' up "PP_Yes_No1".
            dg_table(current_row, 1) = Language("PP_Yes_No" & m_objSys_Alarm_Setting.AlarmMode)
            dg_table(current_row, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            dg_table(current_row, 3) = current_row
            Utilities.define_grid_cell_combo(Utilities.increase(current_row), 1, "PP_Yes_No", combo_rows)

            ' Every row advanced current_row once, starting from 0, so this stores the number of
            ' rows just built.
            m_intTableTotalRows = current_row
        End With

    End Sub
End Class
