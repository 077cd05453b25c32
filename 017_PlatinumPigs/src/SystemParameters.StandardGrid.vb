' Builds the standard-variant system-parameters table by filling the grid passed in, row by row,
' from the setting objects this class holds, such as the pressure, curtain, cool pad, feed and
' emergency settings. The grid is split into sections. Each section opens with an upper-cased
' localized header row whose index goes into header_rows_list, followed by parameter rows that
' carry a label, a display value, a field key and the row's own index. Coded settings are shown as
' localized text and registered as combo cells in combo_rows, and rows holding fractional values
' are listed in Decimal_rows. One running row counter ties each AddRow to the cells written after
' it, and its final value is stored in m_intTableTotalRows.
Partial Public Class SystemParameters
    Inherits [Controller_406_Tables].SystemParameters



    ''' <summary>
    ''' Cells are addressed from index 0 upward in step with each AddRow, so the layout assumes
    ''' dg_table holds no rows on entry.
    ''' </summary>
    Public Overrides Sub UpdateDataGridVerStandard(ByRef dg_table As DalnoMex.datagridTable)


        ' Index of the grid row being filled. Each row's last write passes it through increase,
        ' which moves it on to the following row, so once the method ends it equals the number of
        ' rows written.
        Dim int_row_number As Integer = 0
        ' Position in header_rows_list where the next section header's row index is inserted. It
        ' starts at 0, so the headers are listed in the order they appear in the grid.
        Dim int_HeaderRow As Integer = 0
        ' Plays the same role for Decimal_rows: the position where the next index of a row with a
        ' fractional value is inserted.
        Dim int_DecimalRow As Integer = 0
        ' Scratch value for the two relay rows. It is built from a stored number plus an offset
        ' and then turned into display text by GetRelayLanguageString.
        Dim int_Relay_code As Controller_405_Tables.modConsts.Relays
        'Temp Curve 
        With dg_table
            ' The header's index is recorded before its row is added, which works because the
            ' counter has not moved yet. Later sections record it after AddRow, with the same
            ' result.
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table.AddRow()
            ' Header rows fill only the label column and leave the field key and index columns
            ' unset, so they carry no setting. Here the label write advances the counter; in later
            ' sections an empty write to column 1 does that.
            dg_table(DalnoMex.Utilities.increase(int_row_number), 0) = Language("Sys_Param_Temp_Curve_Header").ToString.ToUpper
            dg_table.AddRow()
            ' Parameter row layout: column 0 is the localized label, column 1 the display value,
            ' column 2 the field key naming which struct member the row shows, and column 3 the
            ' row's own index.
            dg_table(int_row_number, 0) = Language("Sys_TempCurve_Struct.Offset")
            ' Offset goes through DiffToView rather than being shown as stored, and its row is
            ' also listed in Decimal_rows just below.
            dg_table(int_row_number, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
            dg_table(int_row_number, 2) = "Sys_TempCurve_Struct.Offset"
            ' This is recorded before the counter advances, so the index stored is this row's and
            ' not the next one.
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            ' The value written here is the row's index, and the same call then advances the
            ' counter, so the next AddRow is filled at the following index.
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_TempCurve_Struct.Reminder")
            dg_table(int_row_number, 1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
            dg_table(int_row_number, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            'introduction pressure

            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Pressuer_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()


            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
            ' Plain numeric settings like this one are written as stored, with no conversion and
            ' no entry in Decimal_rows.
            dg_table(int_row_number, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press")
            ' A coded value is displayed by appending the stored number to a key prefix and
            ' looking that key up. For example, Tunnel_press 1 looks up "PP_Yes_No1" and 0 looks
            ' up "PP_Yes_No0".
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & Me.m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
            ' For combo rows the index is written without advancing, because the advance happens
            ' in the define_grid_cell_combo call that follows.
            dg_table(int_row_number, 3) = int_row_number
            ' Registers column 1 of this row in combo_rows under the same "PP_Yes_No" prefix used
            ' to build the shown text, and its increase call moves the counter to the next row.
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & Me.m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.SideVent")
            ' This row follows the same pattern with its own prefix, "PP_Min_Vent_Press_Combo".
            ' The prefix given to define_grid_cell_combo is kept equal to the one used for the
            ' displayed text.
            dg_table(int_row_number, 1) = Language("PP_Min_Vent_Press_Combo" & Me.m_objSys_StaticPressure.m_structSysPressure.SideVent)
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.SideVent"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Min_Vent_Press_Combo", combo_rows, Nothing, Nothing)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
            dg_table(int_row_number, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
            dg_table(int_row_number, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.STD_MinTunLevel")
            dg_table(int_row_number, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.STD_MinTunLevel"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.TR_Start_Fan")
            dg_table(int_row_number, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.TR_Start_Fan"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.Motor")
            ' Motor uses the "PP_Slow_Fast" key family, so a stored 1 looks up "PP_Slow_Fast1".
            dg_table(int_row_number, 1) = Language("PP_Slow_Fast" & Me.m_objSys_StaticPressure.m_structSysPressure.Motor)
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.Motor"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Slow_Fast", combo_rows, Nothing, Nothing)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            dg_table(int_row_number, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StaticPressure_Struct.SecondPressureFan")
            ' Reset for each relay row so that a code from an earlier row cannot carry over.
            int_Relay_code = 0
            ' A positive stored value gets 64 added before lookup, while 0 stays 0. For example, a
            ' stored 3 becomes 64 + 3 = 67. A negative stored value is not offset and is passed on
            ' as it is.
            If Me.m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan > 0 Then int_Relay_code = CType(64, Controller_405_Tables.modConsts.Relays)
            int_Relay_code += Me.m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
            ' GetRelayLanguageString receives the offset code, so a stored 3 displays the text for
            ' 67.
            dg_table(int_row_number, 1) = GetRelayLanguageString(int_Relay_code)
            dg_table(int_row_number, 2) = "Sys_StaticPressure_Struct.SecondPressureFan"
            dg_table(int_row_number, 3) = int_row_number
            ' The relay combo is registered with 30 as the second argument and the "RelayCode_"
            ' prefix, where the yes/no rows pass 1.
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 30, "RelayCode_", combo_rows, Nothing, Nothing)


            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Curtains_Minimun_Vent_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()
            ' One localized label serves all four curtain rows, with its "#" placeholder replaced
            ' by the curtain number.
            dg_table(int_row_number, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "1")
            ' The four curtain rows and the tunnel row below all read bits of the single Curtain
            ' field. Bit 1 is used directly because And 1 already yields 0 or 1.
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & (Me.m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 1))
            ' The field key gets the curtain number appended because every curtain row reads the
            ' same struct member, so the key is what tells the rows apart.
            dg_table(int_row_number, 2) = "Sys_MinVent_Struct.Curtain1"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "2")
            ' Masking with 2 gives 0 or 2, and dividing by 2 turns that into 0 or 1; the Double
            ' result concatenates as "0" or "1". For example, Curtain = 21 (bits 1, 4 and 16 set)
            ' gives yes-key 1 for curtains 1 and 3 and for the tunnel row, and 0 for curtains 2
            ' and 4.
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & (Me.m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 2) / 2)
            dg_table(int_row_number, 2) = "Sys_MinVent_Struct.Curtain2"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "3")
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & (Me.m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 4) / 4)
            dg_table(int_row_number, 2) = "Sys_MinVent_Struct.Curtain3"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "4")
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & (Me.m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 8) / 8)
            dg_table(int_row_number, 2) = "Sys_MinVent_Struct.Curtain4"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_MinVent_Struct.Tunnel")
            ' The tunnel row reads bit 16 of the same Curtain field rather than a separate member,
            ' and its key has no number suffix.
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & (Me.m_objSys_MinimumVentTimer.m_structMinVent.Curtain And 16) / 16)
            dg_table(int_row_number, 2) = "Sys_MinVent_Struct.Tunnel"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)


            'temp_And_timer_headr
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_Param_Temp_And_Timer_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")
            ' This value is read from the temperature curve object even though it sits under the
            ' temperature and timer section.
            dg_table(int_row_number, 1) = Me.m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On
            dg_table(int_row_number, 2) = "Sys_TempCurve_Struct.Min_Tun_Fan_On"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            ' This is the only row in the table read from m_objSys_VentilationLevels.
            dg_table(int_row_number, 1) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay
            dg_table(int_row_number, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Stir_Fan_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StirFan_Struct.Stir_Dev")
            ' The stir fan values come from m_structSetStirFan and are shown as stored, except the
            ' flag below, which becomes a combo.
            dg_table(int_row_number, 1) = Me.m_objSys_StirFan.m_structSetStirFan.Stir_Dev
            dg_table(int_row_number, 2) = "Sys_StirFan_Struct.Stir_Dev"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StirFan_Struct.stir_Duration")
            dg_table(int_row_number, 1) = Me.m_objSys_StirFan.m_structSetStirFan.stir_Duration
            dg_table(int_row_number, 2) = "Sys_StirFan_Struct.stir_Duration"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_StirFan_Struct.StirFlag")
            ' The stir flag uses the "PP_Stop_Cont" key family, built from the stored number in
            ' the same way as the yes/no rows.
            dg_table(int_row_number, 1) = Language("PP_Stop_Cont" & Me.m_objSys_StirFan.m_structSetStirFan.StirFlag)
            dg_table(int_row_number, 2) = "Sys_StirFan_Struct.StirFlag"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Stop_Cont", combo_rows, Nothing, Nothing)


            'heater headers

            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Radiant_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()

            ' The label and field key both end in "_ForStandard" while the value comes from
            ' High_Rad_Diff, so the key in column 2 does not always match the struct member's
            ' name.
            dg_table(int_row_number, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")
            dg_table(int_row_number, 1) = DiffToView(Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
            dg_table(int_row_number, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            dg_table(int_row_number, 1) = Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
            dg_table(int_row_number, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            ' This AddRow creates the Cool Pad header row. The header index is recorded after it,
            ' before the label is written.
            dg_table.AddRow()



            'Heater headers

            'Cool Pad headers
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Cool_Pad_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()

            dg_table(int_row_number, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            dg_table(int_row_number, 1) = DiffToView(Me.m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst)
            dg_table(int_row_number, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            ' Shown as stored, without DiffToView, yet listed in Decimal_rows like the converted
            ' differentials around it.
            dg_table(int_row_number, 1) = Me.m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst
            dg_table(int_row_number, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            ' The stored number is passed through FromNumToTime so the cell shows time text
            ' instead of the raw value. The attic from and to times below are shown the same way.
            dg_table(int_row_number, 1) = DalnoMex.Utilities.FromNumToTime(Me.m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time)
            dg_table(int_row_number, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
            dg_table(int_row_number, 1) = Me.m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration
            dg_table(int_row_number, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
            dg_table(int_row_number, 1) = DiffToView(Me.m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff)
            dg_table(int_row_number, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            'End Cool pad headers

            'curtains Header

            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Curtains_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
            dg_table(int_row_number, 1) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Step_Size
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Step_Size"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            dg_table(int_row_number, 1) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
            dg_table(int_row_number, 1) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Stage_Delay
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Stage_Delay"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            dg_table(int_row_number, 1) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            dg_table(int_row_number, 1) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curt_Stop_Fan
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
            ' The curtain relay lock is shown as a yes/no key and registered as a "PP_Yes_No"
            ' combo like the other flags.
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.CurtRelayLock)
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.CurtRelayLock"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)


            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' Attic temperatures go through TempToView instead of DiffToView and are listed as
            ' decimal rows.
            dg_table(int_row_number, 1) = TempToView(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp, False)
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            dg_table(int_row_number, 1) = DalnoMex.Utilities.FromNumToTime(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime)
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            dg_table(int_row_number, 1) = DalnoMex.Utilities.FromNumToTime(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime)
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")
            int_Relay_code = 0
            ' Attic_Stop_Fan follows the same 64-offset rule as the second pressure fan, with the
            ' same 30-argument "RelayCode_" combo.
            If Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan > 0 Then int_Relay_code = CType(64, Controller_405_Tables.modConsts.Relays)
            int_Relay_code += Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan
            dg_table(int_row_number, 1) = GetRelayLanguageString(int_Relay_code)
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 30, "RelayCode_", combo_rows, Nothing, Nothing)


            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            dg_table(int_row_number, 1) = TempToView(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic, False)
            dg_table(int_row_number, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)


            'end curtains header

            'Feeder header
            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Feed_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""

            ' Loops once per silo, over bins 0 to m_intNumberOfSilos - 1. With zero silos the
            ' range is 0 To -1 and no bin rows are written. m_snlArrayFeedInventory must hold at
            ' least that many entries.
            For feede_num As Integer = 0 To CInt(Me.m_intNumberOfSilos - 1)
                dg_table.AddRow()
                ' The label and key use the 1-based bin number, so loop index 1 shows as bin 2
                ' with key "Sys_FeedInv_Struct.Total_Feed_In_Bin2".
                dg_table(int_row_number, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (feede_num + 1).ToString)
                ' "{0:0}" formats the amount with no decimal places, so 1234.6 shows as "1235".
                ' These rows are not listed in Decimal_rows.
                dg_table(int_row_number, 1) = String.Format("{0:0}", Me.m_snlArrayFeedInventory(feede_num))
                dg_table(int_row_number, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (feede_num + 1).ToString
                dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)
            Next

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
            ' The active bin number indexes m_strListActiveFeeder directly, so it must be a valid
            ' index into that list.
            dg_table(int_row_number, 1) = m_strListActiveFeeder(Me.m_objActiveSilo.ActiveFeedBin)
            dg_table(int_row_number, 2) = "Sys_FeedInv_Struct.Active_Silo"
            dg_table(int_row_number, 3) = int_row_number
            ' The second argument here is the silo count rather than a fixed number, so it changes
            ' with m_intNumberOfSilos.
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), CInt(Me.m_intNumberOfSilos), "PP_ActiveFeedBin", combo_rows, Nothing, Nothing)


            'Emergency header
            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Emergency_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""
            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
            ' The two backup differentials go through DiffToView and are listed as decimal rows.
            ' The MV day values that follow are shown as stored.
            dg_table(int_row_number, 1) = DiffToView(Me.m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
            dg_table(int_row_number, 1) = DiffToView(Me.m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
            dg_table(int_row_number, 1) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
            dg_table(int_row_number, 1) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
            dg_table(int_row_number, 1) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
            dg_table(int_row_number, 1) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
            dg_table(int_row_number, 1) = Me.m_objSys_EmergencySet.m_structEmergency.Fans_Delay
            dg_table(int_row_number, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)


            'Alarm header
            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Alarm_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
            ' The alarm row reads AlarmMode straight from the alarm setting object, not from a
            ' struct, and shows it as a yes/no key.
            dg_table(int_row_number, 1) = Language("PP_Yes_No" & Me.m_objSys_Alarm_Setting.AlarmMode)
            dg_table(int_row_number, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            dg_table(int_row_number, 3) = int_row_number
            DalnoMex.Utilities.define_grid_cell_combo(DalnoMex.Utilities.increase(int_row_number), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            ' Fogger title

            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_Fogger_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_STDFoggers_struct.m_floatBand")
            ' The fogger band is read from m_floatBand on the object itself and shown as stored,
            ' yet it is listed as a decimal row.
            dg_table(int_row_number, 1) = Me.m_objSys_STDFoggers.m_floatBand
            dg_table(int_row_number, 2) = "Sys_STDFoggers_struct.m_floatBand"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            'STD_VARIALBLE SPEED_Fan
            dg_table.AddRow()
            header_rows_list.Insert(DalnoMex.Utilities.increase(int_HeaderRow), int_row_number)
            dg_table(int_row_number, 0) = Language("Sys_Param_V_Speed_Header").ToString.ToUpper
            dg_table(DalnoMex.Utilities.increase(int_row_number), 1) = ""

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_SpeedFan_struct.MV_Off")
            ' MV_Off goes through DiffToView and is listed as a decimal row, while MV_Day below is
            ' shown as stored.
            dg_table(int_row_number, 1) = DiffToView(Me.m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Off)
            dg_table(int_row_number, 2) = "Sys_SpeedFan_struct.MV_Off"
            Decimal_rows.Insert(DalnoMex.Utilities.increase(int_DecimalRow), int_row_number)
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

            dg_table.AddRow()
            dg_table(int_row_number, 0) = Language("Sys_SpeedFan_struct.MV_Day")
            dg_table(int_row_number, 1) = Me.m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Day
            dg_table(int_row_number, 2) = "Sys_SpeedFan_struct.MV_Day"
            dg_table(int_row_number, 3) = DalnoMex.Utilities.increase(int_row_number)

        End With

        ' After the last row the counter sits one past the final index, which equals the number of
        ' rows written, and that count is kept in m_intTableTotalRows.
        m_intTableTotalRows = int_row_number
    End Sub
End Class
