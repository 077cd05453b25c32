' Builds and formats the system-parameters grid for the 409 tables on top of the 4.06 table class.
' InitializeTable picks the related setting tables out of the list it is given and builds the
' active-feeder choice texts. UpdateDataGridPrecision then writes the grid row by row, and
' PrepareGridForDisplay styles it afterwards. The row builders share four counters by reference
' and record header rows, one-decimal rows and combo rows in lists that PrepareGridForDisplay
' reads later, so the table must be built before it is prepared. The humidity and CO2 section
' picks an old or new card layout by table version.
Imports DalnoMex

Public Class SystemParameters
    Inherits Controller_406_Tables.SystemParameters
    ''' <summary>
    ''' Holds the grid last passed to PrepareGridForDisplay.
    ''' </summary>
    Private m_objdg_display As DalnoMex.datagridDisplay
    ''' <summary>
    ''' Set only when a Sys_CO2New is among the related objects. While it stays Nothing, the CO2
    ''' rows fall back to the Sys_CO2 layout.
    ''' </summary>
    Protected m_objSys_CO2New As Sys_CO2New
    Sub New()


    End Sub
    ''' <summary>
    ''' Must run before the grid methods, since they read the fields and the feeder list set here.
    ''' </summary>
    Public Overrides Sub InitializeTable(ByVal TablePreferncesSet As Object, Optional ByVal RelatedObjects As List(Of Object) = Nothing)
        MyBase.InitializeTable(TablePreferncesSet, RelatedObjects)
        For count As Integer = 0 To _RelatedObjects.Count - 1
            ' Matches on the exact runtime type name. Objects of any other type are ignored, and a
            ' later object of the same type replaces an earlier one.
            Select Case _RelatedObjects(count).GetType.Name
                Case "Sys_Temp_Curve"
                    m_objSys_Temp_Curve = _RelatedObjects(count)
                Case "Sys_RadiantHeaters"
                    m_objSys_RadiantHeaters = _RelatedObjects(count)
                    ' Reaches through m_objSys_Temp_Curve, so a Sys_Temp_Curve has to come earlier
                    ' in the list than the Sys_RadiantHeaters.
                    m_objSys_Temp_Curve.RadiantHeatersSetPointTable = m_objSys_RadiantHeaters
                Case Is = "Sys_VariabletHeaters"
                    m_objSys_VariabletHeaters = _RelatedObjects(count)

                Case "Sys_VentilationLevels"
                    m_objSys_VentilationLevels = _RelatedObjects(count)
                Case "Sys_StirFan"
                    m_objSys_StirFan = _RelatedObjects(count)
                Case "Sys_StaticPressure"
                    m_objSys_StaticPressure = _RelatedObjects(count)
                Case "Sys_CoolPad"
                    m_objSys_CoolPad = _RelatedObjects(count)
                Case "Sys_Foggers"
                    m_objSys_Foggers = _RelatedObjects(count)
                Case "Sys_Humidity"
                    m_objSys_Humidity = _RelatedObjects(count)
                Case "Sys_SoftMinMaxLevel"
                    m_objSys_SoftMinMaxLevel = _RelatedObjects(count)

                Case "Sys_VentAndCurtainLevels"
                    m_objSys_VentAndCurtainLevels = _RelatedObjects(count)
                Case "Sys_Light"
                    m_objSys_Light = _RelatedObjects(count)
                Case "FeedQuantityUpdate"
                    m_objFeedQuantityUpdate = _RelatedObjects(count)
                Case "ActiveSilo"
                    m_objActiveSilo = _RelatedObjects(count)
                Case "Sys_EmergencySet"
                    m_objSys_EmergencySet = _RelatedObjects(count)
                Case "Sys_Alarm_Setting"
                    m_objSys_Alarm_Setting = _RelatedObjects(count)
                Case "Sys_MinimumVentTimer"
                    m_objSys_MinimumVentTimer = _RelatedObjects(count)
                Case "Sys_CO2"
                    m_objSys_CO2 = _RelatedObjects(count)
                Case "Sys_WaterAndFeed"
                    m_objSys_WaterAndFeed = _RelatedObjects(count)

                Case Is = "Sys_STDFoggers"
                    m_objSys_STDFoggers = _RelatedObjects(count)

                Case Is = "Sys_STDVar_Speed"
                    m_objSys_STDVar_Speed = _RelatedObjects(count)

                Case Is = "Sys_CO2New"
                    m_objSys_CO2New = CType(_RelatedObjects(count), Sys_CO2New)
            End Select
        Next
        ' Cleared first so a second call rebuilds the choices instead of appending to them.
        m_strListActiveFeeder.Clear()

        ' From table version 80 the choices are worded as silos, and below it as feed bins.
        ' Example: with two silos the list is "Both", Silo1, Silo2 (three entries). With four
        ' silos it is All, Silo1 to Silo4 (five entries).
        If (Table_Version >= 80) Then
            m_strListActiveFeeder.AddRange(New String() {Language("PP_Both"), Language("PP_SiloString") & "1", Language("PP_SiloString") & "2"})

            ' The feed quantity table gets the same silo count that sizes this list.
            m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos
            If m_intNumberOfSilos = 4 Then
                m_strListActiveFeeder.AddRange(New String() {Language("PP_SiloString") & "3", Language("PP_SiloString") & "4"})
                ' With four silos, the first choice covers all of them instead of both.
                m_strListActiveFeeder(0) = Language("PP_All")
            End If
        Else
            m_strListActiveFeeder.AddRange(New String() {Language("PP_Both"), Language("PP_ActiveFeedBin") & "1", Language("PP_ActiveFeedBin") & "2"})
            m_objFeedQuantityUpdate.SetNumberOfSilos = m_intNumberOfSilos
            If m_intNumberOfSilos = 4 Then
                m_strListActiveFeeder.AddRange(New String() {Language("PP_ActiveFeedBin") & "3", Language("PP_ActiveFeedBin") & "4"})
                m_strListActiveFeeder(0) = Language("PP_ALL")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works only from the combo, header and decimal lists filled while the table was built, and
    ''' always returns True.
    ''' </summary>
    Public Overrides Function PrepareGridForDisplay(ByRef dg_display As DalnoMex.datagridDisplay) As Boolean
        Dim combo_def As DalnoMex.combo_def

        m_objdg_display = dg_display
        dg_display.ColumnAlignment(0) = DataGridViewContentAlignment.MiddleLeft
        dg_display.ColumnAlignment(1) = DataGridViewContentAlignment.MiddleCenter
        dg_display.TheDataGrid.Columns(0).ReadOnly = True
        Dim count, less As Integer
        ' First pass turns each new combo row's value cell into a combo cell. The second pass then
        ' fills its items.
        For count = 0 To combo_rows.Count - 1
            combo_def = combo_rows.Item(count)
            If Not (combo_def.ComboAlreadyAddedToGrid) Then
                dg_display.CellPresentation(combo_def.grid_row, 1) = New DataGridViewComboBoxCell
            End If
        Next
        ' Rows whose combo is already marked as added to the grid are skipped in both passes, so
        ' their items are not added again.
        For count = 0 To combo_rows.Count - 1
            combo_def = combo_rows.Item(count)
            If Not (combo_def.ComboAlreadyAddedToGrid) Then

                Dim key As modConsts.Relays = Relays.NONE
                ' The bound is inclusive, so a combo defined with count 1 gets two items (less 0
                ' and 1). Its item text comes from the branch that matches the name given to
                ' define_grid_cell_combo.
                For less = 0 To combo_def.nof_combo_rows
                    If combo_def.name = "RelayCode_" Then
                        If less > 0 Then
                            ' Item 0 is the text for relay code 0. From item 1 on, key starts at
                            ' TUN_FAN1 and the increase call walks it one relay per item.
                            If key = Relays.NONE Then key = Relays.TUN_FAN1
                            dg_display.ComboCellList(combo_def.grid_row, 1) = GetRelayLanguageString(DalnoMex.Utilities.increase(key))
                        Else
                            dg_display.ComboCellList(combo_def.grid_row, 1) = GetRelayLanguageString(0)
                        End If
                    ElseIf combo_def.name = "FeedCycle" Then
                        ' The calls are bound at run time on the water-and-feed table. Only
                        ' positions below its option count get an item.
                        If (less < CType(m_objSys_WaterAndFeed, Object).NofFeedCycleOptions) Then
                            dg_display.ComboCellList(combo_def.grid_row, 1) = CType(m_objSys_WaterAndFeed, Object).FeedCycleOptions(less)
                        End If
                    ElseIf combo_def.name = "Sys_Light_Struct.Signal" Then
                        ' key starts at NONE here and is advanced once per item.
                        Dim index As String = GetRelayLanguageString(DalnoMex.Utilities.increase(key))
                        dg_display.ComboCellList(combo_def.grid_row, 1) = index
                        ' When key reaches 1 it jumps to LIGHT1, so the items after that come from
                        ' the light relays.
                        If key = 1 Then key = Relays.LIGHT1
                    ElseIf combo_def.name = "PP_ActiveFeedBin" Then
                        ' less indexes the feeder list built in InitializeTable, so the combo
                        ' count must stay within that list.
                        dg_display.ComboCellList(combo_def.grid_row, 1) = m_strListActiveFeeder(less)
                    ElseIf combo_def.name = "PP_Out_In" Then
                        dg_display.ComboCellList(combo_def.grid_row, 1) = m_listStrInOutAtticText(less)

                    ElseIf combo_def.name = "Exh_Fan_Exist" Then
                        dg_display.ComboCellList(combo_def.grid_row, 1) = m_objSys_Humidity.ListEnumFanCombo(less)
                    ElseIf combo_def.name = "Hum_Treatment_By" Then
                        ' The position is first mapped to a device code, and the code is then
                        ' mapped to its display text.
                        dg_display.ComboCellList(combo_def.grid_row, 1) = m_objSys_Humidity.ComboListItem(m_objSys_Humidity.ComboIntItem(less))

                    ElseIf combo_def.name = "CO2_Treatment_By" Then
                        dg_display.ComboCellList(combo_def.grid_row, 1) = m_objSys_CO2.ComboListItem(m_objSys_CO2.ComboIntItem(less))
                    ElseIf combo_def.name = "CO2_Treatment_By_New" Then
                        dg_display.ComboCellList(combo_def.grid_row, 1) = m_objSys_CO2New.ComboListItem(CShort(m_objSys_CO2New.ComboIntItem(CShort(less))))

                    Else
                        ' Default items come from language keys made of the combo name plus the
                        ' position, e.g. "PP_Yes_No0" and "PP_Yes_No1". This matches the value
                        ' text written for those rows.
                        dg_display.ComboCellList(combo_def.grid_row, 1) = Language(combo_def.name & less)
                    End If
                Next
            End If
        Next
        For count = 0 To header_rows_list.Count - 1
            dg_display.SetRowAsHeader(header_rows_list.Item(count), 0)
        Next
        For count = 0 To Decimal_rows.Count - 1
            ' Value cells in these rows show one decimal, e.g. 21 as "21.0".
            dg_display.CellFormat(Decimal_rows(count), 1) = "{0:0.0}"
        Next
        Return (True)
    End Function
    ''' <summary>
    ''' Each section appends its rows after the previous one through the shared counters. The call
    ''' order therefore fixes every row index and the order of entries in the combo, header and
    ''' decimal lists.
    ''' </summary>
    Public Overrides Sub UpdateDataGridPrecision(ByRef dg_table As DalnoMex.datagridTable)
        Dim row_num As Integer = 0
        Dim combo_index As Integer = 0
        Dim header_index As Integer = 0
        Dim Decimal_index As Integer = 0
        MyBase.UpdateTemperatueCurveSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        MyBase.UpdateVariableHeaterSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateHumidityAndCO2ANdMinMaxLevelSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        MyBase.UpdatePressureSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        MyBase.UpdateVentLevelsSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateCurtainSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateCoolPadAndFoggersSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateLightSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateWaterAndFeedSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateEmergencySetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        UpdateAlarmSetInGrid(dg_table, row_num, combo_index, header_index, Decimal_index)
        ' After the last section, row_num holds the number of rows written.
        m_intTableTotalRows = row_num
    End Sub
    ''' <summary>
    ''' Columns are used as 0 label, 1 shown value, 2 the row's key text, and 3 its row index. The
    ''' increase call on a counter is used to record at the current value and then move the counter
    ''' on for the next row.
    ''' </summary>
    Protected Sub UpdateHumidityAndCO2ANdMinMaxLevelSetInGrid(ByRef dg_table As DalnoMex.datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' Table version 4 or higher selects the new humidity layout.
        If m_objSys_Humidity.Table_Version >= CType(4, DalnoMex.TableVersion) Then  ' 409 table new card

            With dg_table
                dg_table.AddRow()
                ' A header row records its index for PrepareGridForDisplay. Its value cell is
                ' blanked while row_num moves to the next row.
                header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                .item(row_num, 0, -1) = Language.Item("Sys_Param_Humidity_Header").ToString().ToUpper()
                .item(Utilities.increase(row_num), 1, -1) = ""
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_Humidity_struct.Humidity_Hyst")
                .item(row_num, 1, -1) = m_objSys_Humidity.HumidityHyst_New()
                .item(row_num, 2, -1) = "Sys_Humidity_struct.Humidity_Hyst"
                ' Stores this row's index in column 3 and advances row_num, so the next AddRow
                ' writes to the following index.
                .item(row_num, 3, -1) = Utilities.increase(row_num)
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_Humidity_struct.Humidity_Below_heat")
                ' The 0/1 value is turned into the same "PP_Yes_No" language key that the combo
                ' items use.
                .item(row_num, 1, -1) = Language.Item("PP_Yes_No" & m_objSys_Humidity.HumidityBelowheat_New())
                .item(row_num, 2, -1) = "Sys_Humidity_struct.Humidity_Below_heat"
                .item(row_num, 3, -1) = row_num
                ' Registers a two-item yes/no combo at this row and moves row_num on.
                ' PrepareGridForDisplay later fills it from "PP_Yes_No0" and "PP_Yes_No1".
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_Humidity_Treatment")
                .item(row_num, 1, -1) = m_objSys_Humidity.strSelectedDevice
                .item(row_num, 2, -1) = "Sys_Humidity_Treatment"
                .item(row_num, 3, -1) = row_num
                ' Passing TotalComboItems - 1 gives exactly TotalComboItems items, because the
                ' item loop bound is inclusive.
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), CInt(m_objSys_Humidity.TotalComboItems - 1), "Hum_Treatment_By", combo_rows, Nothing, Nothing)
                ' The house gives Sys_CO2New (its new card) or Sys_CO2 (the rows below).
                If m_objSys_CO2New IsNot Nothing AndAlso m_objSys_CO2New.Table_Version >= 5 Then  ' 409 table new card
                    ' The new CO2 card needs table version 5 or higher. It adds heater-treatment
                    ' rows that the older layout lacks.
                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .item(row_num, 0, -1) = Language.Item("Sys_Param_CO2_Header").ToString().ToUpper()
                    .item(Utilities.increase(row_num), 1, -1) = ""
                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
                    .item(row_num, 1, -1) = Language("PP_Yes_No" & m_objSys_CO2New.HumidityBelowheat_New())
                    .item(row_num, 2, -1) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
                    .item(row_num, 3, -1) = row_num
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_CO2_Treatment")
                    .item(row_num, 1, -1) = m_objSys_CO2New.strSelectedDevice()
                    .item(row_num, 2, -1) = "Sys_CO2_Treatment"
                    .item(row_num, 3, -1) = row_num
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), m_objSys_CO2New.TotalComboItems - 1, "CO2_Treatment_By_New", combo_rows, Nothing, Nothing)
                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_Humidity_Treatment_By_Heaters")
                    .item(row_num, 1, -1) = Language("PP_Yes_No" & m_objSys_CO2New.HumidityTreatmentbyHeaters_New)
                    .item(row_num, 2, -1) = "m_objSys_CO2New.HumidityTreatmentbyHeaters_New"
                    .item(row_num, 3, -1) = row_num
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_Humidity_Treatment_Out_Temp")
                    ' The temperatures go through DiffToView before display. Both rows are
                    ' recorded as one-decimal rows.
                    .item(row_num, 1, -1) = DiffToView(m_objSys_CO2New.OutsideTemptoTreatbyHeaters_New)
                    .item(row_num, 2, -1) = "m_objSys_CO2New.OutsideTemptoTreatbyHeaters_New"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .item(row_num, 3, -1) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_Diff_to_Stop_Treat_By_Heaters")
                    .item(row_num, 1, -1) = DiffToView(m_objSys_CO2New.DifftoStopTreatmentbyHeaters_New)
                    .item(row_num, 2, -1) = "m_objSys_CO2New.DifftoStopTreatmentbyHeaters_New"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .item(row_num, 3, -1) = Utilities.increase(row_num)
                Else
                    ' Older CO2 layout: only the below-heat flag and the treatment device.
                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .item(row_num, 0, -1) = Language.Item("Sys_Param_CO2_Header").ToString().ToUpper()
                    .item(Utilities.increase(row_num), 1, -1) = ""
                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
                    .item(row_num, 1, -1) = Language.Item("PP_Yes_No" & m_objSys_CO2.CO2Treatment)
                    .item(row_num, 2, -1) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
                    .item(row_num, 3, -1) = row_num
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
                    dg_table.AddRow()
                    .item(row_num, 0, -1) = Language("Sys_CO2_Treatment")
                    .item(row_num, 1, -1) = m_objSys_CO2.strSelectedDevice()
                    .item(row_num, 2, -1) = "Sys_CO2_Treatment"
                    .item(row_num, 3, -1) = row_num
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), CInt(m_objSys_CO2.TotalComboItems - 1), "CO2_Treatment_By", combo_rows, Nothing, Nothing)
                End If
            End With

        Else
            ' Humidity table versions below 4 show ventilation compensation as a fan choice in
            ' place of the treatment device.
            With dg_table
                dg_table.AddRow()
                header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                .item(row_num, 0, -1) = Language.Item("Sys_Param_Humidity_Header").ToString().ToUpper()
                .item(Utilities.increase(row_num), 1, -1) = ""
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_Humidity_struct.Humidity_Hyst")
                .item(row_num, 1, -1) = m_objSys_Humidity.HumidityHyst()
                .item(row_num, 2, -1) = "Sys_Humidity_struct.Humidity_Hyst"
                .item(row_num, 3, -1) = Utilities.increase(row_num)
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_Humidity_struct.Humidity_Below_heat")
                .item(row_num, 1, -1) = Language.Item("PP_Yes_No" & m_objSys_Humidity.HumidityBelowheat())
                .item(row_num, 2, -1) = "Sys_Humidity_struct.Humidity_Below_heat"
                .item(row_num, 3, -1) = row_num
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_Humidity_struct.Ventilation_Compensation")
                .item(row_num, 1, -1) = GetRelayLanguageString(m_objSys_Humidity.VentilationCompensation)
                .item(row_num, 2, -1) = "Sys_Humidity_struct.Ventilation_Compensation"
                .item(row_num, 3, -1) = row_num
                ' The fan combo gets TotalFan + 1 items. They are taken from the humidity table's
                ' fan list through the "Exh_Fan_Exist" branch.
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), CInt(m_objSys_Humidity.TotalFan), "Exh_Fan_Exist", combo_rows, Nothing, Nothing)
                dg_table.AddRow()
                header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                .item(row_num, 0, -1) = Language.Item("Sys_Param_CO2_Header").ToString().ToUpper()
                .item(Utilities.increase(row_num), 1, -1) = ""
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
                .item(row_num, 1, -1) = Language.Item("PP_Yes_No" & m_objSys_CO2.CO2Treatment)
                .item(row_num, 2, -1) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
                .item(row_num, 3, -1) = row_num
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
                dg_table.AddRow()
                .item(row_num, 0, -1) = Language("Sys_CO2Level_Struct.Ventilation_Compensation")
                .item(row_num, 1, -1) = GetRelayLanguageString(m_objSys_CO2.VentilationCompensation)
                .item(row_num, 2, -1) = "Sys_CO2Level_Struct.Ventilation_Compensation"
                .item(row_num, 3, -1) = row_num
                ' The CO2 compensation combo uses the humidity table's fan count and list, so both
                ' combos offer the same choices.
                Utilities.define_grid_cell_combo(Utilities.increase(row_num), CInt(m_objSys_Humidity.TotalFan), "Exh_Fan_Exist", combo_rows, Nothing, Nothing)
            End With

        End If
        ' The soft level rows, as the 4.06 shows them: the send reads them back into
        ' Sys_SoftMinMaxLevel, which this table reads and sends with the others.
        UpdateSoftLevelSetInGrid(dg_table, row_num, header_row_index, Decimal_row_index)
    End Sub
End Class
