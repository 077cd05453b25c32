' Fills a shared parameter grid with the temperature-curve, cycle-heater, radiant-heater and
' variable-heater settings held by the partial SystemParameters class. Each row gets a translated
' label in column 0, a display value in column 1, a key naming the source field in column 2 and
' its own row number in column 3. Both methods take the caller's row counter and list indexes
' ByRef and advance them, so they can be called one after another on the same table and each
' section lands below the one before. Header rows, rows whose values pass through DiffToView and
' rows with a drop-down are also recorded in header_rows_list, Decimal_rows and combo_rows.
Imports DalnoMex
Imports SolnoLio
Imports AlgoTable
Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Appends the temperature-curve section. When VentMode is 0 it also adds the curve,
    ''' cycle-heater and radiant-heater rows. Example: VentMode 0 with m_intMemoryVersion 11 adds 17
    ''' rows (1 header, 2 target rows, 5 curve rows, Non_Brood_diff, then 4 cycle-heater rows and 4
    ''' radiant rows). Memory version 6 drops Non_Brood_diff and the cycle-heater block, which
    ''' leaves 12 rows. Any other VentMode adds 3 rows.
    ''' </summary>
    Protected Sub UpdateTemperatueCurveSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            ' Each row is added with AddRow before its cells are set, and row_num must already
            ' point at that new row.
            dg_table.AddRow()
            ' The code relies on Utilities.increase handing back the counter's current value and
            ' advancing the ByRef variable. Here that records the header's own row index at the
            ' current slot and moves header_rows_list's next slot on for later headers.
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .SetCell(Utilities.increase(row_num), 0, -1) = Language("Sys_Param_Temp_Curve_Header").ToString.ToUpper
            'Set target 
            dg_table.AddRow()
            ' Column 2 repeats the field's key from the label lookup rather than translated text.
            .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Offset")
            ' DiffToView converts the stored difference into the form shown in the grid, and each
            ' row filled this way is also listed in Decimal_rows.
            .SetCell(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
            .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Offset"
            ' The row is registered as decimal before row_num advances, so Decimal_rows receives
            ' this row's index.
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            ' Writing the row number into column 3 is also the step that advances row_num, so it
            ' has to stay the last cell written for the row.
            .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
            dg_table.AddRow()
            .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Reminder")
            .SetCell(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
            .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
            'set Diff
            If (VentMode = 0) Then
                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Target_Hyst")
                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst)
                .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Target_Hyst"
                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Heater_Hyst")
                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst)
                .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Heater_Hyst"
                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Temp_Comp_Percent")
                ' Temp_Comp_Percent is shown raw, without DiffToView, and is not added to
                ' Decimal_rows.
                .SetCell(row_num, 1, -1) = m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent
                .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Temp_Comp_Percent"
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Fast_Cool_respond")
                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond)
                .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Fast_Cool_respond"
                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Min_Heater")
                ' The display text comes from a language key built by appending the stored value
                ' to the combo prefix. For example, Min_Heater 2 looks up PP_Min_Vent_Combo2.
                .SetCell(row_num, 1, -1) = Language("PP_Min_Vent_Combo" & m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater)
                .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Min_Heater"
                ' Column 3 is set here without advancing, so row_num still points at this row when
                ' define_grid_cell_combo registers it. That call then moves the counter on.
                .SetCell(row_num, 3, -1) = row_num
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), 2, "PP_Min_Vent_Combo", combo_rows)

                ' Non_Brood_diff is shown for every memory version except 6.
                If m_intMemoryVersion <> 6 Then
                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("Sys_TempCurve_Struct.Non_Brood_diff")
                    .SetCell(row_num, 1, -1) = DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff)
                    .SetCell(row_num, 2, -1) = "Sys_TempCurve_Struct.Non_Brood_diff"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
                End If

                ' Memory version 11 and above add a cycle-heater block under its own header row.
                If m_intMemoryVersion >= 11 Then
                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .SetCell(row_num, 0, -1) = Language("PP_Set_Points.Var_CycleHeater0").ToString.ToUpper
                    ' Section headers after the first set column 1 to an empty string and advance
                    ' row_num there. The method's first header advances in its column 0 call
                    ' instead and leaves column 1 unset.
                    .SetCell(Utilities.increase(row_num), 1, -1) = ""

                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("m_objSysCycleHeater.Low_Diff")
                    .SetCell(row_num, 1, -1) = DiffToView(m_objSysCycleHeater.Low_Diff)
                    .SetCell(row_num, 2, -1) = "m_objSysCycleHeater.Low_Diff"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("m_objSysCycleHeater.High_Diff")
                    .SetCell(row_num, 1, -1) = DiffToView(m_objSysCycleHeater.High_Diff)
                    .SetCell(row_num, 2, -1) = "m_objSysCycleHeater.High_Diff"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("m_objSysCycleHeater.Min_On_Time")
                    ' Min_On_Time is written as its raw value: it is not converted and not marked
                    ' decimal.
                    .SetCell(row_num, 1, -1) = m_objSysCycleHeater.Min_On_Time
                    .SetCell(row_num, 2, -1) = "m_objSysCycleHeater.Min_On_Time"
                    .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
                End If

                ' The radiant block sits inside the VentMode 0 branch, so it is skipped along with
                ' the rest when VentMode is not 0.
                dg_table.AddRow()
                header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                .SetCell(row_num, 0, -1) = Language("Sys_Param_Radiant_Header").ToString.ToUpper
                .SetCell(Utilities.increase(row_num), 1, -1) = ""

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_RadiantHeaters_Struct.Rad_Diff")
                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff)
                .SetCell(row_num, 2, -1) = "Sys_RadiantHeaters_Struct.Rad_Diff"
                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff")
                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
                .SetCell(row_num, 2, -1) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                dg_table.AddRow()
                .SetCell(row_num, 0, -1) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
                ' Ignition_Rad_Time is shown raw. Advancing row_num past this last row lets the
                ' caller's next section start on a fresh row.
                .SetCell(row_num, 1, -1) = m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
                .SetCell(row_num, 2, -1) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
            End If

        End With
    End Sub

    ''' <summary>
    ''' Appends the variable-heater section. Which difference rows appear depends first on the
    ''' Table_Version of m_objSys_VariabletHeaters, then on the program's heat mode and the
    ''' controller type. Example: table version 2 gives a header plus 4 rows, version 1 gives a
    ''' header plus 3, and any other version gives a header plus 2 or 3.
    ''' </summary>
    Protected Sub UpdateVariableHeaterSetInGrid(ByRef dg_table As datagridTable,
                                                ByRef row_num As Integer,
                                                ByRef combo_row_index As Integer,
                                                ByRef header_row_index As Integer,
                                                ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .SetCell(row_num, 0, -1) = Language("Sys_Param_VariableHeaters_Header").ToString.ToUpper
            .SetCell(Utilities.increase(row_num), 1, -1) = ""

            ' Versions 1 and 2 show the output-temperature differences followed by a heat-mode
            ' choice. Every other version, including 0, falls to Case Else.
            Select Case m_objSys_VariabletHeaters.Table_Version
                Case 1, 2
                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")
                    .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.LowOutputTemperatureDiff)
                    .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.High_Output_Temp_Diff")
                    .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.HighOutputTemperatureDiff)
                    .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.VarHeatMode")
                    ' The heat-mode text is looked up by appending VarHeatMode to PP_VarHeatMode,
                    ' so a value of 1 reads PP_VarHeatMode1.
                    .SetCell(row_num, 1, -1) = Language("PP_VarHeatMode" & m_objSys_VariabletHeaters.VarHeatMode)
                    .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.VarHeatMode"
                    .SetCell(row_num, 3, -1) = row_num
                    ' Column 3 was set without advancing, so the combo is registered on this row
                    ' and row_num advances here. Unlike the minimum heater row, which passes 2,
                    ' this call passes 1 as its second argument.
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_VarHeatMode", Me.combo_rows)

                    ' Only version 2 adds ResponseTime, while version 1 stops after the heat-mode
                    ' row.
                    If m_objSys_VariabletHeaters.Table_Version = 2 Then
                        dg_table.AddRow()
                        .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.ResponseTime")
                        .SetCell(row_num, 1, -1) = m_objSys_VariabletHeaters.ResponseTime
                        .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.ResponseTime"
                        .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
                    End If
                Case Else
                    ' For other table versions the heat mode is read from m_objProgramSetup rather
                    ' than the heater table. Output mode shows only the low and high output
                    ' differences.
                    If m_objProgramSetup.HeatMode = VarHeatMode.Output Then
                        dg_table.AddRow()
                        .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")
                        .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.LowOutputTemperatureDiff)
                        .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"
                        Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                        .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                        dg_table.AddRow()
                        .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.High_Output_Temp_Diff")
                        .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.HighOutputTemperatureDiff)
                        .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"
                        Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                        .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
                    Else
                        ' In any mode other than output, the Platinum_1103 and Platinum_1110
                        ' controller types still show the output differences. Every other type
                        ' shows the above-heat and below-heat differences plus ResponseTime.
                        Select Case m_enumPlatinumType
                            Case ControllerType.Platinum_1103, ControllerType.Platinum_1110
                                dg_table.AddRow()
                                .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")
                                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.LowOutputTemperatureDiff)
                                .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"
                                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                                dg_table.AddRow()
                                .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.High_Output_Temp_Diff")
                                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.HighOutputTemperatureDiff)
                                .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"
                                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
                            Case Else
                                dg_table.AddRow()
                                .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.Diff_Above_Heat")
                                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.DiffAboveHeat)
                                .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.Diff_Above_Heat"
                                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                                dg_table.AddRow()
                                .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.Diff_Below_Heat")
                                .SetCell(row_num, 1, -1) = DiffToView(m_objSys_VariabletHeaters.DiffBelowHeat)
                                .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.Diff_Below_Heat"
                                Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)

                                dg_table.AddRow()
                                .SetCell(row_num, 0, -1) = Language("Sys_VariableHeaters_Struct.ResponseTime")
                                ' ResponseTime is shown raw and is not marked decimal, the same as
                                ' in the version 2 branch.
                                .SetCell(row_num, 1, -1) = m_objSys_VariabletHeaters.ResponseTime
                                .SetCell(row_num, 2, -1) = "Sys_VariableHeaters_Struct.ResponseTime"
                                .SetCell(row_num, 3, -1) = Utilities.increase(row_num)
                        End Select
                    End If
            End Select
        End With
    End Sub

End Class
