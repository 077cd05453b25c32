' Fills the system-parameters grid for one Smart model variant, one row per setting, in a fixed
' order. Each row's column 0 holds a translated label and column 1 the current value, taken from
' m_structSystemParameters and turned into text by a lookup list or the relay helper. Column 2
' holds a "System.*" key and column 3 the row index. Rows that are edited from a list get their
' choices through define_grid_cell_combo. Relay rows are the exception: their row positions are
' recorded in m_listIntRelaysRowsIndexes instead of in the key columns.
Imports Velvono.RelayMessageFormat
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cSmartTable

    ''' <summary>
    ''' Starts at whatever m_intRowIndex already is and leaves it past the last row it adds, so it
    ''' depends on the caller's index and combo_rows state.
    ''' </summary>
    Private Sub UpdateDataGridSmart_4_Ver_3(ByRef dg_table As datagridTable)
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table0")
        ' The stored setting is used directly as an index into its display list, so it must lie
        ' between 0 and the list's count minus one.
        dg_table(m_intRowIndex, 1) = m_listStrTempCurve(m_structSystemParameters.Temp_Curve)
        dg_table(m_intRowIndex, 2) = "System.Curve"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' The combo is given the list's Count as its number of choices, which keeps the choices
        ' the same as the list used for the displayed value.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTempCurve.Count, "SM_Curve_Point", combo_rows)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table27")
        dg_table(m_intRowIndex, 1) = m_listStrVarFanBy(m_structSystemParameters.Var_Fan_By)
        dg_table(m_intRowIndex, 2) = "System.Var_Fan_By"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrVarFanBy.Count, "SM_VarFanBy", combo_rows)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table1")
        dg_table(m_intRowIndex, 1) = m_listStrTemp3_In_Out(m_structSystemParameters.Temp3_In_Out)
        dg_table(m_intRowIndex, 2) = "System.Temp3"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTemp3_In_Out.Count, "SM_Temp_Sys", combo_rows)

        Dim relayNumber As RelaysNames
        Dim relayDeviceID As DeviceID
        Dim relayHeader As String
        Dim relayOptionList As List(Of Object)
        ' The array index is zero-based while relay numbers start at 1, so element i describes
        ' relay i + 1.
        For i As Short = 0 To m_structSystemParameters.Relays.Length - 1
            relayNumber = i + 1
            ' A relay that the helper reports as absent for this Smart type gets no row and no
            ' entry in the relay row map.
            If (Not m_objRelayHelper.RelayExist(relayNumber, m_enumSmartType)) Then Continue For
            dg_table.AddRow()
            relayDeviceID = m_structSystemParameters.Relays(i).DeviceID
            relayHeader = m_objRelayHelper.GetRelayHeaderForRelay(relayNumber, m_enumSmartType)
            dg_table(m_intRowIndex, 0) = relayHeader
            relayOptionList = m_objRelayHelper.GetRelayOptionBYRelayNumber(relayNumber, m_enumSmartType, False)
            dg_table(m_intRowIndex, 1) = m_objRelayHelper.GetDeviceIDString(relayNumber, relayDeviceID, m_enumSmartType)

            ' The option objects themselves are passed to the combo, rather than only a resource
            ' key as in the other rows.
            define_grid_cell_combo(increase(m_intRowIndex), relayOptionList.Count, "RelayOption", combo_rows, , relayOptionList)
            ' Subtracting one points back at the row just filled, because increase was applied to
            ' the index in the call above.
            m_listIntRelaysRowsIndexes.Add(relayNumber, m_intRowIndex - 1)
        Next

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table12")
        dg_table(m_intRowIndex, 1) = m_listAnalog1(CType(m_structSystemParameters.Ana_Output1, Analog_Outputs))
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput1"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Only these two original types get an analog combo; any other type keeps the Analog
        ' Output 1 row without one.
        Select Case m_enumOriginalSmartType
            Case SmartType._3TriacNewFW
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_OutNoTriacNew", combo_rows)
            Case SmartType._4Before30NoOilLevelFW
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_Out", combo_rows)
        End Select
        ' Analog Output 2 gets a row only for these two types, and each uses its own combo
        ' resource key.
        Select Case m_enumOriginalSmartType
            Case SmartType._3TriacNewFW
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
                dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                dg_table(m_intRowIndex, 3) = m_intRowIndex
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out_New", combo_rows)
            Case SmartType._4Before30NoOilLevelFW
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
                dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                dg_table(m_intRowIndex, 3) = m_intRowIndex
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out", combo_rows)
        End Select

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table17")
        dg_table(m_intRowIndex, 1) = m_listStrm_History(m_structSystemParameters.History_Res)
        dg_table(m_intRowIndex, 2) = "System.History"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_History.Count, "SM_Hist_Res", combo_rows)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table18")
        ' Hour and minute are padded to two digits, so 7 and 5 display as "07:05".
        dg_table(m_intRowIndex, 1) = String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Hour) & ":" & String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Minute)
        dg_table(m_intRowIndex, 2) = "System.Time"
        Cellformat.Add(m_intRowIndex, "0.00:00")
        ' Column 3 takes the value returned by increase, and that call also advances the row index
        ' for the next row.
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table19")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Unit
        ' The Unit row has no key, index or combo and gets only a numeric cell format.
        Cellformat.Add(increase(m_intRowIndex), "0.00")

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table20")
        ' The language key is built by appending the raw baud-rate value, so a value of 9600 looks
        ' up "SM_Baud_Rate9600". The row gets no key or combo.
        dg_table(increase(m_intRowIndex), 1) = Language("SM_Baud_Rate" & m_structSystemParameters.BaudRate)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table25")
        dg_table(m_intRowIndex, 1) = m_listStrm_Empty_House(m_structSystemParameters.Empty_House)
        dg_table(m_intRowIndex, 2) = "System.Empty.House"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Empty_House.Count, "SM_NO_YES", combo_rows)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table26")
        dg_table(m_intRowIndex, 1) = m_listStrTempUnit(m_structSystemParameters.Temp_Unit)
        dg_table(m_intRowIndex, 2) = "System.Temp_Unit"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Temperature unit is the last row, so m_intRowIndex ends one past it.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTempUnit.Count, "SM_Temp_Unit", combo_rows)
    End Sub
End Class
