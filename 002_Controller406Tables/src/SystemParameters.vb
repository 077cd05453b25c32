' Builds the system parameter grid on top of the base Controller_405_Tables.SystemParameters.
' InitializeTable picks out the related setting objects by runtime type name and builds the
' active-feeder texts. UpdateDataGridPrecision then writes every section into a datagridTable one
' row at a time, recording header, decimal and combo rows in shared lists. PrepareGridForDisplay
' turns those lists into formatting, combo items and locked rows on a datagridDisplay. One row
' counter, passed by reference through the section methods, fixes each row's position, so each
' section's rows depend on the sections before it, and VentMode changes how many rows several
' sections add. The calls must run in that order, because each step uses state the previous one
' sets.
Imports DalnoMex
''' <summary>
''' Adds the variable heater object and the locked-row start to the fields it inherits, and replaces
''' the base initialization, display preparation and row building.
''' </summary>
Public Class SystemParameters
    Inherits Controller_405_Tables.SystemParameters
    ''' <summary>
    ''' Variable heater settings. InitializeTable assigns this when a related object's type name is
    ''' Sys_VariabletHeaters, and UpdateVariableHeaterSetInGrid reads it, so it must be assigned
    ''' before the table is built.
    ''' </summary>
    Protected m_objSys_VariabletHeaters As Sys_VariabletHeaters
    ''' <summary>
    ''' The first silo inventory row, recorded by UpdateWaterAndFeedSetInGrid while rows are
    ''' written. PrepareGridForDisplay locks this row and the m_intNumberOfSilos rows after it, so
    ''' the value only means something after a build. It is a Short, so a row number above 32767
    ''' overflows when assigned.
    ''' </summary>
    Protected StartRowToLockCell As Short

    ''' <summary>
    ''' Runs the base setup first. It then keeps the related setting objects this class reads and
    ''' rebuilds the active-feeder list used by the feed rows and their combo.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        ' _RelatedObjects is read directly after the base call, so it must not be Nothing here.
        ' Each object is matched by its exact runtime type name. A type with any other name falls
        ' through the Select Case and is ignored, and a later object with the same name overwrites
        ' an earlier one.
        For i As Integer = 0 To _RelatedObjects.Count - 1
            ' Type.Name is the simple name without namespace, so types of the same name from
            ' different namespaces land in the same field.
            Select Case _RelatedObjects(i).GetType.Name
                Case "Sys_Temp_Curve"
                    m_objSys_Temp_Curve = _RelatedObjects(i)
                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = _RelatedObjects(i)
                    ' Links the radiant heater table into the temperature curve. This needs
                    ' m_objSys_Temp_Curve to be assigned already, so a Sys_Temp_Curve entry has to
                    ' come before Sys_RadiantHeaters in the list, unless the field was set before
                    ' this loop.
                    m_objSys_Temp_Curve.RadiantHeatersSetPointTable = m_objSys_RadiantHeaters
                Case "Sys_VariabletHeaters"
                    m_objSys_VariabletHeaters = _RelatedObjects(i)
                Case "Sys_VentilationLevels"
                    m_objSys_VentilationLevels = _RelatedObjects(i)
                Case "Sys_StirFan"
                    m_objSys_StirFan = _RelatedObjects(i)
                Case "Sys_StaticPressure"
                    m_objSys_StaticPressure = _RelatedObjects(i)
                Case "Sys_CoolPad"
                    m_objSys_CoolPad = _RelatedObjects(i)
                Case "Sys_Foggers"
                    m_objSys_Foggers = _RelatedObjects(i)
                Case "Sys_Humidity"
                    m_objSys_Humidity = _RelatedObjects(i)
                Case "Sys_SoftMinMaxLevel"
                    m_objSys_SoftMinMaxLevel = _RelatedObjects(i)
                Case "Sys_VentAndCurtainLevels"
                    m_objSys_VentAndCurtainLevels = _RelatedObjects(i)
                Case "Sys_Light"
                    m_objSys_Light = _RelatedObjects(i)
                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = _RelatedObjects(i)
                Case "ActiveSilo"
                    m_objActiveSilo = _RelatedObjects(i)
                Case "Sys_EmergencySet"
                    m_objSys_EmergencySet = _RelatedObjects(i)
                Case "Sys_Alarm_Setting"
                    m_objSys_Alarm_Setting = _RelatedObjects(i)
                Case "Sys_MinimumVentTimer"
                    m_objSys_MinimumVentTimer = _RelatedObjects(i)
                Case "Sys_CO2"
                    m_objSys_CO2 = _RelatedObjects(i)
                Case "Sys_WaterAndFeed"
                    m_objSys_WaterAndFeed = _RelatedObjects(i)
                Case "Sys_STDFoggers"
                    m_objSys_STDFoggers = _RelatedObjects(i)
                Case "Sys_STDVar_Speed"
                    m_objSys_STDVar_Speed = _RelatedObjects(i)
            End Select
        Next
        ' The list is rebuilt from empty on each call, so repeated initialization does not pile up
        ' entries. Index 0 is the combined choice and index n is silo n. With 2 silos it holds
        ' Both, 1, 2. With 4 silos, entry 0 becomes All and 3 and 4 are added, five entries in
        ' all. Any other silo count keeps the three-entry form.
        m_strListActiveFeeder.Clear()
        ' Table versions from 80 on label the silos with PP_SiloString, older ones with
        ' PP_ActiveFeedBin. Apart from that text, both branches build the same list.
        If Table_Version >= 80 Then
            m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_SiloString") & "1", Language("PP_SiloString") & "2"})
            ' Passes the silo count on to the feed quantity object. This needs a
            ' FeedQuantityUpdate entry among the related objects.
            m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos
            If m_intNumberOfSilos = 4 Then
                m_strListActiveFeeder.AddRange({Language("PP_SiloString") & "3", Language("PP_SiloString") & "4"})
                ' With four silos, the combined first entry reads All instead of Both.
                m_strListActiveFeeder(0) = Language("PP_All")
            End If
        Else
            m_strListActiveFeeder.AddRange({Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})
            m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos
            If m_intNumberOfSilos = 4 Then
                m_strListActiveFeeder.AddRange({Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
                m_strListActiveFeeder(0) = Language("PP_ALL")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Consumes what UpdateDataGridPrecision gathered (combo_rows, header_rows_list, Decimal_rows
    ''' and StartRowToLockCell), so it must run after the table has been built. It returns True on
    ''' every path.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As datagridDisplay) As Boolean
        Dim i As Integer
        Dim ComboDef As combo_def
        Dim row_num As Integer
        Dim relay_val As Relays

        ' Column 0 holds the translated labels, left aligned and read-only. Editing happens only
        ' in column 1, which is centred.
        dg_display.ColumnAlignment(0) = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        ' All combo cells are created before any item list is filled. Rows flagged
        ' ComboAlreadyAddedToGrid are skipped in both passes, so their cells and items are not
        ' touched again here.
        For i = 0 To combo_rows.Count - 1
            ComboDef = combo_rows(i)
            If ComboDef.ComboAlreadyAddedToGrid = False Then
                dg_display.CellPresentation(ComboDef.grid_row, 1) = New System.Windows.Forms.DataGridViewComboBoxCell
            End If
        Next
        For i = 0 To combo_rows.Count - 1
            ComboDef = combo_rows(i)
            If ComboDef.ComboAlreadyAddedToGrid = False Then
                ' relay_val is reset to NONE for each combo, so every relay or light combo counts
                ' from the same starting point.
                relay_val = Relays.NONE
                ' The loop is inclusive, so nof_combo_rows is the highest index and a combo gets
                ' nof_combo_rows + 1 entries. For example, a value of 1 on a PP_Yes_No row lists
                ' PP_Yes_No0 and PP_Yes_No1.
                For row_num = 0 To ComboDef.nof_combo_rows
                    ' Relay combos: entry 0 is relay code 0. On the first relay entry relay_val
                    ' jumps to TUN_FAN1, then counts up by one per entry, because increase yields
                    ' the current value before advancing it. A highest index of 30 therefore lists
                    ' code 0, then TUN_FAN1 through TUN_FAN1 + 29.
                    If ComboDef.name = "RelayCode_" Then
                        If row_num > 0 Then
                            If relay_val = Relays.NONE Then relay_val = Relays.TUN_FAN1
                            dg_display.ComboCellList(ComboDef.grid_row, 1) = Me.GetRelayLanguageString(increase(relay_val))
                        Else
                            dg_display.ComboCellList(ComboDef.grid_row, 1) = Me.GetRelayLanguageString(0)
                        End If
                    ElseIf ComboDef.name = "FeedCycle" Then
                        ' Feed cycle combos stop at the object's option count. Indices at or
                        ' beyond NofFeedCycleOptions add nothing rather than reading past
                        ' FeedCycleOptions.
                        If row_num < m_objSys_WaterAndFeed.NofFeedCycleOptions Then
                            dg_display.ComboCellList(ComboDef.grid_row, 1) = m_objSys_WaterAndFeed.FeedCycleOptions(row_num)
                        End If
                    ElseIf ComboDef.name = "Sys_Light_Struct.Signal" Then
                        ' Light signal combos: entry 0 shows relay_val as reset. After the
                        ' advance, a value of 1 is replaced with LIGHT1, so later entries run
                        ' LIGHT1, LIGHT1 + 1 and so on. A highest index of 4 gives the no-relay
                        ' entry plus four lights, matching the Signal mapping used when the value
                        ' cell is written.
                        dg_display.ComboCellList(ComboDef.grid_row, 1) = Me.GetRelayLanguageString(increase(relay_val))
                        If relay_val = 1 Then relay_val = Relays.LIGHT1
                    ElseIf ComboDef.name = "PP_ActiveFeedBin" Or ComboDef.name = "PP_SiloString" Then
                        ' Active feeder combos read m_strListActiveFeeder by index, so the highest
                        ' index must not exceed its last entry. With 2 silos that is indices 0 to
                        ' 2 over three entries; with 4 silos, 0 to 4 over five.
                        dg_display.ComboCellList(ComboDef.grid_row, 1) = m_strListActiveFeeder(row_num)
                    ElseIf ComboDef.name = "PP_Out_In" Then
                        ' The in/out combo and the Temp_Choice value cell use the same list, so
                        ' stored value n and combo entry n show the same text.
                        dg_display.ComboCellList(ComboDef.grid_row, 1) = m_listStrInOutAtticText(row_num)
                    Else
                        ' Other combos use translation keys built from the combo name plus the
                        ' index. These are the same keys the value cells use, so a stored 1 on a
                        ' PP_Yes_No row shows the same text as combo entry 1.
                        dg_display.ComboCellList(ComboDef.grid_row, 1) = Language(ComboDef.name & row_num)
                    End If
                Next
            End If
        Next
        For i = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list(i), 0)
        Next i
        For i = 0 To Decimal_rows.Count - 1
            ' Rows listed as decimal show one decimal place, so 3 shows as 3.0.
            dg_display.CellFormat(Decimal_rows(i), 1) = "{0:0.0}"
        Next i
        ' Locks m_intNumberOfSilos + 1 whole rows: every silo inventory row plus the Active_Silo
        ' row after them. For example, StartRowToLockCell 60 with 2 silos locks rows 60 and 61
        ' (inventories) and row 62 (active silo).
        For i = StartRowToLockCell To StartRowToLockCell + m_intNumberOfSilos
            dg_display.TheDataGrid.Rows(i).ReadOnly = True
        Next
        Return True
    End Function

    ''' <summary>
    ''' Builds the whole table in one pass. Each section appends its rows and advances the shared
    ''' counters, so the call order here is the row order of the grid. Adding, removing or
    ''' reordering a call moves every later row number. That is why edited values are read back
    ''' through the keys in column 2, not by row number.
    ''' </summary>
    Public Overrides Sub UpdateDataGridPrecision(ByRef dg_table As datagridTable)
        ' Every counter starts at 0 on each build. row_num counts grid rows, while
        ' header_row_index and Decimal_row_index are the next insert positions in header_rows_list
        ' and Decimal_rows.
        Dim combo_row_index As Integer = 0
        Dim row_num As Integer = 0
        Dim header_row_index As Integer = 0
        Dim Decimal_row_index As Integer = 0
        UpdateTemperatueCurveSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateVariableHeaterSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateHumidityAndCO2ANdMinMaxLevelSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdatePressureSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateVentLevelsSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateCurtainSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateCoolPadAndFoggersSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateLightSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateWaterAndFeedSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateEmergencySetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        UpdateAlarmSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

        ' After the last section, row_num equals the number of rows written. It varies with
        ' VentMode: the temperature section alone contributes 13 rows when VentMode is 0 and 3
        ' otherwise.
        m_intTableTotalRows = row_num
    End Sub
    ''' <summary>
    ''' Writes the temperature curve offset and reminder rows. Only when VentMode is 0 does it also
    ''' write the hysteresis, compensation, heater and radiant heater rows.
    ''' </summary>
    Protected Sub UpdateTemperatueCurveSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            ' AddRow creates the row before any of its cells is written; every row in this class
            ' follows that order.
            dg_table.AddRow()
            ' The header's row number is recorded before the counter moves. Here header_rows_list
            ' gets row 0, the header text is written there, and the first data row goes to row 1.
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(increase(row_num), 0, , Language("Sys_Param_Temp_Curve_Header").ToString.ToUpper)
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Offset"))
            ' Temperature differences are converted for display with DiffToView, and their rows
            ' are added to Decimal_rows so they show one decimal.
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Offset))
            ' Column 2 holds the lookup key that readback methods search for, so it must stay
            ' unique and must match the name used when reading.
            .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Offset")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            ' Column 3 gets the current row number, and the counter moves to the row the next
            ' AddRow creates.
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Reminder"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Reminder))
            .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Reminder")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            ' With VentMode 0 the section adds ten more rows: six curve rows, the radiant header
            ' and three radiant heater rows.
            If VentMode = 0 Then
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Target_Hyst"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst))
                .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Target_Hyst")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Heater_Hyst"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst))
                .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Heater_Hyst")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Temp_Comp_Percent"))
                ' The compensation percentage is shown as stored, without DiffToView and without
                ' one-decimal formatting.
                .set_ItemFromTable(row_num, 1, , m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent)
                .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Temp_Comp_Percent")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Fast_Cool_respond"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond))
                .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Fast_Cool_respond")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Min_Heater"))
                ' Combo rows show the translated text for the stored value. For example,
                ' Min_Heater 2 shows PP_Min_Vent_Combo2, the same text as combo entry 2.
                .set_ItemFromTable(row_num, 1, , Language("PP_Min_Vent_Combo" & m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater))
                .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Min_Heater")
                ' Combo rows write column 3 without advancing. The counter moves in the
                ' define_grid_cell_combo call, which registers this row in combo_rows for
                ' PrepareGridForDisplay.
                .set_ItemFromTable(row_num, 3, , row_num)
                define_grid_cell_combo(increase(row_num), 2, "PP_Min_Vent_Combo", combo_rows)
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_TempCurve_Struct.Non_Brood_diff"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff))
                .set_ItemFromTable(row_num, 2, , "Sys_TempCurve_Struct.Non_Brood_diff")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                header_rows_list.Insert(increase(header_row_index), row_num)
                .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Radiant_Header").ToString.ToUpper)
                ' Later headers record their row first and advance on the column 1 write, which
                ' leaves the header's value cell empty.
                .set_ItemFromTable(increase(row_num), 1, , "")
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_RadiantHeaters_Struct.Rad_Diff"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff))
                .set_ItemFromTable(row_num, 2, , "Sys_RadiantHeaters_Struct.Rad_Diff")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_RadiantHeaters_Struct.High_Rad_Diff"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff))
                .set_ItemFromTable(row_num, 2, , "Sys_RadiantHeaters_Struct.High_Rad_Diff")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time"))
                .set_ItemFromTable(row_num, 1, , m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time)
                .set_ItemFromTable(row_num, 2, , "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds a header plus the low and high output temperature differences of the variable heaters.
    ''' Both are converted with DiffToView and listed as decimal rows.
    ''' </summary>
    Protected Sub UpdateVariableHeaterSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_VariableHeaters_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_VariabletHeaters.m_structVariableHeaters.Low_Output_Temp_Diff))
            .set_ItemFromTable(row_num, 2, , "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VariableHeaters_Struct.High_Output_Temp_Diff"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_VariabletHeaters.m_structVariableHeaters.High_Output_Temp_Diff))
            .set_ItemFromTable(row_num, 2, , "Sys_VariableHeaters_Struct.High_Output_Temp_Diff")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
        End With
    End Sub
    ''' <summary>
    ''' Adds the humidity section, then the CO2 section, then the soft level section. The same
    ''' counters are passed on, so the soft level rows follow directly.
    ''' </summary>
    Protected Sub UpdateHumidityAndCO2ANdMinMaxLevelSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Humidity_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Humidity_struct.Humidity_Hyst"))
            ' Humidity hysteresis comes from the HumidityHyst property and is shown as stored, not
            ' as a decimal row.
            .set_ItemFromTable(row_num, 1, , m_objSys_Humidity.HumidityHyst)
            .set_ItemFromTable(row_num, 2, , "Sys_Humidity_struct.Humidity_Hyst")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Humidity_struct.Humidity_Below_heat"))
            ' A stored 0 or 1 picks PP_Yes_No0 or PP_Yes_No1, and the combo registered with
            ' highest index 1 lists the same two texts.
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_Humidity.HumidityBelowheat))
            .set_ItemFromTable(row_num, 2, , "Sys_Humidity_struct.Humidity_Below_heat")
            .set_ItemFromTable(row_num, 3, , row_num)

            ' Registers the yes/no combo on this row and moves on; the CO2 header that follows
            ' lands on the next row.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_CO2_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat"))
            ' This row is keyed CO2TreatmentBelowHeat, but its value comes from m_intCO2Treatment.
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_CO2.m_intCO2Treatment))
            .set_ItemFromTable(row_num, 2, , "Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
            ' The soft level method takes no combo index, only the row, header and decimal
            ' counters.
            UpdateSoftLevelSetInGrid(dg_table, row_num, header_row_index, Decimal_row_index)

        End With
    End Sub
    ''' <summary>
    ''' The soft level rows (Sys_SoftMinMaxLevel): a header, the soft difference and the temperature choice.
    ''' </summary>
    Protected Sub UpdateSoftLevelSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Soft_Level_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_MinMaxLevel_Struct.Soft_Diff"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff))
            .set_ItemFromTable(row_num, 2, , "Sys_MinMaxLevel_Struct.Soft_Diff")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_MinMaxLevel_Struct.Temp_Choice"))
            ' Temp_Choice indexes m_listStrInOutAtticText directly, so it must be a valid index
            ' into that list. The PP_Out_In combo below has highest index 2, giving three entries.
            .set_ItemFromTable(row_num, 1, , m_listStrInOutAtticText(m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice))
            .set_ItemFromTable(row_num, 2, , "Sys_MinMaxLevel_Struct.Temp_Choice")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 2, "PP_Out_In", combo_rows)
        End With
    End Sub
    ''' <summary>
    ''' Adds the static pressure section. VentMode 0 selects the incoming-air pressure rows, the two
    ''' low-pressure level rows and the attic advance row. Any other mode writes the tunnel level,
    ''' start fan, motor and second pressure fan rows instead. That gives 13 rows for VentMode 0 and
    ''' 12 otherwise.
    ''' </summary>
    Protected Sub UpdatePressureSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Pressuer_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.Wind_Gust"))
            ' Wind gust, and the delay and open values further down, are shown as stored, with no
            ' conversion.
            .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.Wind_Gust)
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Wind_Gust")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.Tunnel_press"))
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.Tunnel_press))
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Tunnel_press")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.TransitionTunnel"))
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel))
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.TransitionTunnel")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.SideVent"))
            ' Side vent has its own two-text combo, PP_Min_Vent_Press_Combo0 and
            ' PP_Min_Vent_Press_Combo1.
            .set_ItemFromTable(row_num, 1, , Language("PP_Min_Vent_Press_Combo" & m_objSys_StaticPressure.m_structSysPressure.SideVent))
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.SideVent")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 1, "PP_Min_Vent_Press_Combo", combo_rows)

            If VentMode = 0 Then
                dg_table.AddRow()
                ' The label key differs from the column 2 key here, so readback must use
                ' Sys_StaticPressure_Struct.Pressure_Low_Temp, and likewise Pressure_Hi_Temp for
                ' the next row.
                .set_ItemFromTable(row_num, 0, , Language("Static_pressure_Set_Low_Incoming_Air"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp))
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Pressure_Low_Temp")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Static_pressure_Set_High_Incoming_Air"))
                .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp))
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Pressure_Hi_Temp")
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
            End If
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.PressEmergencyDelay"))
            .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay)
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.PressEmergencyDelay")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.EmergecyOpen"))
            .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen)
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.EmergecyOpen")
            .set_ItemFromTable(row_num, 3, , increase(row_num))

            ' Which level rows appear depends on mode: VentMode 0 shows the two low-pressure
            ' levels, other modes show tunnel level, start fan and motor, one row more.
            If VentMode = 0 Then
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.Min_Level_Low_Press"))
                .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press)
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Min_Level_Low_Press")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.Tunnel_Low_Press"))
                .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press)
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Tunnel_Low_Press")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
            Else
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.STD_MinTunLevel"))
                .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel)
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.STD_MinTunLevel")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.TR_Start_Fan"))
                .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan)
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.TR_Start_Fan")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.Motor"))
                ' Motor is a two-entry combo of PP_Slow_Fast0 and PP_Slow_Fast1.
                .set_ItemFromTable(row_num, 1, , Language("PP_Slow_Fast" & m_objSys_StaticPressure.m_structSysPressure.Motor))
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Motor")
                .set_ItemFromTable(row_num, 3, , row_num)
                define_grid_cell_combo(increase(row_num), 1, "PP_Slow_Fast", combo_rows)
            End If
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.Press_Produce_Time"))
            .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time)
            .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.Press_Produce_Time")
            .set_ItemFromTable(row_num, 3, , increase(row_num))

            ' The last row differs by mode: attic advance opening for VentMode 0, a relay combo
            ' for the second pressure fan otherwise.
            If VentMode = 0 Then
                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.AtticAdvanceOpen"))
                .set_ItemFromTable(row_num, 1, , m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen)
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.AtticAdvanceOpen")
                .set_ItemFromTable(row_num, 3, , increase(row_num))
            Else
                Dim relayTemp As Relays

                dg_table.AddRow()
                .set_ItemFromTable(row_num, 0, , Language("Sys_StaticPressure_Struct.SecondPressureFan"))
                ' A stored 0 stays NONE, and any stored n above 0 is shown as relay
                ' RADIANT16IGNITION + n. For example, a stored 3 shows the name of
                ' RADIANT16IGNITION + 3.
                relayTemp = Relays.NONE
                If m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan > 0 Then
                    relayTemp = Relays.RADIANT16IGNITION
                End If
                relayTemp += m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
                .set_ItemFromTable(row_num, 1, , GetRelayLanguageString(relayTemp))
                .set_ItemFromTable(row_num, 2, , "Sys_StaticPressure_Struct.SecondPressureFan")
                .set_ItemFromTable(row_num, 3, , row_num)
                ' Registered as a relay combo with highest index 30. PrepareGridForDisplay fills
                ' it with code 0 and then relays counting from TUN_FAN1.
                define_grid_cell_combo(increase(row_num), 30, "RelayCode_", combo_rows)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Adds the ventilation level section, 10 rows in every mode. Level counts, delays and cycle
    ''' time are shown as stored; the two tunnel exit temperatures go through DiffToView as
    ''' one-decimal rows.
    ''' </summary>
    Protected Sub UpdateVentLevelsSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Vent_Level_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.Max_levels"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.Max_levels")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.First_Tunnel_Level"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.First_Tunnel_Level")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.Max_Fan_To_Tunnel"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel))
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            ' The label key T_Out_To_Exit_From_Tunnel differs from the column 2 key
            ' T_Out_To_Exit_Tunnel; lookups go by the column 2 key.
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.T_Out_To_Exit_From_Tunnel"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel))
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.High_Level_Delay"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.High_Level_Delay")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.Low_Level_Delay"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.Low_Level_Delay")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.Cycle_Time_Sec"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.Cycle_Time_Sec")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay)
            .set_ItemFromTable(row_num, 2, , "Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
        End With
    End Sub
    ''' <summary>
    ''' Adds the curtain rows and the attic rows. UpdateCurtainsStruct reads back by the column 2
    ''' keys written here, so a key changed in one method must change in the other. An override must
    ''' still advance row_num once for every row it adds, or all later rows are misnumbered.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Curtains_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Curtain_Step"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step)
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Curtain_Step")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan)
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .set_ItemFromTable(row_num, 3, , increase(row_num))

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Inlet2_Day"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day)
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Inlet2_Day")
            .set_ItemFromTable(row_num, 3, , increase(row_num))

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Inlet2_Level"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level)
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Inlet2_Level")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Inlet2_Calib"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib)
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Inlet2_Calib")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Power_Up_Calib"))
            ' Power-up calibration is a yes/no combo; its edited value is read from the display
            ' cell by UpdateCurtainsStruct.
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib))
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Power_Up_Calib")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Attic_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.AtticMinTemp"))
            ' Attic temperatures are converted here with TempToView and back with TempToTransmit
            ' in UpdateCurtainsStruct, and they are shown as one-decimal rows.
            .set_ItemFromTable(row_num, 1, , TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp))
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.AtticMinTemp")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Attic_To_Level"))
            .set_ItemFromTable(row_num, 1, , m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level)
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Attic_To_Level")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Attic_From_Time"))
            ' The attic from and to times are held as Int16 numbers and shown through
            ' FromNumToTime. UpdateCurtainsStruct turns the edited text back into numbers with
            ' FromTimeToNum.
            Dim numOfMinutes As System.Int16 = m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime

            .set_ItemFromTable(row_num, 1, , FromNumToTime(numOfMinutes))
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Attic_From_Time")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.Attic_To_Time"))
            numOfMinutes = m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime

            .set_ItemFromTable(row_num, 1, , FromNumToTime(numOfMinutes))
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.Attic_To_Time")
            .set_ItemFromTable(row_num, 3, , increase(row_num))

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CurtainsSetup_Struct.MaxTempForAttic"))
            .set_ItemFromTable(row_num, 1, , TempToView(m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic))
            .set_ItemFromTable(row_num, 2, , "Sys_CurtainsSetup_Struct.MaxTempForAttic")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
        End With
    End Sub
    ''' <summary>
    ''' Adds the cool pad rows, then the fogger rows, each set under its own header.
    ''' </summary>
    Protected Overridable Sub UpdateCoolPadAndFoggersSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Cool_Pad_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CoolPad_Struct.Cool_Temp_Hyst"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst))
            .set_ItemFromTable(row_num, 2, , "Sys_CoolPad_Struct.Cool_Temp_Hyst")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CoolPad_Struct.Cool_Hum_Hyst"))
            ' Unlike the DiffToView rows, Cool_Hum_Hyst is turned into one-decimal text here, so a
            ' value of 5 becomes "5.0".
            .set_ItemFromTable(row_num, 1, , String.Format("{0:0.0}", m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst))
            .set_ItemFromTable(row_num, 2, , "Sys_CoolPad_Struct.Cool_Hum_Hyst")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CoolPad_Struct.Cool_Flush_Time"))
            ' The flush time is shown through FromNumToTime like the attic times, while the flush
            ' duration after it is shown as stored.
            Dim numOfMinutes As Object = m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time

            .set_ItemFromTable(row_num, 1, , FromNumToTime(numOfMinutes))
            .set_ItemFromTable(row_num, 2, , "Sys_CoolPad_Struct.Cool_Flush_Time")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CoolPad_Struct.Cool_Flush_Duration"))
            .set_ItemFromTable(row_num, 1, , m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration)
            .set_ItemFromTable(row_num, 2, , "Sys_CoolPad_Struct.Cool_Flush_Duration")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CoolPad_Struct.Cool_PadDiff"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff))
            .set_ItemFromTable(row_num, 2, , "Sys_CoolPad_Struct.Cool_PadDiff")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_CoolPad_Struct.Cool_Min_Level"))
            .set_ItemFromTable(row_num, 1, , m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level)
            .set_ItemFromTable(row_num, 2, , "Sys_CoolPad_Struct.Cool_Min_Level")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Foggers_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")

            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Foggers_Struct.Foog_Temp_Hyst"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst))
            .set_ItemFromTable(row_num, 2, , "Sys_Foggers_Struct.Foog_Temp_Hyst")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Foggers_Struct.Foog_Hum_Hyst"))
            ' Fogger humidity hysteresis is listed as a decimal row but shown as stored, without
            ' DiffToView.
            .set_ItemFromTable(row_num, 1, , m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst)
            .set_ItemFromTable(row_num, 2, , "Sys_Foggers_Struct.Foog_Hum_Hyst")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Foggers_Struct.FoggMinLevel"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Foggers.m_structFoggers.FoggMinLevel)
            .set_ItemFromTable(row_num, 2, , "Sys_Foggers_Struct.FoggMinLevel")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Foggers_Struct.FoggMaxLevel"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Foggers.m_structFoggers.FoggMaxLevel)
            .set_ItemFromTable(row_num, 2, , "Sys_Foggers_Struct.FoggMaxLevel")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
        End With

    End Sub

    ''' <summary>
    ''' Light section, as 4.05 shows it. The Signal combo lists no relay, then the lights from
    ''' LIGHT1, so a stored Signal n shows relay LIGHT1 + n - 1.
    ''' </summary>
    Protected Overridable Sub UpdateLightSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' ind first holds the stored Signal value and then the relay code it maps to. A stored 0
        ' is passed through unchanged as the no-relay entry.
        Dim ind As Integer
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Lights_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.Sunrise"))
            ' Sunrise, sunset, the spike settings and the signal timings are shown as stored,
            ' without conversion.
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.Sunrise)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.Sunrise")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.Sunset"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.Sunset)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.Sunset")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.SpikeDay"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.SpikeDay)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.SpikeDay")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.SpikeCycle"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.SpikeCycle)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.SpikeCycle")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.SpikeTime"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.SpikeTime)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.SpikeTime")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.SpikeAdd"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.SpikeAdd)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.SpikeAdd")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.Signal"))
            ind = m_objSys_Light.m_structSysLight.Signal
            If ind <> 0 Then ind = Relays.LIGHT1 + ind - 1
            .set_ItemFromTable(row_num, 1, , Me.GetRelayLanguageString(ind))
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.Signal")
            .set_ItemFromTable(row_num, 3, , row_num)
            ' Registered with highest index 4, so PrepareGridForDisplay lists the no-relay entry
            ' and four lights from LIGHT1.
            define_grid_cell_combo(increase(row_num), 4, "Sys_Light_Struct.Signal", combo_rows)
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.SignalBefore"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.SignalBefore)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.SignalBefore")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.SignalDuring"))
            .set_ItemFromTable(row_num, 1, , m_objSys_Light.m_structSysLight.SignalDuring)
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.SignalDuring")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Light_Struct.Sensor"))
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_Light.m_structSysLight.Sensor))
            .set_ItemFromTable(row_num, 2, , "Sys_Light_Struct.Sensor")
            .set_ItemFromTable(row_num, 3, , row_num)
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
        End With
    End Sub

    ''' <summary>
    ''' Adds the feed cycle row, then a feed header, one inventory row per silo and the active silo
    ''' row. It needs InitializeTable to have built m_strListActiveFeeder and assigned the
    ''' water-and-feed and active silo objects.
    ''' </summary>
    Protected Overridable Sub UpdateWaterAndFeedSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_WaterAndFeed_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_WaterAndFeed_Struct.FeedCycle"))
            ' The stored FeedCycle indexes FeedCycleOptions directly, so it must be below the
            ' option count. The combo is registered with highest index 7 but filled only up to
            ' NofFeedCycleOptions.
            .set_ItemFromTable(row_num, 1, , m_objSys_WaterAndFeed.FeedCycleOptions(m_objSys_WaterAndFeed.FeedCycle))
            .set_ItemFromTable(row_num, 2, , "Sys_WaterAndFeed_Struct.FeedCycle")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 7, "FeedCycle", combo_rows)

            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Feed_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")

            ' Records the row right after the feed header, the first inventory row, for
            ' PrepareGridForDisplay to lock. It must be taken here, before the loop advances
            ' row_num.
            StartRowToLockCell = row_num
            ' With 0 silos the loop writes nothing, and only the Active_Silo row follows the
            ' header.
            For i = 0 To m_intNumberOfSilos - 1
                dg_table.AddRow()
                ' Silo numbers are 1-based: the # in the label and the digit appended to the key
                ' are i + 1, so the second silo is keyed Sys_FeedInv_Struct.Total_Feed_In_Bin2.
                .set_ItemFromTable(row_num, 0, , Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (i + 1).ToString))
                ' Inventory is shown rounded to whole units, so 1234.6 shows as 1235.
                .set_ItemFromTable(row_num, 1, , String.Format("{0:0}", m_snlArrayFeedInventory(i)))
                .set_ItemFromTable(row_num, 2, , "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (i + 1).ToString)
                .set_ItemFromTable(row_num, 3, , increase(row_num))
            Next
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_FeedInv_Struct.Active_Silo"))
            ' ActiveFeedBin indexes the feeder list: 0 shows the combined entry (Both, or All with
            ' four silos) and n shows silo n.
            .set_ItemFromTable(row_num, 1, , m_strListActiveFeeder(CInt(m_objActiveSilo.ActiveFeedBin)))
            .set_ItemFromTable(row_num, 2, , "Sys_FeedInv_Struct.Active_Silo")
            .set_ItemFromTable(row_num, 3, , row_num)

            ' The combo's highest index is the silo count, which matches the list InitializeTable
            ' built: entries 0 to 2 for 2 silos, 0 to 4 for 4.
            define_grid_cell_combo(increase(row_num), m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)
        End With

    End Sub

    ''' <summary>
    ''' Adds the emergency section. The two backup differences go through DiffToView as decimal
    ''' rows; the MV_Day_1 and MV_Day_50 on/off values and the fan delay are shown as stored.
    ''' </summary>
    Protected Overridable Sub UpdateEmergencySetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Emergency_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.Back_High_Diff"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_EmergencySet.m_structEmergency.Back_High_Diff))
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.Back_High_Diff")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.Backup_Low_Diff"))
            .set_ItemFromTable(row_num, 1, , DiffToView(m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff))
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.Backup_Low_Diff")
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.MV_Day_1_On"))
            .set_ItemFromTable(row_num, 1, , m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On)
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.MV_Day_1_On")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.MV_Day_1_Off"))
            .set_ItemFromTable(row_num, 1, , m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off)
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.MV_Day_1_Off")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.MV_Day_50_On"))
            .set_ItemFromTable(row_num, 1, , m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On)
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.MV_Day_50_On")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.MV_Day_50_Off"))
            .set_ItemFromTable(row_num, 1, , m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off)
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.MV_Day_50_Off")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_EmergencySet_Struct.Fans_Delay"))
            .set_ItemFromTable(row_num, 1, , m_objSys_EmergencySet.m_structEmergency.Fans_Delay)
            .set_ItemFromTable(row_num, 2, , "Sys_EmergencySet_Struct.Fans_Delay")
            .set_ItemFromTable(row_num, 3, , increase(row_num))
        End With
    End Sub
    ''' <summary>
    ''' Adds the alarm header and one yes/no combo row keyed Sys_Alarm_Setting_Struct.Advanced,
    ''' whose value comes from AlarmMode. As the last section, its final advance leaves row_num at
    ''' the total row count.
    ''' </summary>
    Protected Overridable Sub UpdateAlarmSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .set_ItemFromTable(row_num, 0, , Language("Sys_Param_Alarm_Header").ToString.ToUpper)
            .set_ItemFromTable(increase(row_num), 1, , "")
            dg_table.AddRow()
            .set_ItemFromTable(row_num, 0, , Language("Sys_Alarm_Setting_Struct.Advanced"))
            .set_ItemFromTable(row_num, 1, , Language("PP_Yes_No" & m_objSys_Alarm_Setting.AlarmMode))
            .set_ItemFromTable(row_num, 2, , "Sys_Alarm_Setting_Struct.Advanced")
            .set_ItemFromTable(row_num, 3, , row_num)

            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows)
        End With
    End Sub
    ''' <summary>
    ''' Copies edited curtain and attic values from the grid back into the curtain structure. Each
    ''' value is found by the column 2 key that UpdateCurtainSetInGrid wrote.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainsStruct(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        With m_objSys_VentAndCurtainLevels.m_structSysCurtain
            ' These values are assigned straight from the table with implicit conversion, so a
            ' value that cannot convert to the field's type throws an InvalidCastException.
            .Curtain_Step = dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Curtain_Step")
            .TR_Curt_Stop_Fan = dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .Inlet2_Day = dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Inlet2_Day")
            .Inlet2_Level = dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Inlet2_Level")
        End With
        With m_objSys_VentAndCurtainLevels.m_structSysCurtain
            ' Power_Up_Calib is read from the display cell at the row found by key, column 1,
            ' rather than from the table, so it takes whatever that combo cell holds.
            .Power_Up_Calib = dg_display(dg_table.GetRowNumFromGridByName("Sys_CurtainsSetup_Struct.Power_Up_Calib"), 1)
        End With
        ' Attic temperatures are converted back with TempToTransmit, the reverse of the TempToView
        ' used when the rows were written.
        m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp = TempToTransmit(dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.AtticMinTemp"))
        ' CShort throws for text that is not a number and overflows for values outside -32768 to
        ' 32767.
        m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level = CShort(dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Attic_To_Level"))
        m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic = TempToTransmit(dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.MaxTempForAttic"))

        With m_objSys_VentAndCurtainLevels.m_structSysCurtain
            .Inlet2_Calib = dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Inlet2_Calib")

            ' The attic times are edited as time text and turned back into numbers with
            ' FromTimeToNum.
            .AtticFromTime = FromTimeToNum(dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Attic_From_Time"))
            .AtticToTime = FromTimeToNum(dg_table.GetValueFromGridByName("Sys_CurtainsSetup_Struct.Attic_To_Time"))
        End With
    End Sub
    ''' <summary>
    ''' Reads the selected feed cycle back from the display cell of the row keyed
    ''' Sys_WaterAndFeed_Struct.FeedCycle.
    ''' </summary>
    Protected Overridable Sub UpdateWaterAndFeed(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' CByte needs a numeric value from 0 to 255. Non-numeric text throws an
        ' InvalidCastException, and 256 throws an OverflowException.
        m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display(dg_table.GetRowNumFromGridByName("Sys_WaterAndFeed_Struct.FeedCycle"), 1))
    End Sub
End Class
