' Builds the settings-grid rows for a second variable fan output and a variable heater output,
' appending them to a shared datagridTable. Each method adds a header row and then one row per
' setting. In each row, column 0 holds the label, column 1 the displayed value, column 2 a dotted
' key naming the settings field, and column 3 the row index. The shared counters m_intRowIndex,
' m_intHeaderRowIndex and m_intDecimalRowIndex move forward through increase as rows are written.
' header_rows_list, Decimal_rows and combo_rows collect the indexes of header, decimal and
' combo-box rows, so each block lands wherever the counters stand when its method is called.
Option Strict Off
Option Explicit On

Imports DalnoMex

Partial Public Class Settings
    Inherits cSmartTable

#Region "Heating Calibration"

#End Region


    ''' <summary>
    ''' Adds 7 + 2 × NUM_OF_ROW_FOR_CYCLE_AND_CURVE rows: a title, three temperature rows, the
    ''' min/max speed pairs, an MV day row and two voltage rows.
    ''' </summary>
    Private Sub AddVarFan2SettingRowsBySpeed(ByRef dg_table As datagridTable)
        Dim i As Byte = 0
        ' Only analog output slot 2 is checked, so a VAR_FAN function on another slot adds nothing
        ' here.
        If (m_listEnumAnalogOutputsFunctions(2) = Analog_Outputs.VAR_FAN) Then
            dg_table.AddRow()
            ' The title row's index goes into header_rows_list at the next header slot, which
            ' marks it as a section header rather than an editable setting.
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            ' Every branch writes the same uppercased "Var" and "Fan" texts followed by 2.
            Select Case m_enumOriginalSmartType
                Case SmartType.VISTA_DGV, SmartType.VISTA_EWH, SmartType.VISTA_CWH
                    dg_table(increase(m_intRowIndex)) = Language("SM_Var").ToString.ToUpper() & " " & Language("SM_Fan").ToString.ToUpper() & " " & 2
                Case SmartType.VISTA_FRV, SmartType.VISTA_EWH_FS, SmartType.Eco_0_10_VOLT_HRV
                    dg_table(increase(m_intRowIndex)) = Language("SM_Var").ToString.ToUpper() & " " & Language("SM_Fan").ToString.ToUpper() & " " & 2
                ' VISTA_TRIO, VISTA_HRV and any unlisted type also get the title row, so the
                ' next row's text is written at the following m_intRowIndex.
                Case SmartType.VISTA_TRIO
                    dg_table(increase(m_intRowIndex)) = Language("SM_Var").ToString.ToUpper() & " " & Language("SM_Fan").ToString.ToUpper() & " " & 2
                Case SmartType.VISTA_HRV
                    dg_table(increase(m_intRowIndex)) = Language("SM_Var").ToString.ToUpper() & " " & Language("SM_Fan").ToString.ToUpper() & " " & 2
                Case Else
                    dg_table(increase(m_intRowIndex)) = Language("SM_Var").ToString.ToUpper() & " " & Language("SM_Fan").ToString.ToUpper() & " " & 2
            End Select

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Temperature") & " " & Language.Item("SM_Diff") & " " & m_strDegree
            ' Temperature differences go through DiffToView before display, while speeds, MV day
            ' and voltages below are shown as stored.
            dg_table(m_intRowIndex, 1) = MyBase.DiffToView(m_structSettings.VarFan2SettingBySpeed.Diff)
            dg_table(m_intRowIndex, 2) = "VarFan2Setting.Diff"
            ' Rows listed in Decimal_rows are the decimal-valued ones: here the three temperature
            ' rows and the two voltage rows, but not the speed or MV day rows.
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            ' The row counter only moves on in column 3, after the label, value and key have been
            ' written at the same index.
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Temperature") & " " & Language.Item("SM_Band") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = MyBase.DiffToView(m_structSettings.VarFan2SettingBySpeed.Band_Width)
            dg_table(m_intRowIndex, 2) = "VarFan2Setting.Band_Width"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_MV") & " " & Language.Item("SM_Off") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = MyBase.DiffToView(m_structSettings.VarFan2SettingBySpeed.MV_Off)
            dg_table(m_intRowIndex, 2) = "VarFan2Setting.MV_Off"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            ' Each pass adds two rows, minimum then maximum, so with a count of 2 the keys come
            ' out as min0, max0, min1, max1.
            For i = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
                dg_table.AddRow()

                ' By speed, every pair gets the same plain label. Otherwise the curve choice
                ' decides whether a per-point prefix is added.
                Select Case m_enumVarFanBy

                    Case VAR_FAN_BY.SPEED
                        dg_table(m_intRowIndex) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                    Case Else
                        ' If the curve is none of the three listed values, no label is written for
                        ' this row, though its value and key still are.
                        Select Case m_enumSmartCurve
                            Case enumSmartCurve.Curve_1
                                dg_table(m_intRowIndex) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_2
                                ' The language key is built from the loop index: on the second
                                ' pass, i = 1 gives "SM_Speed_2_Point1"; Curve_3 uses the
                                ' "SM_Speed_4_Point" keys the same way.
                                dg_table(m_intRowIndex) = Language.Item("SM_Speed_2_Point" & i) & " " & Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_3
                                dg_table(m_intRowIndex) = Language.Item("SM_Speed_4_Point" & i) & " " & Language.Item("SM_Minimum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                        End Select

                End Select

                ' min(i) and max(i) must have at least NUM_OF_ROW_FOR_CYCLE_AND_CURVE entries, or
                ' this indexing fails.
                dg_table(m_intRowIndex, 1) = m_structSettings.VarFan2SettingBySpeed.min(i)
                dg_table(m_intRowIndex, 2) = "VarFan2Setting.min" & i.ToString
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

                ' The maximum row mirrors the minimum row's labelling rules, so a pair at the same
                ' i always shares its point prefix.
                dg_table.AddRow()
                Select Case m_enumVarFanBy
                    Case VAR_FAN_BY.SPEED
                        dg_table(m_intRowIndex) = Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                    Case Else
                        Select Case m_enumSmartCurve
                            Case enumSmartCurve.Curve_1
                                dg_table(m_intRowIndex) = Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_2
                                dg_table(m_intRowIndex) = Language.Item("SM_Speed_2_Point" & i) & " " & Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_3
                                dg_table(m_intRowIndex) = Language.Item("SM_Speed_4_Point" & i) & " " & Language.Item("SM_Maximum") & " " & Language.Item("SM_Speed") & " " & "(%)"
                        End Select

                End Select

                dg_table(m_intRowIndex, 1) = m_structSettings.VarFan2SettingBySpeed.max(i)
                dg_table(m_intRowIndex, 2) = "VarFan2Setting.max" & i.ToString
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            Next

            ' The MV day value is not converted and not listed in Decimal_rows, so it is shown as
            ' a whole stored number.
            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_MV") & " " & Language.Item("SM_Day")
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFan2SettingBySpeed.MV_FromDay
            dg_table(m_intRowIndex, 2) = "VarFan2Setting.MV_FromDay"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)


            dg_table.AddRow()
            ' Voltage limits are shown unconverted but are listed in Decimal_rows, unlike the
            ' percentage rows.
            dg_table(m_intRowIndex) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Volt")
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFan2SettingBySpeed.Volt_Min
            dg_table(m_intRowIndex, 2) = "VarFan2Setting.Volt_Min"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Maximum") & " " & Language.Item("SM_Volt")
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFan2SettingBySpeed.Volt_Max
            dg_table(m_intRowIndex, 2) = "VarFan2Setting.Volt_Max"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Adds nine rows for the variable heater: a title, three temperature rows, minimum and maximum
    ''' percentage, a sensor combo row and two voltage rows.
    ''' </summary>
    Private Sub AddVarHeatSettingRows(ByRef dg_table As datagridTable)
        ' Unlike the fan-2 check, any analog output carrying the VAR_HEATER function enables this
        ' block.
        If (m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_HEATER)) Then
            dg_table.AddRow()
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            dg_table(increase(m_intRowIndex)) = Language("SM_Var").ToString.ToUpper() & " " & Language("SM_Heat").ToString.ToUpper()

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Temperature") & " " & Language.Item("SM_On") & " " & m_strDegree
            ' On, off and band temperatures all pass through DiffToView and are listed as decimal
            ' rows.
            dg_table(m_intRowIndex, 1) = MyBase.DiffToView(m_structSettings.VariableHeatsetting.Diff_On)
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.Diff_On"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Temperature") & " " & Language.Item("SM_Off") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = MyBase.DiffToView(m_structSettings.VariableHeatsetting.Diff_Off)
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.Diff_Off"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Temperature") & " " & Language.Item("SM_Band") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = MyBase.DiffToView(m_structSettings.VariableHeatsetting.Band_Width)
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.Band_Width"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            ' The percentage limits are written unconverted and left out of Decimal_rows.
            dg_table(m_intRowIndex) = Language.Item("SM_Minimum") & " (%)"
            dg_table(m_intRowIndex, 1) = m_structSettings.VariableHeatsetting.min
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.min"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Maximum") & " (%)"
            dg_table(m_intRowIndex, 1) = m_structSettings.VariableHeatsetting.max
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.max"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Sensor")
            ' The stored Sensor value is used as an index into m_listStrSensor3Combo, so it must
            ' lie between 0 and Count - 1 to show its text.
            dg_table(m_intRowIndex, 1) = m_listStrSensor3Combo(m_structSettings.VariableHeatsetting.Sensor)
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.Sensor"
            ' Column 3 takes the current index without advancing it, because the advance happens
            ' inside the define_grid_cell_combo call below.
            dg_table(m_intRowIndex, 3) = m_intRowIndex
            ' Registers this row in combo_rows as a "Temperature3Sensor" combo whose highest
            ' choice is Count - 1. For example, a three-entry list allows choices 0 to 2.
            define_grid_cell_combo(CShort(increase(m_intRowIndex)), m_listStrSensor3Combo.Count - 1, "Temperature3Sensor", combo_rows)

            dg_table.AddRow()
            ' The two voltage rows close the block and are listed as decimal rows, matching the
            ' fan-2 voltage rows.
            dg_table(m_intRowIndex) = Language.Item("SM_Minimum") & " " & Language.Item("SM_Volt")
            dg_table(m_intRowIndex, 1) = m_structSettings.VariableHeatsetting.Volt_Min
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.Volt_Min"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)


            dg_table.AddRow()
            dg_table(m_intRowIndex) = Language.Item("SM_Maximum") & " " & Language.Item("SM_Volt")
            dg_table(m_intRowIndex, 1) = m_structSettings.VariableHeatsetting.Volt_Max
            dg_table(m_intRowIndex, 2) = "VariableHeatsetting.Volt_Max"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If
    End Sub


End Class
