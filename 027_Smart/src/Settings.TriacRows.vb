' Adds the TRIAC fan block of rows to a settings grid, in one of two variants: one with single
' minimum and maximum speeds, and one with a minimum and maximum pair per curve point. Both
' methods read from m_structSettings and write through the shared class counters m_intRowIndex,
' m_intHeaderRowIndex and m_intDecimalRowIndex. They also insert into header_rows_list and
' Decimal_rows, so row positions in those lists stay tied to the grid rows these calls create.
' Each row stores a display label in the Name column, a value in column 1, a field key string in
' column 2, and in column 3 the result of increase(m_intRowIndex).
Imports Smart.SmartCurve
Imports DalnoMex

Partial Public Class Settings
    Inherits cSmartTable


    ''' <summary>
    ''' Does nothing unless TRIAC is among the configured analog output functions, so rows and
    ''' counters are left untouched when no TRIAC output exists.
    ''' </summary>
    Private Sub AddTriacSettingRows(ByRef dg_table As datagridTable)

        If (m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC)) Then
            dg_table.AddRow()
            ' The first row is a section header: its grid index is recorded in header_rows_list,
            ' and it gets a label but no value or key.
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            ' The header label is the upper-cased "SM_Var" and "SM_Fan" texts followed by the
            ' digit 1.
            dg_table(increase(m_intRowIndex), CATEGORY_COLUMNS.Name) = Language("SM_Var").ToString().ToUpper() & " " & Language("SM_Fan").ToString().ToUpper & 1
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
            ' Temperature values pass through DiffToView before display, and their rows are
            ' recorded in Decimal_rows; the speed and day rows below are written raw and are not
            ' recorded.
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.TriacSetting.Diff)
            ' Column 2 holds the key naming the settings field that the row shows.
            dg_table(m_intRowIndex, 2) = "TriacSetting.Diff"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Temperature") & " " & Language("SM_Band") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.TriacSetting.Band_Width)
            dg_table(m_intRowIndex, 2) = "TriacSetting.Band_Width"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_MV") & " " & Language("SM_Off") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.TriacSetting.MV_Off)
            dg_table(m_intRowIndex, 2) = "TriacSetting.MV_Off"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
            ' Minimum and maximum speed are shown as percentages straight from the struct fields.
            dg_table(m_intRowIndex, 1) = m_structSettings.TriacSetting.min
            dg_table(m_intRowIndex, 2) = "TriacSetting.min"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
            dg_table(m_intRowIndex, 1) = m_structSettings.TriacSetting.max
            dg_table(m_intRowIndex, 2) = "TriacSetting.max"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_MV") & " " & Language("SM_Day")
            dg_table(m_intRowIndex, 1) = m_structSettings.TriacSetting.MV_FromDay
            dg_table(m_intRowIndex, 2) = "TriacSetting.MV_FromDay"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If
    End Sub

    ''' <summary>
    ''' Same layout as AddTriacSettingRows, but it reads TriacSettingBySpeed and repeats the minimum
    ''' and maximum rows once per curve point. It writes the same "TriacSetting." key strings as the
    ''' first variant.
    ''' </summary>
    Private Sub AddTriacSettingRowsBySpeed(ByRef dg_table As datagridTable)
        ' i is a Byte, and it indexes the min and max arrays and the key suffix.
        Dim i As Byte = 0


        If (m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.TRIAC)) Then
            dg_table.AddRow()
            header_rows_list.Insert(increase(m_intHeaderRowIndex), m_intRowIndex)
            dg_table(increase(m_intRowIndex), CATEGORY_COLUMNS.Name) = Language("SM_Var").ToString().ToUpper() & " " & Language("SM_Fan").ToString().ToUpper & 1
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
            ' The temperature rows match the single-setting variant, and they keep the
            ' "TriacSetting." keys even though the values come from TriacSettingBySpeed.
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.TriacSettingBySpeed.Diff)
            dg_table(m_intRowIndex, 2) = "TriacSetting.Diff"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Temperature") & " " & Language("SM_Band") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.TriacSettingBySpeed.Band_Width)
            dg_table(m_intRowIndex, 2) = "TriacSetting.Band_Width"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_MV") & " " & Language("SM_Off") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.TriacSettingBySpeed.MV_Off)
            dg_table(m_intRowIndex, 2) = "TriacSetting.MV_Off"
            Decimal_rows.Insert(increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            ' Each pass adds two rows, a minimum and then a maximum; for example, a row count of 2
            ' gives keys TriacSetting.min0, max0, min1 and max1, in that order.
            For i = 0 To NUM_OF_ROW_FOR_CYCLE_AND_CURVE - 1
                dg_table.AddRow()
                ' The label depends first on the fan mode: Speed mode uses the plain label, and
                ' other modes pick a label by the selected curve.
                Select Case m_enumVarFanBy
                    Case VAR_FAN_BY.Speed : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
                    Case Else
                        Select Case m_enumSmartCurve
                            Case enumSmartCurve.Curve_1 : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
                            ' Curve_2 and Curve_3 prefix the label with a per-point text whose
                            ' resource key ends in i, such as "SM_Speed_2_Point0". If
                            ' m_enumSmartCurve matches none of the three cases, no Name is written
                            ' for the row.
                            Case enumSmartCurve.Curve_2 : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Speed_2_Point" & i) & " " & Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_3 : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Speed_4_Point" & i) & " " & Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
                        End Select

                End Select

                dg_table(m_intRowIndex, 1) = m_structSettings.TriacSettingBySpeed.min(i)
                ' The point index is appended to the key, so each row of a pair maps to its own
                ' array element.
                dg_table(m_intRowIndex, 2) = "TriacSetting.min" & i.ToString
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
                dg_table.AddRow()
                Select Case m_enumVarFanBy
                    Case VAR_FAN_BY.Speed : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
                    Case Else
                        Select Case m_enumSmartCurve
                            Case enumSmartCurve.Curve_1 : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_2 : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Speed_2_Point" & i) & " " & Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
                            Case enumSmartCurve.Curve_3 : dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_Speed_4_Point" & i) & " " & Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
                        End Select

                End Select
                ' The maximum row uses the same label rules and the same index i as its minimum
                ' row.
                dg_table(m_intRowIndex, 1) = m_structSettings.TriacSettingBySpeed.max(i)
                dg_table(m_intRowIndex, 2) = "TriacSetting.max" & i.ToString
                dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
            Next
            ' The day row comes once after all point pairs and is not repeated per point.
            dg_table.AddRow()
            dg_table(m_intRowIndex, CATEGORY_COLUMNS.Name) = Language("SM_MV") & " " & Language("SM_Day")
            dg_table(m_intRowIndex, 1) = m_structSettings.TriacSettingBySpeed.MV_FromDay
            dg_table(m_intRowIndex, 2) = "TriacSetting.MV_FromDay"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If
    End Sub


End Class
