' Fills the system-parameters grid with one row per setting, in a fixed order, using the values in
' m_structSystemParameters and the option lists the class holds. Most rows follow one pattern:
' AddRow, then column 0 gets a translated label, column 1 the current value, column 2 a key string
' and column 3 the row index. Utilities.increase then moves the shared counter m_intRowIndex on.
' Rows picked from a list also register a combo definition in combo_rows, numeric rows add a
' display format to Cellformat, and relay rows record their grid position in
' m_listIntRelaysRowsIndexes. Which rows appear, and which combo list they use, depends on the
' controller type and its minor version.
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cSmartTable

#Region "This Region for Table 0 System Parameters Table"

    ''' <summary>
    ''' Every cell is written at m_intRowIndex right after AddRow, so on entry the counter must
    ''' equal the index of the row AddRow appends.
    ''' </summary>
    Private Sub UpdateDataGridSmart_Ver_2(ByRef dg_table As DalnoMex.datagridTable)
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table0")
        ' Column 1 shows the list entry at the stored index, so Temp_Curve must lie within
        ' m_listStrTempCurve; for example, Temp_Curve = 2 shows the third entry. The same rule
        ' holds for every list-backed row below.
        dg_table(m_intRowIndex, 1) = m_listStrTempCurve.Item(m_structSystemParameters.Temp_Curve)
        dg_table(m_intRowIndex, 2) = "System.Curve"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' The combo gets as many choices as the list has entries, plus a resource key naming those
        ' choices. Passing Nothing as the last argument leaves the list itself out, unlike the
        ' tunnel and relay rows.
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTempCurve.Count, "SM_Curve_Point", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table27")
        dg_table(m_intRowIndex, 1) = m_listStrVarFanBy.Item(m_structSystemParameters.Var_Fan_By)
        dg_table(m_intRowIndex, 2) = "System.Var_Fan_By"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrVarFanBy.Count, "SM_VarFanBy", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table1")
        dg_table(m_intRowIndex, 1) = m_listStrTemp3_In_Out.Item(m_structSystemParameters.Temp3_In_Out)
        dg_table(m_intRowIndex, 2) = "System.Temp3"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrTemp3_In_Out.Count, "SM_Temp_Sys", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table2")
        dg_table(m_intRowIndex, 1) = m_listStrAllow_Natural.Item(m_structSystemParameters.Allow_Natural)
        dg_table(m_intRowIndex, 2) = "System.Natural.Vent"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex), m_listStrAllow_Natural.Count, "SM_NO_YES", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table3")
        ' The tunnel option list is chosen in two steps: first by the triac flag, then by the
        ' relay count looked up for the current type. Tunnel_Fan then indexes into the resulting
        ' list.
        dg_table(m_intRowIndex, 1) = m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType))(m_structSystemParameters.Tunnel_Fan)
        dg_table(m_intRowIndex, 2) = "System.Tunnel.Fan"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Here the chosen list is passed as the last argument, so the combo offers exactly the
        ' entries that column 1 was read from.
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                         m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType)).Count,
                                         "Tunnel", combo_rows, Nothing, m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType)))

        Dim i_ind As Int16
        Dim i_relay_idx As RelaysNames
        Dim i_device_id As DalnoMex.DeviceID
        Dim i_header As String
        Dim i_list As List(Of Object)


        ' Walks every element of Relays. CShort keeps the bound within the Int16 range of i_ind.
        For i_ind = 0 To CShort(m_structSystemParameters.Relays.Length - 1)
            ' Relay names are one-based: element 0 maps to RelaysNames value 1, element 1 to value
            ' 2, and so on.
            i_relay_idx = CType(i_ind + 1, RelaysNames)

            ' Relays the helper reports as absent for this type get no row, so the grid rows do
            ' not follow the Relays array numbering one to one.
            If m_objRelayHelper.RelayExist(i_relay_idx, m_enumSmartType) Then
                dg_table.AddRow()
                i_device_id = m_structSystemParameters.Relays(i_ind).DeviceID
                i_header = m_objRelayHelper.GetRelayHeaderForRelay(i_relay_idx, m_enumSmartType)

                dg_table(m_intRowIndex, 0) = i_header
                ' The option list is fetched before the value text, and both its count and its
                ' contents go into the combo definition.
                i_list = m_objRelayHelper.GetRelayOptionBYRelayNumber(i_relay_idx, m_enumSmartType, False)
                ' The displayed value is the helper's text for the stored DeviceID, not a list
                ' index. This row writes nothing into columns 2 and 3.
                dg_table(m_intRowIndex, 1) = m_objRelayHelper.GetDeviceIDString(i_relay_idx, i_device_id, m_enumSmartType)
                Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                 i_list.Count,
                                                 "RelayOption", combo_rows, Nothing, i_list)

                ' Utilities.increase has already moved the counter past this row, so m_intRowIndex
                ' - 1 is the row just filled. The map ties each shown relay to its grid row.
                m_listIntRelaysRowsIndexes.Add(i_relay_idx, m_intRowIndex - 1)
            End If
        Next i_ind


        ' The first analog output row is added for every type; only the combo definition below
        ' depends on the type.
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table12")
        ' The stored value is cast to Analog_Outputs and used as the key into m_listAnalog1.
        dg_table(m_intRowIndex, 1) = m_listAnalog1(CType(m_structSystemParameters.Ana_Output1, Analog_Outputs))
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput1"
        dg_table(m_intRowIndex, 3) = m_intRowIndex

        ' The analog combo lists are chosen by m_enumOriginalSmartType, not by m_enumSmartType.
        Select Case m_enumOriginalSmartType
            Case SmartType.Smart64, SmartType.Smart64x, SmartType.Smart64Torino, SmartType.Smart64Plus,
                 SmartType.Smart64Tunnel, SmartType.Smart128, SmartType.Smart256
                ' Minor versions 0 through 5 use the older list key, and any higher minor version
                ' uses the New key. For example, minor 6 gives SM_Analog1_OutNoTriacNew.
                If (ControllerVersionMinor >= 0 AndAlso ControllerVersionMinor <= 5) Then
                    Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                     m_listAnalog1.Count,
                                                     "SM_Analog1_OutNoTriac", combo_rows, Nothing, Nothing)
                Else
                    Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                     m_listAnalog1.Count,
                                                     "SM_Analog1_OutNoTriacNew", combo_rows, Nothing, Nothing)
                End If
            Case SmartType.Smart64TriX, SmartType.Smart64TriXv, SmartType.Smart256TriX,
                 SmartType.Smart128TriFan
                Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                 m_listAnalog1.Count,
                                                 "SM_Analog1_Out", combo_rows, Nothing, Nothing)
            ' The two battery types define no combo for this row.
            Case SmartType.Smart64Bat
            Case SmartType.Smart288Bat
        End Select
        ' The second analog output row exists only for the types listed here; the battery types
        ' and any unlisted type get no row at all.
        Select Case m_enumOriginalSmartType
            Case SmartType.Smart64, SmartType.Smart64x, SmartType.Smart64Torino, SmartType.Smart64Plus,
                 SmartType.Smart64Tunnel, SmartType.Smart128, SmartType.Smart256
                ' Both branches build the same row and differ only in the combo key:
                ' SM_Analog2_Out for minor 0 to 5, SM_Analog2_Out_New above that.
                If (ControllerVersionMinor >= 0 AndAlso ControllerVersionMinor <= 5) Then

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                    dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
                    dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                    dg_table(m_intRowIndex, 3) = m_intRowIndex
                    Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                     m_listAnalog2.Count,
                                                     "SM_Analog2_Out", combo_rows, Nothing, Nothing)
                Else

                    dg_table.AddRow()
                    dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                    dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
                    dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                    dg_table(m_intRowIndex, 3) = m_intRowIndex
                    Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                     m_listAnalog2.Count,
                                                     "SM_Analog2_Out_New", combo_rows, Nothing, Nothing)


                End If
            ' These types always use SM_Analog2_Out, whatever the minor version.
            Case SmartType.Smart64TriX, SmartType.Smart64TriXv, SmartType.Smart256TriX,
                 SmartType.Smart128TriFan
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                dg_table(m_intRowIndex, 1) = m_listAnalog2(CType(m_structSystemParameters.Ana_Output2, Analog_Outputs))
                dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                dg_table(m_intRowIndex, 3) = m_intRowIndex
                Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                                 m_listAnalog2.Count,
                                                 "SM_Analog2_Out", combo_rows, Nothing, Nothing)
            Case SmartType.Smart64Bat
            Case SmartType.Smart288Bat
        End Select

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table14")
        ' Dig_In_2 must be a valid index into m_listStrm_Digital, since both the shown text and
        ' the combo size come from that list.
        dg_table(m_intRowIndex, 1) = m_listStrm_Digital.Item(m_structSystemParameters.Dig_In_2)
        dg_table(m_intRowIndex, 2) = "System.DigitalIn2"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                         m_listStrm_Digital.Count,
                                         "SM_Digital", combo_rows, Nothing, Nothing)
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table15")
        dg_table(m_intRowIndex, 1) = m_listStrm_Pot(m_structSystemParameters.Pot)
        dg_table(m_intRowIndex, 2) = "System.Potentiometer"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                         m_listStrm_Pot.Count,
                                         "SM_Pot", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table16")
        ' This is a free numeric entry, so no combo is defined. The format string goes into
        ' Cellformat under the row index before the counter moves.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Cal_Steps
        dg_table(m_intRowIndex, 2) = "System.Cal.Steps"
        Cellformat.Add(m_intRowIndex, "0.0")
        ' A single increase call both supplies column 3 and advances the counter, because rows
        ' without a combo have no define_grid_cell_combo call to do it.
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table17")
        dg_table(m_intRowIndex, 1) = m_listStrm_History.Item(m_structSystemParameters.History_Res)
        dg_table(m_intRowIndex, 2) = "System.History"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                         m_listStrm_History.Count,
                                         "SM_Hist_Res", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table18")
        ' Hour and minute are each zero-padded to two digits, so 7 and 5 are shown as 07:05.
        dg_table(m_intRowIndex, 1) = String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Hour) & ":" & String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Minute)
        dg_table(m_intRowIndex, 2) = "System.Time"
        Cellformat.Add(m_intRowIndex, "0.00:00")
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table19")
        ' The unit and baud rate rows set only columns 0 and 1; they get no key, no index and no
        ' combo.
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(Utilities.increase(m_intRowIndex), 1) = m_structSystemParameters.Unit

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table20")


        ' The baud label key is built by appending the stored value, so BaudRate 3 looks up
        ' SM_Baud_Rate3.
        dg_table(Utilities.increase(m_intRowIndex), 1) = Language("SM_Baud_Rate" & m_structSystemParameters.BaudRate)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table21")
        ' Index 0 of each curtain array is the open value and index 1 the close value, matching
        ' the keys written to column 2.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_1(0)
        dg_table(m_intRowIndex, 2) = "System.Curt1.Open"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table22")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_1(1)
        dg_table(m_intRowIndex, 2) = "System.Curt1.Close"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table23")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_2(0)
        dg_table(m_intRowIndex, 2) = "System.Curt2.Open"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table24")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_2(1)
        dg_table(m_intRowIndex, 2) = "System.Curt2.Close"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = Utilities.increase(m_intRowIndex)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table25")
        ' Empty house reuses the SM_NO_YES choices of the natural ventilation row, so its stored
        ' value must index m_listStrm_Empty_House.
        dg_table(m_intRowIndex, 1) = m_listStrm_Empty_House.Item(m_structSystemParameters.Empty_House)
        dg_table(m_intRowIndex, 2) = "System.Empty.House"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                         m_listStrm_Empty_House.Count,
                                         "SM_NO_YES", combo_rows, Nothing, Nothing)

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table26")
        ' Temp_Unit indexes m_listStrTempUnit and must lie within its count. This is the last row,
        ' and it leaves m_intRowIndex one past it.
        dg_table(m_intRowIndex, 1) = m_listStrTempUnit.Item(m_structSystemParameters.Temp_Unit)
        dg_table(m_intRowIndex, 2) = "System.Temp_Unit"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        Utilities.define_grid_cell_combo(Utilities.increase(m_intRowIndex),
                                         m_listStrTempUnit.Count,
                                         "SM_Temp_Unit", combo_rows, Nothing, Nothing)

    End Sub
#End Region
End Class
