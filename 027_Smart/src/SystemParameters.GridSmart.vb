' Fills the system-parameters grid, one row per setting, in a fixed order. Each row gets a
' translated label in column 0 and the current value in column 1, and most rows also get a dotted
' key in column 2 and their own row number in column 3. Combo rows then register their option list
' through define_grid_cell_combo, and numeric rows register a display format in Cellformat.
' m_intRowIndex is the shared cursor: it must name the row AddRow just appended, and every row
' advances it once through increase. Relay rows appear only for relays that exist for the current
' type, so their positions vary and are recorded in m_listIntRelaysRowsIndexes.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cSmartTable





    ''' <summary>
    ''' Rows are appended to dg_table in place, so on entry m_intRowIndex must already equal the
    ''' index of the next row AddRow creates, or every write lands on the wrong row.
    ''' </summary>
    Private Sub UpdateDataGridSmart(ByRef dg_table As datagridTable)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table0")
        ' Combo rows show the list entry at the stored number, so the stored setting must be a
        ' valid position in that list or the lookup fails.
        dg_table(m_intRowIndex, 1) = m_listStrTempCurve(m_structSystemParameters.Temp_Curve)
        dg_table(m_intRowIndex, 2) = "System.Curve"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTempCurve.Count, "SM_Curve_Point", combo_rows, Nothing, Nothing)


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table1")
        dg_table(m_intRowIndex, 1) = m_listStrTemp3_In_Out(m_structSystemParameters.Temp3_In_Out)
        dg_table(m_intRowIndex, 2) = "System.Temp3"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTemp3_In_Out.Count, "SM_Temp_Sys", combo_rows, Nothing, Nothing)


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table2")
        dg_table(m_intRowIndex, 1) = m_listStrAllow_Natural(m_structSystemParameters.Allow_Natural)
        dg_table(m_intRowIndex, 2) = "System.Natural.Vent"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrAllow_Natural.Count, "SM_NO_YES", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table3")
        ' The tunnel options are picked in three steps: by the triac flag, then by the relay count
        ' for the current smart type, then by the stored Tunnel_Fan value; the same nested list is
        ' also handed to the combo as its items.
        dg_table(m_intRowIndex, 1) = m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType))(m_structSystemParameters.Tunnel_Fan)
        dg_table(m_intRowIndex, 2) = "System.Tunnel.Fan"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType)).Count, "Tunnel", combo_rows, Nothing, m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType)))

        ' Relays(0) maps to relay name 1, since the enum value is the array position plus one.
        For _intIndex As Int16 = 0 To m_structSystemParameters.Relays.Length - 1
            Dim _enumRelayNames As RelaysNames = _intIndex + 1
            Dim _boolExist As Boolean = m_objRelayHelper.RelayExist(_enumRelayNames, m_enumSmartType)
            ' Relays missing for this smart type get no row at all, so the rows after this loop
            ' shift by the number of skipped relays.
            If _boolExist Then
                dg_table.AddRow()
                Dim _enumDeviceIDs As DeviceID = m_structSystemParameters.Relays(_intIndex).DeviceID
                Dim _strRelayName As String = m_objRelayHelper.GetRelayHeaderForRelay(_enumRelayNames, m_enumSmartType)
                dg_table(m_intRowIndex, 0) = _strRelayName
                Dim _listStrRelayOptions As List(Of Object) = m_objRelayHelper.GetRelayOptionBYRelayNumber(_enumRelayNames, m_enumSmartType, False)
                dg_table(m_intRowIndex, 1) = m_objRelayHelper.GetDeviceIDString(_enumRelayNames, _enumDeviceIDs, m_enumSmartType)
                ' Relay rows carry no key or index in columns 2 and 3, and their options come from
                ' the relay helper rather than a fixed list name.
                define_grid_cell_combo(increase(m_intRowIndex), _listStrRelayOptions.Count, "RelayOption", combo_rows, Nothing, _listStrRelayOptions)
                ' The cursor has already moved past this row, so one is subtracted to record the
                ' row just filled, letting later code find a relay's row by its name.
                m_listIntRelaysRowsIndexes.Add(_enumRelayNames, m_intRowIndex - 1)
            End If

        Next


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table12")
        dg_table(m_intRowIndex, 1) = m_listAnalog1(m_structSystemParameters.Ana_Output1)
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput1"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Only the 300 type uses the no-triac option set; every other type gets the regular analog
        ' set, while the stored value is looked up in m_listAnalog1 either way.
        If m_enumSmartType = SmartType._300 Then
            define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_OutNoTriac", combo_rows, Nothing, Nothing)
        Else
            define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_Out", combo_rows, Nothing, Nothing)
        End If

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
        dg_table(m_intRowIndex, 1) = m_listAnalog2(m_structSystemParameters.Ana_Output2)
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table14")
        dg_table(m_intRowIndex, 1) = m_listStrm_Digital(m_structSystemParameters.Dig_In_2)
        dg_table(m_intRowIndex, 2) = "System.DigitalIn2"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Digital.Count, "SM_Digital", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table15")
        dg_table(m_intRowIndex, 1) = m_listStrm_Pot(m_structSystemParameters.Pot)
        dg_table(m_intRowIndex, 2) = "System.Potentiometer"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Pot.Count, "SM_Pot", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table16")
        ' Stored as a number rather than a list entry, so this row registers a one-decimal format
        ' instead of a combo.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Cal_Steps
        dg_table(m_intRowIndex, 2) = "System.Cal.Steps"
        Cellformat.Add(m_intRowIndex, "0.0")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table17")
        dg_table(m_intRowIndex, 1) = m_listStrm_History(m_structSystemParameters.History_Res)
        dg_table(m_intRowIndex, 2) = "System.History"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_History.Count, "SM_Hist_Res", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table18")
        ' Both parts are zero-padded to two digits, e.g. hour 7 and minute 5 give "07:05".
        dg_table(m_intRowIndex, 1) = String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Hour) & ":" & String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Minute)
        dg_table(m_intRowIndex, 2) = "System.Time"
        Cellformat.Add(m_intRowIndex, "0.00:00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table19")
        ' This row and the baud row get no key or index, and the index advances after the
        ' format is added.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Unit
        Cellformat.Add(m_intRowIndex, "0.00")
        increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table20")
        ' The label key is built by appending the stored rate to a fixed prefix, e.g. a BaudRate
        ' of 2 looks up "SM_Baud_Rate2"; increase is used as the row index here, so the cursor
        ' advances within this write.
        dg_table(increase(m_intRowIndex), 1) = Language("SM_Baud_Rate" & m_structSystemParameters.BaudRate)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table21")
        ' Element 0 of each curtain pair is the open value and element 1 the close value, each on
        ' its own row with a two-decimal format.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_1(0)

        dg_table(m_intRowIndex, 2) = "System.Curt1.Open"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)


        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table22")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_1(1)
        dg_table(m_intRowIndex, 2) = "System.Curt1.Close"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table23")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_2(0)

        dg_table(m_intRowIndex, 2) = "System.Curt2.Open"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table24")

        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_2(1)

        dg_table(m_intRowIndex, 2) = "System.Curt2.Close"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table25")
        dg_table(m_intRowIndex, 1) = m_listStrm_Empty_House(m_structSystemParameters.Empty_House)
        dg_table(m_intRowIndex, 2) = "System.Empty.House"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Shares the yes/no option set with the natural ventilation row; as the last row, it
        ' leaves the cursor one past the grid's final row.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Empty_House.Count, "SM_NO_YES", combo_rows, Nothing, Nothing)

    End Sub


End Class
