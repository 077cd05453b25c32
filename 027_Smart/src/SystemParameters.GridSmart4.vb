' Fills a system-parameters grid with one row per setting, in two variants: the base set, and a
' second that adds a Var_Fan_By row and a temperature-unit row. Both read current values from
' m_structSystemParameters and turn them into display text through the m_list lookup lists or
' Language keys. Each row is added at m_intRowIndex, which Utilities.increase then moves on, so
' the counter must point at the grid's next new row when either method is called. Choice rows are
' registered in combo_rows with the size of their option list, and the time and unit rows get a
' format in Cellformat. Each relay row's position is kept in m_listIntRelaysRowsIndexes, so rows
' must be added in the order shown.
Imports DalnoMex
Imports TableDefinition

Partial Public Class SystemParameters
    Inherits cSmartTable


    ''' <summary>
    ''' Builds the base row set: curve, temp3, each present relay, two analog outputs, history
    ''' resolution, clock, unit, baud rate and empty-house. Most rows follow one pattern: AddRow,
    ''' then write the label, value text, key string and row index at m_intRowIndex, then pass the
    ''' index through Utilities.increase so the next row lands one below.
    ''' </summary>
    Private Sub UpdateDataGridSmart_4(ByRef dg_table As datagridTable)
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table0")
        ' The stored Temp_Curve value is used as the position in m_listStrTempCurve, so the list's
        ' order must match the stored codes.
        dg_table(m_intRowIndex, 1) = m_listStrTempCurve(m_structSystemParameters.Temp_Curve)
        ' Column 2 holds a fixed name for the setting and column 3 the row's own position, kept
        ' alongside the display text.
        dg_table(m_intRowIndex, 2) = "System.Curve"
        dg_table(m_intRowIndex, 3) = m_intRowIndex

        ' The combo is sized by the list's Count, so every curve option is offered; increase hands
        ' over the current row index and moves the counter on.
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTempCurve.Count, "SM_Curve_Point", combo_rows)

        'temp3
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table1")
        dg_table(m_intRowIndex, 1) = m_listStrTemp3_In_Out(m_structSystemParameters.Temp3_In_Out)
        dg_table(m_intRowIndex, 2) = "System.Temp3"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTemp3_In_Out.Count, "SM_Temp_Sys", combo_rows)

        'relays
        Dim relay As RelaysNames
        Dim DeviceId As DeviceID
        Dim strHeader As String
        Dim listRelayOptions As List(Of Object)

        ' Relays is walked by position while RelaysNames is one-based: slot 0 becomes relay 1,
        ' slot 1 relay 2. Relays that RelayExist rejects for m_enumSmartType get no row, so the
        ' row count and every later row index depend on the controller type.
        For i_in As Int16 = 0 To m_structSystemParameters.Relays.Length - 1
            relay = CType(i_in + 1, RelaysNames)

            If (m_objRelayHelper.RelayExist(relay, m_enumSmartType)) Then
                dg_table.AddRow()
                DeviceId = m_structSystemParameters.Relays(i_in).DeviceID
                strHeader = m_objRelayHelper.GetRelayHeaderForRelay(relay, m_enumSmartType)
                dg_table(m_intRowIndex, 0) = strHeader
                ' The option list is fetched once and used for both the combo's size and its
                ' contents, so the two cannot disagree.
                listRelayOptions = m_objRelayHelper.GetRelayOptionBYRelayNumber(relay, m_enumSmartType, False)
                dg_table(m_intRowIndex, 1) = m_objRelayHelper.GetDeviceIDString(relay, DeviceId, m_enumSmartType)
                Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), listRelayOptions.Count, "RelayOption", combo_rows, , listRelayOptions)
                ' Once increase has moved the counter on, m_intRowIndex - 1 is the row just
                ' filled; the position is recorded per relay because relay rows carry nothing in
                ' columns 2 and 3.
                m_listIntRelaysRowsIndexes.Add(relay, m_intRowIndex - 1)
            End If
        Next

        'Ana_Output1
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table12")
        ' The stored value is cast to Analog_Outputs before the lookup, so m_listAnalog1 is read
        ' by that enum value rather than a plain number.
        dg_table(m_intRowIndex, 1) = m_listAnalog1(CType(m_structSystemParameters.Ana_Output1, Analog_Outputs))
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput1"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_OutNoTriac", combo_rows)

        'Ana_Output2
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
        dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out", combo_rows)

        'History_Res
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table17")
        dg_table(m_intRowIndex, 1) = m_listStrm_History(m_structSystemParameters.History_Res)
        dg_table(m_intRowIndex, 2) = "System.History"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrm_History.Count, "SM_Hist_Res", combo_rows)

        'Sys_Clock
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table18")
        ' Hour and minute are each padded to two digits, so 7 and 5 become "07:05".
        dg_table(m_intRowIndex, 1) = (String.Concat((String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Hour)), ":", String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Minute)))
        dg_table(m_intRowIndex, 2) = "System.Time"
        ' The format is registered before the counter advances, so it belongs to the clock row
        ' itself.
        Cellformat.Add(m_intRowIndex, "0.00:00")
        ' Column 3 takes the row index through increase in this same statement, so this line also
        ' moves to the next row; the extra -1 argument uses the table's three-argument indexer
        ' instead of the two-argument form.
        dg_table(m_intRowIndex, 3, -1) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table19")
        ' Unit is shown as stored, with a "0.00" format and no combo or key columns; the counter
        ' advances inside the Cellformat call.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Unit
        Cellformat.Add(Utilities.increase(m_intRowIndex), "0.00")

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table20")
        ' The baud rate code is appended to the language key, so a BaudRate of 3 looks up
        ' "SM_Baud_Rate3"; this row gets no combo, and the counter advances inside the row
        ' argument.
        dg_table(Utilities.increase(m_intRowIndex), 1) = Language("SM_Baud_Rate" & m_structSystemParameters.BaudRate)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table25")
        dg_table(m_intRowIndex, 1) = m_listStrm_Empty_House(m_structSystemParameters.Empty_House)
        dg_table(m_intRowIndex, 2) = "System.Empty.House"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' The empty-house flag picks its text from m_listStrm_Empty_House, and its combo uses the
        ' SM_NO_YES option set.
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrm_Empty_House.Count, "SM_NO_YES", combo_rows)

    End Sub


    ''' <summary>
    ''' Same row sequence as UpdateDataGridSmart_4, plus a Var_Fan_By row after the curve and a
    ''' Temp_Unit row at the end, so every row from temp3 on sits one lower than in the first
    ''' variant.
    ''' </summary>
    Private Sub UpdateDataGridSmart_4_Ver_2(ByRef dg_table As datagridTable)
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table0")
        dg_table(m_intRowIndex, 1) = m_listStrTempCurve(m_structSystemParameters.Temp_Curve)
        dg_table(m_intRowIndex, 2) = "System.Curve"
        dg_table(m_intRowIndex, 3) = m_intRowIndex

        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTempCurve.Count, "SM_Curve_Point", combo_rows)


        'Var_Fan_By
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table27")
        ' Var_Fan_By is looked up by position like the curve, so m_listStrVarFanBy must follow the
        ' stored codes' order.
        dg_table(m_intRowIndex, 1) = m_listStrVarFanBy(m_structSystemParameters.Var_Fan_By)
        dg_table(m_intRowIndex, 2) = "System.Var_Fan_By"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrVarFanBy.Count, "SM_VarFanBy", combo_rows)

        'temp3
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table1")
        dg_table(m_intRowIndex, 1) = m_listStrTemp3_In_Out(m_structSystemParameters.Temp3_In_Out)
        dg_table(m_intRowIndex, 2) = "System.Temp3"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTemp3_In_Out.Count, "SM_Temp_Sys", combo_rows)

        'relays
        Dim relay As RelaysNames
        Dim DeviceId As DeviceID
        Dim strHeader As String
        Dim listRelayOptions As List(Of Object)

        For i_in As Int16 = 0 To m_structSystemParameters.Relays.Length - 1
            relay = CType(i_in + 1, RelaysNames)

            If (m_objRelayHelper.RelayExist(relay, m_enumSmartType)) Then
                dg_table.AddRow()
                DeviceId = m_structSystemParameters.Relays(i_in).DeviceID
                strHeader = m_objRelayHelper.GetRelayHeaderForRelay(relay, m_enumSmartType)
                dg_table(m_intRowIndex, 0) = strHeader
                listRelayOptions = m_objRelayHelper.GetRelayOptionBYRelayNumber(relay, m_enumSmartType, False)
                dg_table(m_intRowIndex, 1) = m_objRelayHelper.GetDeviceIDString(relay, DeviceId, m_enumSmartType)
                Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), listRelayOptions.Count, "RelayOption", combo_rows, , listRelayOptions)
                ' Same relay bookkeeping as the first variant, but the recorded indexes are one
                ' higher because of the extra Var_Fan_By row above.
                m_listIntRelaysRowsIndexes.Add(relay, (m_intRowIndex - 1))
            End If
        Next


        'Ana_Output1
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table12")
        dg_table(m_intRowIndex, 1) = m_listAnalog1(CType(m_structSystemParameters.Ana_Output1, Analog_Outputs))
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput1"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_OutNoTriac", combo_rows)

        'Ana_Output2
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
        dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out", combo_rows)

        'History_Res
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table17")
        dg_table(m_intRowIndex, 1) = m_listStrm_History(m_structSystemParameters.History_Res)
        dg_table(m_intRowIndex, 2) = "System.History"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrm_History.Count, "SM_Hist_Res", combo_rows)

        'Sys_Clock
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table18")
        dg_table(m_intRowIndex, 1) = (String.Concat((String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Hour)), ":", String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Minute)))
        dg_table(m_intRowIndex, 2) = "System.Time"
        Cellformat.Add(m_intRowIndex, "0.00:00")
        ' Unlike the first variant, column 3 is set through the two-argument indexer; the counter
        ' still advances in this statement.
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table19")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Unit
        Cellformat.Add(Utilities.increase(m_intRowIndex), "0.00")


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table20")
        dg_table(Utilities.increase(m_intRowIndex), 1) = Language("SM_Baud_Rate" & m_structSystemParameters.BaudRate)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table25")
        dg_table(m_intRowIndex, 1) = m_listStrm_Empty_House(m_structSystemParameters.Empty_House)
        dg_table(m_intRowIndex, 2) = "System.Empty.House"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrm_Empty_House.Count, "SM_NO_YES", combo_rows)


        'tempUnit
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table26")
        ' Temp_Unit indexes m_listStrTempUnit the same way, and this last row leaves m_intRowIndex
        ' one past the final grid row.
        dg_table(m_intRowIndex, 1) = m_listStrTempUnit(m_structSystemParameters.Temp_Unit)
        dg_table(m_intRowIndex, 2) = "System.Temp_Unit"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTempUnit.Count, "SM_Temp_Unit", combo_rows)
    End Sub


End Class
