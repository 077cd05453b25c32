' Fills a datagridTable with the standard-mode system parameter sections: CO2, ammonia, static
' pressure, temperature and timers, stir fan (in two layouts) and radiant heaters, with one method
' per section. Each method appends a header row and then one row per setting. Each setting row
' holds the translated label in column 0, the current value in column 1, the parameter key in
' column 2 and the row index in column 3. The caller's row_num, header_row_index and
' Decimal_row_index are passed ByRef and moved on through increase. Calling the methods in turn
' therefore stacks the sections one under another, while header_rows_list, Decimal_rows and
' combo_rows record where the header, decimal and drop-down rows sit.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Appends the CO2 section: a header, the delay and minimum off time as plain values, and the
    ''' treatment-below-heat flag as a drop-down cell whose text is found by appending the stored
    ''' number to a key prefix, so BelowHeat = 1 reads the language entry "PP_Yes_No1".
    ''' </summary>
    Protected Sub UpdateCo2SetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            ' Stores this header's row index in header_rows_list at slot header_row_index, then
            ' moves that counter on so the next section's header takes a later slot.
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            ' The header text is the translated entry upper-cased, and nothing is written to
            ' columns 1 to 3 of this row.
            .Item(increase(row_num), 0) = Me.Language.Item("Sys_Param_CO2_Header").ToString.ToUpper
            ' Each setting row writes its four cells on row_num and passes row_num through
            ' increase only in its last write, so the following AddRow fills the next row; moving
            ' that call earlier would split one setting across two rows.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_CO2_STD.DelayBeforeTreatment") : .Item(row_num, 1) = Me.m_objSys_CO2_STD.Delay : .Item(row_num, 2) = "Sys_CO2_STD.DelayBeforeTreatment" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_CO2_STD.CycleMinimumOFFtime") : .Item(row_num, 1) = Me.m_objSys_CO2_STD.MinOffTime : .Item(row_num, 2) = "Sys_CO2_STD.CycleMinimumOFFtime" : .Item(row_num, 3) = increase(row_num)
            ' For a drop-down row, column 3 takes row_num unchanged and the advance is left to the
            ' define_grid_cell_combo call below, which must still receive this same row index.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_CO2_STD.TreatmentbelowHeat") : .Item(row_num, 1) = Me.Language("PP_Yes_No" + CStr(Me.m_objSys_CO2_STD.BelowHeat)) : .Item(row_num, 2) = "Sys_CO2_STD.TreatmentbelowHeat" : .Item(row_num, 3) = row_num
            ' Hands this row's index, column 1 and the "HumTreatmentSTD" list name to
            ' define_grid_cell_combo together with combo_rows.
            define_grid_cell_combo(increase(row_num), 1, "HumTreatmentSTD", Me.combo_rows)
        End With

    End Sub
    ''' <summary>
    ''' Same layout as the CO2 section, reading the ammonia settings and header instead; the
    ''' below-heat flag also uses the "HumTreatmentSTD" drop-down.
    ''' </summary>
    Protected Sub UpdateAmmoniaSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(increase(row_num), 0) = Me.Language.Item("Sys_Param_Ammonia_Header").ToString.ToUpper
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_Ammonia_STD.DelayBeforeTreatment") : .Item(row_num, 1) = Me.m_objSys_Ammonia_STD.Delay : .Item(row_num, 2) = "Sys_Ammonia_STD.DelayBeforeTreatment" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_Ammonia_STD.CycleMinimumOFFtime") : .Item(row_num, 1) = Me.m_objSys_Ammonia_STD.MinOffTime : .Item(row_num, 2) = "Sys_Ammonia_STD.CycleMinimumOFFtime" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_Ammonia_STD.TreatmentbelowHeat") : .Item(row_num, 1) = Me.Language("PP_Yes_No" + CStr(Me.m_objSys_Ammonia_STD.BelowHeat)) : .Item(row_num, 2) = "Sys_Ammonia_STD.TreatmentbelowHeat" : .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "HumTreatmentSTD", Me.combo_rows)
        End With
    End Sub
    ''' <summary>
    ''' Appends the static pressure section, mixing plain numeric rows with three drop-down rows and
    ''' one fan-selection row.
    ''' </summary>
    Protected Sub UpdatePressureSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            ' Unlike the CO2 and ammonia headers, this header also writes an empty string to
            ' column 1, and the row index moves on in that second write.
            .Item(row_num, 0) = Me.Language.Item("Sys_Param_Pressuer_Header").ToString.ToUpper : .Item(increase(row_num), 1) = ""
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.Wind_Gust") : .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Wind_Gust : .Item(row_num, 2) = "Sys_StaticPressure_Struct.Wind_Gust" : .Item(row_num, 3) = increase(row_num)
            ' Tunnel_press and TransitionTunnel are shown as yes/no text, so a stored 0 reads the
            ' entry "PP_Yes_No0".
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.Tunnel_press") : .Item(row_num, 1) = Me.Language("PP_Yes_No" + CStr(Me.m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)) : .Item(row_num, 2) = "Sys_StaticPressure_Struct.Tunnel_press" : .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", Me.combo_rows)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.TransitionTunnel") : .Item(row_num, 1) = Me.Language("PP_Yes_No" + CStr(Me.m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)) : .Item(row_num, 2) = "Sys_StaticPressure_Struct.TransitionTunnel" : .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", Me.combo_rows)
            ' The side vent text key is built from "PP_Min_Vent_Press_Combo" plus the stored
            ' value, while the drop-down below is defined under the shorter name
            ' "PP_Min_Vent_Press".
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.SideVent") : .Item(row_num, 1) = Me.Language("PP_Min_Vent_Press_Combo" + CStr(Me.m_objSys_StaticPressure.m_structSysPressure.SideVent)) : .Item(row_num, 2) = "Sys_StaticPressure_Struct.SideVent" : .Item(row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Min_Vent_Press", Me.combo_rows)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.PressEmergencyDelay") : .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay : .Item(row_num, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.EmergecyOpen") : .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen : .Item(row_num, 2) = "Sys_StaticPressure_Struct.EmergecyOpen" : .Item(row_num, 3) = increase(row_num)

            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.STD_MinTunLevel") : .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel : .Item(row_num, 2) = "Sys_StaticPressure_Struct.STD_MinTunLevel" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.TR_Start_Fan") : .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan : .Item(row_num, 2) = "Sys_StaticPressure_Struct.TR_Start_Fan" : .Item(row_num, 3) = increase(row_num)
            ' Column 1 shows the m_listTunnelFan entry at SecondPressureFanVer2, so that stored
            ' value has to be a valid index into the list or the lookup fails; column 2 still
            ' carries the key SecondPressureFan.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StaticPressure_Struct.SecondPressureFan") : .Item(row_num, 1) = Me.m_listTunnelFan(Me.m_objSys_StaticPressure.m_structSysPressure.SecondPressureFanVer2) : .Item(row_num, 2) = "Sys_StaticPressure_Struct.SecondPressureFan" : .Item(row_num, 3) = row_num
            ' The second argument is summed from the group sizes instead of being fixed at 1: with
            ' 4 exhaust fans and 6 tunnel fans per group it becomes 4 + 6 + 1 = 11.
            define_grid_cell_combo(increase(row_num), m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan") + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan") + 1, "PressureTunnel", Me.combo_rows, ,)
        End With

    End Sub

    ''' <summary>
    ''' Appends the temperature and timer section; the tunnel exit delay is read from the
    ''' ventilation levels object, not the temperature curve, although it is listed here.
    ''' </summary>
    Protected Sub UpdateTempTimerSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Me.Language.Item("Sys_Param_Temp_And_Timer_Header").ToString.ToUpper : .Item(increase(row_num), 1) = ""
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_TempCurve_Struct.Min_Tun_Fan_On") : .Item(row_num, 1) = Me.m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On : .Item(row_num, 2) = "Sys_TempCurve_Struct.Min_Tun_Fan_On" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay") : .Item(row_num, 1) = Me.m_objSys_VentilationLevels.TunnelExitDelay : .Item(row_num, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay" : .Item(row_num, 3) = increase(row_num)
            ' Non_Brood_diff goes through DiffToView before display, and this row's index is
            ' inserted into Decimal_rows at slot Decimal_row_index; that insert has to come before
            ' the final increase(row_num), or it would record the next row instead of this one.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_TempCurve_Struct.Non_Brood_diff") : .Item(row_num, 1) = MyBase.DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff) : .Item(row_num, 2) = "Sys_TempCurve_Struct.Non_Brood_diff" : Me.Decimal_rows.Insert(increase(Decimal_row_index), row_num) : .Item(row_num, 3) = increase(row_num)
        End With

    End Sub
    ''' <summary>
    ''' Appends the stir fan section with delay and duration as plain values, the stop/continue flag
    ''' as a "PP_Stop_Run" drop-down, and the output value.
    ''' </summary>
    Protected Sub UpdateStirFanSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Me.Language.Item("Sys_Param_Stir_Fan_Header").ToString.ToUpper : .Item(increase(row_num), 1) = ""
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.DelayTime") : .Item(row_num, 1) = Me.m_objSys_StirFan.m_structSetStirFan.DelayTime : .Item(row_num, 2) = "Sys_StirFan_Struct.DelayTime" : .Item(row_num, 3) = increase(row_num)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.Duration") : .Item(row_num, 1) = Me.m_objSys_StirFan.m_structSetStirFan.Duration : .Item(row_num, 2) = "Sys_StirFan_Struct.Duration" : .Item(row_num, 3) = increase(row_num)
            ' The combo call shares this line, but the order is the same as elsewhere: column 3
            ' takes row_num first, and the row moves on only inside the define_grid_cell_combo
            ' call.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.StopContFlag") : .Item(row_num, 1) = Me.Language("PP_Stop_Run" + CStr(Me.m_objSys_StirFan.m_structSetStirFan.StopContFlag)) : .Item(row_num, 2) = "Sys_StirFan_Struct.StopContFlag" : .Item(row_num, 3) = row_num : define_grid_cell_combo(increase(row_num), 1, "PP_Stop_Run", Me.combo_rows)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.Output") : .Item(row_num, 1) = Me.m_objSys_StirFan.m_structSetStirFan.Output : .Item(row_num, 2) = "Sys_StirFan_Struct.Output" : .Item(row_num, 3) = increase(row_num)
        End With
    End Sub
    ''' <summary>
    ''' The stir fan section in its second layout, where the labels come from the CycleDelayTime and
    ''' OperateDurationCycle entries. Column 2 keeps the keys Sys_StirFan_Struct.DelayTime and
    ''' Sys_StirFan_Struct.Duration, so the key column, not the label, names the stored field.
    ''' </summary>
    Protected Sub UpdateStirFanSetInGridForSTDNew(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Me.Language.Item("Sys_Param_Stir_Fan_Header").ToString.ToUpper : .Item(increase(row_num), 1) = ""
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.CycleDelayTime") : .Item(row_num, 1) = Me.m_objSys_StirFan.m_structSetStirFan.DelayTime : .Item(row_num, 2) = "Sys_StirFan_Struct.DelayTime" : .Item(row_num, 3) = increase(row_num)
            ' Duration is shown as off/on text and edited through the "STDStir" drop-down; for
            ' example, a stored 1 reads the entry "HK_FeedScaleOffOn1".
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.OperateDurationCycle") : .Item(row_num, 1) = Me.Language("HK_FeedScaleOffOn" & CStr(Me.m_objSys_StirFan.m_structSetStirFan.Duration)) : .Item(row_num, 2) = "Sys_StirFan_Struct.Duration" : .Item(row_num, 3) = row_num : define_grid_cell_combo(increase(row_num), 1, "STDStir", Me.combo_rows)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.StopContFlag") : .Item(row_num, 1) = Me.Language("PP_Stop_Run" + CStr(Me.m_objSys_StirFan.m_structSetStirFan.StopContFlag)) : .Item(row_num, 2) = "Sys_StirFan_Struct.StopContFlag" : .Item(row_num, 3) = row_num : define_grid_cell_combo(increase(row_num), 1, "PP_Stop_Run", Me.combo_rows)
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_StirFan_Struct.Output") : .Item(row_num, 1) = Me.m_objSys_StirFan.m_structSetStirFan.Output : .Item(row_num, 2) = "Sys_StirFan_Struct.Output" : .Item(row_num, 3) = increase(row_num)
        End With
    End Sub
    ''' <summary>
    ''' Appends the radiant heater section with the high radiant difference and the ignition time.
    ''' </summary>
    Protected Sub UpdateRadiantHeaterSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            Me.header_rows_list.Insert(increase(header_row_index), row_num)
            .Item(row_num, 0) = Me.Language.Item("Sys_Param_Radiant_Header").ToString.ToUpper : .Item(increase(row_num), 1) = ""
            ' High_Rad_Diff is converted by DiffToView and its row recorded in Decimal_rows the
            ' same way as Non_Brood_diff, again before row_num moves on.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_RadiantHeaters_Struct.High_Rad_Diff") : .Item(row_num, 1) = MyBase.DiffToView(Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff) : .Item(row_num, 2) = "Sys_RadiantHeaters_Struct.High_Rad_Diff" : Me.Decimal_rows.Insert(increase(Decimal_row_index), row_num) : .Item(row_num, 3) = increase(row_num)
            ' Ignition_Rad_Time is shown unconverted and is not added to Decimal_rows; after this
            ' row, row_num points at the first free row for whatever the caller appends next.
            dg_table.AddRow() : .Item(row_num, 0) = Me.Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time") : .Item(row_num, 1) = Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time : .Item(row_num, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time" : .Item(row_num, 3) = increase(row_num)
        End With
    End Sub
End Class
