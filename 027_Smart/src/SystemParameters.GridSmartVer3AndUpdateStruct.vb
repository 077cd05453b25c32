' Builds the rows of a system-parameter grid and dispatches structure updates by table version.
' UpdateDataGridSmart_Ver_3 appends rows one at a time to a datagridTable: a translated label in
' column 0, the current setting in column 1, and for most rows a key string in column 2 and the
' row index in column 3. It then registers a combo or a cell format for that row. All rows share
' one cursor, m_intRowIndex, which each row block advances once through increase. Relay rows
' appear only for relays that exist on the current smart type, and their positions are kept in
' m_listIntRelaysRowsIndexes. UpdateStruct chooses one of six UpdateStruct routines from
' Table_Version and the smart type.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits cSmartTable


    'TUNNEL FAN//////////////////////////////


    Private Sub UpdateDataGridSmart_Ver_3(ByRef dg_table As DalnoMex.datagridTable)

        ' Every row block follows the same order: AddRow, fill the columns at m_intRowIndex, then
        ' exactly one call to increase. Column 1 finds its text by indexing an option list with
        ' the stored struct field, so a stored Temp_Curve of 2 shows the list's third entry. The
        ' stored value must therefore lie between 0 and Count - 1.
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table0")
        dg_table(m_intRowIndex, 1) = m_listStrTempCurve(m_structSystemParameters.Temp_Curve)
        dg_table(m_intRowIndex, 2) = "System.Curve"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' The row argument comes from increase, so the shared cursor moves past this row in the
        ' same call. The option count comes from the list that supplied column 1, which keeps the
        ' combo and the shown value in step.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTempCurve.Count, "SM_Curve_Point", combo_rows)


        '-------------Var Fan By-----------------

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table27")
        dg_table(m_intRowIndex, 1) = m_listStrVarFanBy(m_structSystemParameters.Var_Fan_By)
        dg_table(m_intRowIndex, 2) = "System.Var_Fan_By"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrVarFanBy.Count, "SM_VarFanBy", combo_rows)

        '---------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table1")
        dg_table(m_intRowIndex, 1) = m_listStrTemp3_In_Out(m_structSystemParameters.Temp3_In_Out)
        dg_table(m_intRowIndex, 2) = "System.Temp3"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTemp3_In_Out.Count, "SM_Temp_Sys", combo_rows)
        '-----------------------------------------------

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table2")
        dg_table(m_intRowIndex, 1) = m_listStrAllow_Natural(m_structSystemParameters.Allow_Natural)
        dg_table(m_intRowIndex, 2) = "System.Natural.Vent"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' SM_NO_YES is the combo name that the empty-house row further down also uses. Each of
        ' those rows reads its shown value from its own list.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrAllow_Natural.Count, "SM_NO_YES", combo_rows)
        '--------------------------------------
        dg_table.AddRow()

        'TUNNEL FAN  / TRIAC///////////////////////////////////
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table3")
        ' Tunnel fan text comes from a three-level lookup: first by whether the unit is triac,
        ' then by the relay count recorded for the current smart type, and last by the stored
        ' Tunnel_Fan selection.
        dg_table(m_intRowIndex, 1) = m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType))(m_structSystemParameters.Tunnel_Fan)
        dg_table(m_intRowIndex, 2) = "System.Tunnel.Fan"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Unlike the combos above, this call also passes the inner option list as the final
        ' argument. That is the same list that produced column 1, so the choices offered match the
        ' type's relay count.
        define_grid_cell_combo(increase(m_intRowIndex), m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType)).Count, "Tunnel", combo_rows, , m_listTunnelobj(m_boolIsTriac)(m_listIntNOFRelayForType(m_enumSmartType)))
        '-----------------------------------
        Dim one_index As Short
        Dim NOF_index As Int16
        Dim rel As RelaysNames
        Dim dev As DeviceID
        Dim relayHeader As String
        Dim relayOptionList As List(Of Object)
        Dim is_exist As Boolean
        ' The upper bound is the last array index. With eight relays the loop runs from 0 to 7 and
        ' rel takes the relay numbers 1 to 8.
        NOF_index = m_structSystemParameters.Relays.Length - 1
        For one_index = 0 To NOF_index
            rel = one_index + 1
            ' Only relays present on the current smart type get a row. A missing relay adds
            ' neither a row nor a map entry, so every later row moves up by one.
            is_exist = m_objRelayHelper.RelayExist(rel, m_enumSmartType)
            If is_exist Then
                dg_table.AddRow()
                ' The DeviceID is read by its zero-based array position, but the helper describes
                ' it through the one-based relay number rel.
                dev = m_structSystemParameters.Relays(one_index).DeviceID
                relayHeader = m_objRelayHelper.GetRelayHeaderForRelay(rel, m_enumSmartType)
                dg_table(m_intRowIndex, 0) = relayHeader

                relayOptionList = m_objRelayHelper.GetRelayOptionBYRelayNumber(rel, m_enumSmartType, False)

                dg_table(m_intRowIndex, 1) = m_objRelayHelper.GetDeviceIDString(rel, dev, m_enumSmartType)


                ' Relay rows set no key in column 2 and no index in column 3. The helper's option
                ' list both sizes the combo and supplies its items.
                define_grid_cell_combo(increase(m_intRowIndex), relayOptionList.Count, "RelayOption", combo_rows, , relayOptionList)
                ' After increase the cursor sits one past the relay row, so subtracting one
                ' records the row just filled, keyed by relay number.
                m_listIntRelaysRowsIndexes.Add(rel, m_intRowIndex - 1)
            End If
        Next

        '--------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table12")
        dg_table(m_intRowIndex, 1) = m_listAnalog1(m_structSystemParameters.Ana_Output1)
        dg_table(m_intRowIndex, 2) = "System.AnalogOutput1"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' The analog-output-1 row is added for every type, but only the traditional and
        ' semi-traditional groups get a combo. Tunnel and Basic types still call increase, so the
        ' cursor stays level with the row that was added. This choice follows
        ' m_enumOriginalSmartType, not the m_enumSmartType used for the relays.
        Select Case m_enumOriginalSmartType
            Case SmartType.traditional, SmartType.Semi_Traditional_, SmartType.Semi_Traditional_Old
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_OutNoTriacNew", combo_rows)
            Case SmartType.Semi_Traditional_New, SmartType.Semi_Traditional_NewWithoutTriac, SmartType.Semi_Traditional_OldWithoutTriac
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog1.Count, "SM_Analog1_Out", combo_rows)
            Case SmartType.tunnel, SmartType.tunnel_1_5, SmartType.tunnel_with_Drill
                increase(m_intRowIndex)
            Case SmartType.Basic
                increase(m_intRowIndex)


        End Select

        ' For tunnel and Basic types this block adds no analog-output-2 row, and it calls neither
        ' AddRow nor increase. The two other groups build the same row and differ only in the
        ' combo name.
        Select Case m_enumOriginalSmartType
            Case SmartType.traditional, SmartType.Semi_Traditional_, SmartType.Semi_Traditional_Old
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                dg_table(m_intRowIndex, 1) = m_listAnalog2(m_structSystemParameters.Ana_Output2)
                dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                dg_table(m_intRowIndex, 3) = m_intRowIndex
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out_New", combo_rows)
            Case SmartType.Semi_Traditional_New, SmartType.Semi_Traditional_NewWithoutTriac, SmartType.Semi_Traditional_OldWithoutTriac
                dg_table.AddRow()
                dg_table(m_intRowIndex, 0) = Language("SM_System_Table13")
                dg_table(m_intRowIndex, 1) = m_listAnalog2(m_structSystemParameters.Ana_Output2)
                dg_table(m_intRowIndex, 2) = "System.AnalogOutput2"
                dg_table(m_intRowIndex, 3) = m_intRowIndex
                define_grid_cell_combo(increase(m_intRowIndex), m_listAnalog2.Count, "SM_Analog2_Out", combo_rows)
            Case SmartType.tunnel, SmartType.tunnel_1_5, SmartType.tunnel_with_Drill

            Case SmartType.Basic


        End Select


        '--------------------------------------------------
        '-------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table14")
        dg_table(m_intRowIndex, 1) = m_listStrm_Digital(m_structSystemParameters.Dig_In_2)
        dg_table(m_intRowIndex, 2) = "System.DigitalIn2"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Digital.Count, "SM_Digital", combo_rows)
        '-------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table15")
        dg_table(m_intRowIndex, 1) = m_listStrm_Pot(m_structSystemParameters.Pot)
        dg_table(m_intRowIndex, 2) = "System.Potentiometer"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Pot.Count, "SM_Pot", combo_rows)
        '------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table16")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Cal_Steps
        dg_table(m_intRowIndex, 2) = "System.Cal.Steps"
        ' Cell formats are keyed by the current row, so each must be added before increase moves
        ' the cursor.
        Cellformat.Add(m_intRowIndex, "0.0")
        ' Numeric rows get no combo. The result of increase fills column 3, and the cursor
        ' advances in that same statement.
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        '------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table17")
        dg_table(m_intRowIndex, 1) = m_listStrm_History(m_structSystemParameters.History_Res)
        dg_table(m_intRowIndex, 2) = "System.History"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_History.Count, "SM_Hist_Res", combo_rows)
        '---------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table18")
        ' Hour and minute are each padded to two digits, so an hour of 7 and a minute of 5 display
        ' as 07:05.
        dg_table(m_intRowIndex, 1) = String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Hour) & ":" & String.Format("{0:00}", m_structSystemParameters.Sys_Clock.Minute)
        dg_table(m_intRowIndex, 2) = "System.Time"
        Cellformat.Add(m_intRowIndex, "0.00:00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        '---------------------------------------------------------

        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table19")
        Cellformat.Add(m_intRowIndex, "0.00")
        ' The unit row fills only columns 0 and 1. Because increase sits in the target's row
        ' argument, that single call picks the row and also advances the cursor.
        dg_table(increase(m_intRowIndex), 1) = m_structSystemParameters.Unit
        '-------------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table20")
        ' The label key is built by appending the stored baud-rate value, so a value of 2 looks up
        ' SM_Baud_Rate2. Like the unit row, this row carries no key or index.
        dg_table(increase(m_intRowIndex), 1) = Language("SM_Baud_Rate" & m_structSystemParameters.BaudRate)
        '--------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table21")
        ' Curt_1 holds two values, read at index 0 and index 1 and shown in separate rows under
        ' the Open and Close keys. Curt_2 below uses the same layout.
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_1(0)
        dg_table(m_intRowIndex, 2) = "System.Curt1.Open"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)
        '-------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table22")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_1(1)
        dg_table(m_intRowIndex, 2) = "System.Curt1.Close"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        '---------------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table23")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_2(0)
        dg_table(m_intRowIndex, 2) = "System.Curt2.Open"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        '----------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table24")
        dg_table(m_intRowIndex, 1) = m_structSystemParameters.Curt_2(1)
        dg_table(m_intRowIndex, 2) = "System.Curt2.Close"
        Cellformat.Add(m_intRowIndex, "0.00")
        dg_table(m_intRowIndex, 3) = increase(m_intRowIndex)

        '---------------------------------------------------------
        '-------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table25")
        dg_table(m_intRowIndex, 1) = m_listStrm_Empty_House(m_structSystemParameters.Empty_House)
        dg_table(m_intRowIndex, 2) = "System.Empty.House"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' This row uses the same SM_NO_YES combo as the natural-vent row but takes its own values
        ' from m_listStrm_Empty_House.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrm_Empty_House.Count, "SM_NO_YES", combo_rows)
        '-------------------------------------------------
        dg_table.AddRow()
        dg_table(m_intRowIndex, 0) = Language("SM_System_Table26")
        dg_table(m_intRowIndex, 1) = m_listStrTempUnit(m_structSystemParameters.Temp_Unit)
        dg_table(m_intRowIndex, 2) = "System.Temp_Unit"
        dg_table(m_intRowIndex, 3) = m_intRowIndex
        ' Final row; once this call returns, the cursor sits one past the last row built.
        define_grid_cell_combo(increase(m_intRowIndex), m_listStrTempUnit.Count, "SM_Temp_Unit", combo_rows)
        '---------------------------------------------------------
    End Sub


    ''' <summary>
    ''' Table_Version picks the routine family, and the smart type picks the variant within it. Each
    ''' routine receives both grids and False as its third argument.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As DalnoMex.datagridTable, ByRef dg_display As DalnoMex.datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        Select Case Table_Version
            Case 1
                Select Case m_enumSmartType
                    ' Within each version, Semi_Traditional_New and its without-triac variant go
                    ' to the _4 routines, and every other smart type goes to the general one. This
                    ' routing reads m_enumSmartType.
                    Case SmartType.Semi_Traditional_New, SmartType.Semi_Traditional_NewWithoutTriac
                        UpdateStructSmart_4(dg_table, dg_display, False)
                    Case Else
                        UpdateStructSmart(dg_table, dg_display, False)
                End Select
            Case 2
                Select Case m_enumSmartType
                    Case SmartType.Semi_Traditional_New, SmartType.Semi_Traditional_NewWithoutTriac
                        UpdateStructSmart_4_Ver2(dg_table, dg_display, False)
                    Case Else
                        UpdateStructSmart_Ver2(dg_table, dg_display, False)
                End Select
            ' Any version other than 1 or 2, including 3, 0 and anything higher, falls through to
            ' the Ver3 routines.
            Case Else
                Select Case m_enumSmartType
                    Case SmartType.Semi_Traditional_New, SmartType.Semi_Traditional_NewWithoutTriac
                        UpdateStructSmart_4_Ver3(dg_table, dg_display, False)
                    Case Else
                        UpdateStructSmart_Ver3(dg_table, dg_display, False)
                End Select
        End Select


    End Sub

End Class
