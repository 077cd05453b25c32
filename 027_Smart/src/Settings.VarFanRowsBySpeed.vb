' Builds the variable-fan-by-speed block of the settings grid from the values in
' m_structSettings.VarFanSettingBySpeed. Rows are added only for the irrigation smart types when
' VAR_FAN is among the analog output functions, or for Default_Ori_CO2 when the analog output at
' index 1 is VAR_FAN. Both branches emit the same row sequence, differing only in the number at
' the end of the title. Each row holds a localized label in column 0, the value in column 1, a
' setting key in column 2 and the row position in column 3. The class-level counters
' m_intRowIndex, m_intHeaderRowIndex and m_intDecimalRowIndex are shared state that this method
' advances as it appends rows.
Imports DalnoMex
Imports Smart.SmartFunctions
Imports ZalviNo.Charts

Partial Public Class Settings
    Inherits cSmartTable

    ''' <summary>
    ''' Appends rows to the end of dg_table, starting at the current m_intRowIndex, so the caller
    ''' must have positioned that counter after any rows already added. For any smart type not named
    ''' in the Select below, nothing is added and no counter moves.
    ''' </summary>
    Private Sub AddVarFanSettingRowsBySpeed(ByRef dg_table As datagridTable)

        ' Loop variable shared by both branches; only one branch runs per call, so its reuse never
        ' interleaves.
        Dim index As Int32 = 0
        Select Case m_enumOriginalSmartType  'Need to change if there is more than one configuration
            Case SmartType.Irrigation, SmartType.Irrigation_C1, SmartType.Irrigation_2_Green_houses               'Ori irrigation
                ' Any position in the outputs list counts here, unlike the Default_Ori_CO2 branch,
                ' which checks only index 1.
                If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
                    dg_table.AddRow()
                    ' The header row's position is recorded before the title is written, so
                    ' header_rows_list holds the index of the row the title goes into.
                    header_rows_list.Insert(utilities.increase(m_intHeaderRowIndex), m_intRowIndex)
                    Select Case m_enumOriginalSmartType
                        Case SmartType.Irrigation, SmartType.Irrigation_C1, SmartType.Irrigation_2_Green_houses
                            ' Because the outer case already limits the type to the irrigation
                            ' group, the inner Select lands here and the title ends in 1.
                            dg_table(utilities.increase(m_intRowIndex), 0) = Language("SM_Var").ToString.ToUpper & " " & Language("SM_Fan").ToString.ToUpper & " " & 1
                        Case SmartType.Default_Ori_Standart_, SmartType.Humidity, SmartType.Irrigation_Truss, SmartType.Default_Ori_CO2
                            dg_table(utilities.increase(m_intRowIndex), 0) = Language("SM_Var").ToString.ToUpper & " " & Language("SM_Fan").ToString.ToUpper & " " & 2
                        Case SmartType.Default_Ori_NoPID_Without_CO2, SmartType.Default_Ori_NoPID

                    End Select

                    dg_table.AddRow()
                    ' Diff, Band_Width and MV_Off are shown through DiffToView, while the minimum
                    ' and maximum speeds, MV_FromDay and the volt limits are written as stored.
                    dg_table(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
                    dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSettingBySpeed.Diff)
                    ' Column 2 keys use the prefix "VarFanSetting." even though the values come
                    ' from VarFanSettingBySpeed; any code matching these keys must use the same
                    ' strings.
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Diff"
                    ' Rows holding fractional values are listed in Decimal_rows: Diff, Band_Width,
                    ' MV_Off, Volt_Min and Volt_Max. The min and max speed rows and MV_FromDay are
                    ' not listed.
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    ' Column 3 takes its value from utilities.increase on m_intRowIndex. The next
                    ' AddRow depends on m_intRowIndex having moved past this row, so this call
                    ' must stay last in each row block.
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Band") & " " & m_strDegree
                    dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSettingBySpeed.Band_Width)
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Band_Width"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_MV") & " " & Language("SM_Off") & " " & m_strDegree
                    dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSettingBySpeed.MV_Off)
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.MV_Off"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    ' Each pass adds two rows, one for min(index) and one for max(index). The
                    ' whole branch therefore adds 7 + 2 × NUM_OF_ROW_FOR_CYCLE_AND_CURVE rows;
                    ' with a value of 2 that is 11 rows. The min and max arrays must hold at least
                    ' that many entries.
                    For index = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
                        dg_table.AddRow()
                        ' The label depends on both m_enumVarFanBy and m_enumSmartCurve. If the
                        ' fan mode is neither Var_Speed nor Intake_By_Two_Points, or the curve
                        ' matches none of the three cases, column 0 of this row is left unset
                        ' while its value, key and position are still written.
                        Select Case m_enumVarFanBy
                            Case VAR_FAN_BY.Var_Speed
                                dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case VAR_FAN_BY.Intake_By_Two_Points
                                Select Case m_enumSmartCurve

                                    Case enumSmartCurve.Curve_1
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_2
                                        ' Curve_2 and Curve_3 put a per-point prefix before the
                                        ' label by appending the loop index to the resource key.
                                        ' For example, index 1 under Curve_3 looks up
                                        ' "SM_Speed_4_Point1".
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_2_Point" & index) & " " & Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_3
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_4_Point" & index) & " " & Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                End Select

                        End Select
                        ' Value and key share the same index, so row pairs come out in the order
                        ' min0, max0, min1, max1 and so on.
                        dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.min(index)
                        dg_table(m_intRowIndex, 2) = "VarFanSetting.min" & index.ToString()
                        dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                        dg_table.AddRow()
                        Select Case m_enumVarFanBy
                            Case VAR_FAN_BY.Var_Speed
                                dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case VAR_FAN_BY.Intake_By_Two_Points
                                Select Case m_enumSmartCurve

                                    Case enumSmartCurve.Curve_1
                                        dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_2
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_2_Point" & index) & " " & Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_3
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_4_Point" & index) & " " & Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                End Select

                        End Select
                        dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.max(index)
                        dg_table(m_intRowIndex, 2) = "VarFanSetting.max" & index.ToString()
                        dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    Next

                    ' MV_FromDay follows the speed pairs. It is neither converted by DiffToView
                    ' nor listed as a decimal row.
                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_MV") & " " & Language("SM_Day")
                    dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.MV_FromDay
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.MV_FromDay"
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    dg_table.AddRow()
                    ' The voltage limits close the block. They are written unconverted but are
                    ' listed in Decimal_rows.
                    dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Volt")
                    dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.Volt_Min
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Volt_Min"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Volt")
                    dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.Volt_Max
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Volt_Max"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)


                End If

            Case SmartType.Default_Ori_CO2
                ' Only the analog output at index 1 is tested here, so VAR_FAN assigned to any
                ' other output adds no rows for this smart type.
                If m_listEnumAnalogOutputsFunctions(1) = Analog_Outputs.VAR_FAN Then

                    dg_table.AddRow()
                    ' As in the irrigation branch, the header position is stored before the title
                    ' row's counter moves.
                    header_rows_list.Insert(utilities.increase(m_intHeaderRowIndex), m_intRowIndex)
                    Select Case m_enumOriginalSmartType
                        Case SmartType.Irrigation, SmartType.Irrigation_C1, SmartType.Irrigation_2_Green_houses
                            dg_table(utilities.increase(m_intRowIndex), 0) = Language("SM_Var").ToString.ToUpper & " " & Language("SM_Fan").ToString.ToUpper & " " & 1
                        Case SmartType.Default_Ori_Standart_, SmartType.Humidity, SmartType.Irrigation_Truss, SmartType.Default_Ori_CO2
                            ' With the outer case fixed to Default_Ori_CO2, this is the arm that
                            ' runs, so the title ends in 2.
                            dg_table(utilities.increase(m_intRowIndex), 0) = Language("SM_Var").ToString.ToUpper & " " & Language("SM_Fan").ToString.ToUpper & " " & 2
                        Case SmartType.Default_Ori_NoPID_Without_CO2, SmartType.Default_Ori_NoPID
                    End Select
                    ' From here to the end of the branch, the rows repeat the irrigation sequence
                    ' with the same labels, keys, conversions and decimal-row entries. Any change
                    ' to one branch has to be made in the other for the two to stay matched.
                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
                    dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSettingBySpeed.Diff)
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Diff"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Band") & " " & m_strDegree
                    dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSettingBySpeed.Band_Width)
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Band_Width"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_MV") & " " & Language("SM_Off") & " " & m_strDegree
                    dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSettingBySpeed.MV_Off)
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.MV_Off"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    ' Same two-rows-per-pass loop as the irrigation branch, bounded by
                    ' NUM_OF_ROW_FOR_CYCLE_AND_CURVE.
                    For index = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
                        dg_table.AddRow()
                        Select Case m_enumVarFanBy
                            Case VAR_FAN_BY.Var_Speed
                                dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case VAR_FAN_BY.Intake_By_Two_Points
                                Select Case m_enumSmartCurve

                                    Case enumSmartCurve.Curve_1
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_2
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_2_Point" & index) & " " & Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_3
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_4_Point" & index) & " " & Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                End Select

                        End Select
                        ' Keys "VarFanSetting.min" and "VarFanSetting.max" plus the index, for
                        ' example "VarFanSetting.min0", are identical to those of the irrigation
                        ' branch.
                        dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.min(index)
                        dg_table(m_intRowIndex, 2) = "VarFanSetting.min" & index.ToString()
                        dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                        dg_table.AddRow()
                        Select Case m_enumVarFanBy
                            Case VAR_FAN_BY.Var_Speed
                                dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case VAR_FAN_BY.Intake_By_Two_Points
                                Select Case m_enumSmartCurve

                                    Case enumSmartCurve.Curve_1
                                        dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_2
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_2_Point" & index) & " " & Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                    Case enumSmartCurve.Curve_3
                                        dg_table(m_intRowIndex, 0) = Language.Item("SM_Speed_4_Point" & index) & " " & Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"

                                End Select

                        End Select
                        dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.max(index)
                        dg_table(m_intRowIndex, 2) = "VarFanSetting.max" & index.ToString()
                        dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    Next

                    ' MV_FromDay is written raw and kept out of Decimal_rows, matching the
                    ' irrigation branch.
                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_MV") & " " & Language("SM_Day")
                    dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.MV_FromDay
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.MV_FromDay"
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    ' Volt_Min and Volt_Max are written unconverted but registered in
                    ' Decimal_rows, matching the irrigation branch.
                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Volt")
                    dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.Volt_Min
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Volt_Min"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)

                    ' This is the last row of the block; after it, m_intRowIndex has moved past
                    ' everything this method added.
                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Volt")
                    dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSettingBySpeed.Volt_Max
                    dg_table(m_intRowIndex, 2) = "VarFanSetting.Volt_Max"
                    Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
                    dg_table(m_intRowIndex, 3) = utilities.increase(m_intRowIndex)
                End If
        End Select

    End Sub
End Class
