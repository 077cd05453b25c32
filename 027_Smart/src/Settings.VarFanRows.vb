' Adds the variable-fan section to the settings grid, but only when the variable fan is one of the
' configured analog output functions. It appends one title row and eight setting rows to the
' shared datagridTable. Each row holds a localized label, a value from
' m_structSettings.VarFanSetting, that field's path as text and a row number. The counters
' m_intRowIndex, m_intHeaderRowIndex and m_intDecimalRowIndex move forward through increase as the
' rows are added.
Imports DalnoMex

Partial Public Class Settings
    Inherits cSmartTable

    Private Sub AddVarFanSettingRows(ByRef dg_table As datagridTable)
        ' Without a VAR_FAN output function, no row is added and no counter moves.
        If m_listEnumAnalogOutputsFunctions.Contains(Analog_Outputs.VAR_FAN) Then
            dg_table.AddRow()
            ' The title row's index is stored in header_rows_list at the next header slot, before
            ' the title text is written.
            header_rows_list.Insert(utilities.increase(m_intHeaderRowIndex), m_intRowIndex)
            If m_enumSmartType = SmartType.Elleren_Quavovel_Generator Then
                dg_table(increase(m_intRowIndex), 0, -1) = String.Concat((Language("SM_Var")).ToString().ToUpper(), " ", (Language("SM_Fan")).ToString().ToUpper())
            Else
                ' For every other smart type, String.Concat appends the number 2 after the two
                ' translated words; the generator type gets no suffix.
                dg_table(increase(m_intRowIndex), 0, -1) = String.Concat((Language("SM_Var")).ToString().ToUpper(), " ", (Language("SM_Fan")).ToString().ToUpper(), 2)
            End If

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Diff") & " " & m_strDegree
            ' Temperature values go through DiffToView and their labels end in m_strDegree. Five
            ' rows are listed in Decimal_rows: the three temperature rows and the two volt rows.
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSetting.Diff)
            dg_table(m_intRowIndex, 2) = "VarFanSetting.Diff"
            Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
            ' Column 3 is written last because passing m_intRowIndex to increase is what moves it
            ' on to the next row.
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Temperature") & " " & Language("SM_Band") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSetting.Band_Width)
            dg_table(m_intRowIndex, 2) = "VarFanSetting.Band_Width"
            Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_MV") & " " & Language("SM_Off") & " " & m_strDegree
            dg_table(m_intRowIndex, 1) = DiffToView(m_structSettings.VarFanSetting.MV_Off)
            dg_table(m_intRowIndex, 2) = "VarFanSetting.MV_Off"
            Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Speed") & " " & "(%)"
            ' Speed limits are shown unconverted as percentages, and they are not added to
            ' Decimal_rows.
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSetting.min
            dg_table(m_intRowIndex, 2) = "VarFanSetting.min"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Speed") & " " & "(%)"
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSetting.max
            dg_table(m_intRowIndex, 2) = "VarFanSetting.max"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_MV") & " " & Language("SM_Day")
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSetting.MV_FromDay
            dg_table(m_intRowIndex, 2) = "VarFanSetting.MV_FromDay"
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Minimum") & " " & Language("SM_Volt")
            ' Volt limits skip DiffToView but are still listed as decimal rows.
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSetting.Volt_Min
            dg_table(m_intRowIndex, 2) = "VarFanSetting.Volt_Min"
            Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

            dg_table.AddRow()
            dg_table(m_intRowIndex, 0) = Language("SM_Maximum") & " " & Language("SM_Volt")
            dg_table(m_intRowIndex, 1) = m_structSettings.VarFanSetting.Volt_Max
            dg_table(m_intRowIndex, 2) = "VarFanSetting.Volt_Max"
            Decimal_rows.Insert(utilities.increase(m_intDecimalRowIndex), m_intRowIndex)
            dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        End If
    End Sub
End Class
