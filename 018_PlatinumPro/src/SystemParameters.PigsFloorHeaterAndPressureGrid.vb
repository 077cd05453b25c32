' Builds the pig-house system-parameter grid sections for the floor heater and for static pressure
' by appending rows to a shared datagridTable. Each row holds a translated label in column 0, a
' display value in column 1, a field key in column 2 and its own row number in column 3. The row
' counter and list indexes are passed ByRef, so each method carries on where the previous section
' stopped and leaves the counters past its last row. Header rows go into header_rows_list, values
' shown through DiffToView go into Decimal_rows, and selectable values are set up through
' define_grid_cell_combo into combo_rows.
Imports DalnoMex
Imports System.Collections.Generic
Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Appends the floor heater section. Which rows appear depends on the floor heater table
    ''' version and, for versions other than 1, on the program setup heat mode. On exit row_num
    ''' points past the last row written, ready for the next section.
    ''' </summary>
    Protected Sub UpdateFloorHeaterSetInGridForPigs(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' Version 1 always shows both output temperature differences, the mode combo and the
        ' response time, whatever the heat mode.
        Select Case m_objSysFloorHeater.Table_Version
            Case 1
                With dg_table
                    dg_table.AddRow()
                    ' The header row goes into header_rows_list at the current header_row_index
                    ' before any of its cells are written. Its label is upper-cased and column 1
                    ' is blanked, and the increase on row_num at that cell moves the counter to
                    ' the next row.
                    header_rows_list.Insert(header_row_index.increase, row_num)
                    .Item(row_num, 0) = Language("m_objSysFloorHeater.Header").ToString.ToUpper
                    .Item(row_num.increase, 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("m_objSysFloorHeater.LowOutputTemperatureDiff")
                    .Item(row_num, 1) = DiffToView(Me.m_objSysFloorHeater.LowOutputTemperatureDiff)
                    .Item(row_num, 2) = "m_objSysFloorHeater.LowOutputTemperatureDiff"
                    ' The row goes into Decimal_rows before the final cell is written, because the
                    ' increase call on the last cell moves row_num onto the next row.
                    Decimal_rows.Insert(Decimal_row_index.increase, row_num)
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("m_objSysFloorHeater.HighOutputTemperatureDiff")
                    .Item(row_num, 1) = DiffToView(Me.m_objSysFloorHeater.HighOutputTemperatureDiff)
                    .Item(row_num, 2) = "m_objSysFloorHeater.HighOutputTemperatureDiff"
                    Decimal_rows.Insert(Decimal_row_index.increase, row_num)
                    .Item(row_num, 3) = row_num.increase()

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("m_objSysFloorHeater.Mode")
                    ' The shown text is looked up by appending the numeric Mode to the
                    ' PP_VarHeatMode prefix, while the editor list is built from PP_FloorHeatMode,
                    ' so both sets of keys must stay in step.
                    .Item(row_num, 1) = Language("PP_VarHeatMode" & m_objSysFloorHeater.Mode)
                    .Item(row_num, 2) = "m_objSysFloorHeater.Mode"
                    ' For combo rows, column 3 is written without advancing. The counter moves on
                    ' in the define_grid_cell_combo call, which registers column 1 of this row.
                    .Item(row_num, 3) = row_num
                    define_grid_cell_combo(row_num.increase, 1, "PP_FloorHeatMode", combo_rows)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("m_objSysFloorHeater.ResponseTime")
                    .Item(row_num, 1) = m_objSysFloorHeater.ResponseTime
                    .Item(row_num, 2) = "m_objSysFloorHeater.ResponseTime"
                    .Item(row_num, 3) = row_num.increase()
                End With
            ' Any other table version chooses its difference rows by the program setup heat mode.
            Case Else
                With dg_table
                    dg_table.AddRow()
                    header_rows_list.Insert(header_row_index.increase, row_num)
                    .Item(row_num, 0) = Language("m_objSysFloorHeater.Header").ToString.ToUpper
                    .Item(row_num.increase, 1) = ""

                    ' Variable mode shows only the low and high output differences, so this branch
                    ' adds three rows including the header and no response time row; the other
                    ' branch adds four.
                    If m_objProgramSetup.HeatMode = VarHeatMode.Variable Then
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("m_objSysFloorHeater.LowOutputTemperatureDiff")
                        .Item(row_num, 1) = DiffToView(Me.m_objSysFloorHeater.LowOutputTemperatureDiff)
                        .Item(row_num, 2) = "m_objSysFloorHeater.LowOutputTemperatureDiff"
                        Decimal_rows.Insert(Decimal_row_index.increase, row_num)
                        .Item(row_num, 3) = row_num.increase()

                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("m_objSysFloorHeater.HighOutputTemperatureDiff")
                        .Item(row_num, 1) = DiffToView(Me.m_objSysFloorHeater.HighOutputTemperatureDiff)
                        .Item(row_num, 2) = "m_objSysFloorHeater.HighOutputTemperatureDiff"
                        Decimal_rows.Insert(Decimal_row_index.increase, row_num)
                        .Item(row_num, 3) = row_num.increase()
                    Else
                        dg_table.AddRow()
                        ' Column 2 keys in this branch use underscores (Diff_Above_Heat) while the
                        ' property is DiffAboveHeat, so the key is not derived from the property
                        ' name.
                        .Item(row_num, 0) = Language("m_objSysFloorHeater.Diff_Above_Heat")
                        .Item(row_num, 1) = DiffToView(Me.m_objSysFloorHeater.DiffAboveHeat)
                        .Item(row_num, 2) = "m_objSysFloorHeater.Diff_Above_Heat"
                        Decimal_rows.Insert(Decimal_row_index.increase, row_num)
                        .Item(row_num, 3) = row_num.increase()

                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("m_objSysFloorHeater.Diff_Below_Heat")
                        .Item(row_num, 1) = DiffToView(Me.m_objSysFloorHeater.DiffBelowHeat)
                        .Item(row_num, 2) = "m_objSysFloorHeater.Diff_Below_Heat"
                        Decimal_rows.Insert(Decimal_row_index.increase, row_num)
                        .Item(row_num, 3) = row_num.increase()

                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("m_objSysFloorHeater.ResponseTime")
                        .Item(row_num, 1) = m_objSysFloorHeater.ResponseTime
                        .Item(row_num, 2) = "m_objSysFloorHeater.ResponseTime"
                        .Item(row_num, 3) = row_num.increase()
                    End If
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Appends the fixed static pressure section: a header and twelve parameter rows, with no
    ''' version or mode checks. With row_num at 20 on entry, the header lands on row 20, Wind_Gust
    ''' on 21 and AtticAdvanceOpen on 32, and row_num leaves at 33.
    ''' </summary>
    Protected Sub UpdatePressureSetInGridForPigs(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(header_row_index.increase, row_num)
            .Item(row_num, 0) = Language("Sys_Param_Pressuer_Header").ToString.ToUpper
            .Item(row_num.increase, 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
            ' Values with no conversion or combo are written straight from the pressure struct and
            ' are not entered in Decimal_rows.
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press")
            ' Yes/no fields show the translated text for the PP_Yes_No key plus the stored value,
            ' and the matching combo uses the same PP_Yes_No list.
            .Item(row_num, 1) = Language("PP_Yes_No" & Me.m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(row_num.increase, 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
            .Item(row_num, 1) = Language("PP_Yes_No" & Me.m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(row_num.increase, 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.SideVent")
            ' Side vent takes its display text from the PP_Min_Vent_Press_Combo keys but offers
            ' its choices from the PP_Min_Vent_Press list.
            .Item(row_num, 1) = Language("PP_Min_Vent_Press_Combo" & Me.m_objSys_StaticPressure.m_structSysPressure.SideVent)
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.SideVent"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(row_num.increase, 1, "PP_Min_Vent_Press", combo_rows)

            dg_table.AddRow()
            ' The two incoming-air pressure rows take their label from Static_pressure_Set_* keys
            ' but keep Sys_StaticPressure_Struct.* in column 2, so label key and field key differ
            ' here.
            .Item(row_num, 0) = Language("Static_pressure_Set_Low_Incoming_Air")
            .Item(row_num, 1) = DiffToView(Me.m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp)
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
            Decimal_rows.Insert(Decimal_row_index.increase, row_num)
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Static_pressure_Set_High_Incoming_Air")
            .Item(row_num, 1) = DiffToView(Me.m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp)
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
            Decimal_rows.Insert(Decimal_row_index.increase, row_num)
            .Item(row_num, 3) = row_num.increase()

            ' The remaining rows are plain values. Each ends with exactly one increase so the next
            ' AddRow writes to a fresh row.
            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.Min_Level_Low_Press")
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.Tunnel_Low_Press")
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            .Item(row_num, 3) = row_num.increase()

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_StaticPressure_Struct.AtticAdvanceOpen")
            .Item(row_num, 1) = Me.m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen
            .Item(row_num, 2) = "Sys_StaticPressure_Struct.AtticAdvanceOpen"
            ' The increase on this last row leaves row_num one past the section for whatever the
            ' caller appends next.
            .Item(row_num, 3) = row_num.increase()
        End With
    End Sub
End Class
