' Fills the system-parameters grid with one row per setting, grouped under upper-cased section
' headers. Each value is read from the per-area system objects the class holds and shown through
' the language table. A single local counter tracks the row being written, and the last write of
' each row advances it, so the order of the sections below fixes every row index. While building,
' the method records header row indices in header_rows_list and the rows entered for decimal
' handling in Decimal_rows, and it registers combo-box rows through define_grid_cell_combo into
' combo_rows. It ends by storing the row count in m_intTableTotalRows and the first silo row in
' StartRowToLockCell.
Imports DalnoMex.Utilities
Imports SolnoLio.cTable
Imports DalnoMex.datagridTable
Imports DalnoMex
Partial Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable

    ' Grid columns: description, value, then the hidden language key and row number that
    ' GetValueFromGridByName and GetRowNumFromGridByName look rows up by. GRID writes in place
    ' (no inserted row).
    Private Const CNS_DES As Integer = 0
    Private Const CNS_VALUE As Integer = 1
    Private Const CNS_COL_NAME_LANG_KEY As Integer = 2
    ''' <summary>
    ''' Every non-combo row writes its own row index into this column through the increase call that
    ''' ends the row. For example, the Offset row stores 1 here.
    ''' </summary>
    Private Const CNS_DECIMAL_COL As Integer = 3
    ''' <summary>
    ''' This is the same index as CNS_DECIMAL_COL. Plain rows write their row number through
    ''' CNS_DECIMAL_COL and combo rows through CNS_CONTROL_TYPE, so on every data row column 3 ends
    ''' up holding that row's own index.
    ''' </summary>
    Private Const CNS_CONTROL_TYPE As Integer = 3
    ''' <summary>
    ''' Header rows clear their value cell with the two-argument indexer, so those are the only cell
    ''' writes below that leave this argument out.
    ''' </summary>
    Private Const GRID As Integer = -1

    ''' <summary>
    ''' Row indices come only from the local counter, which starts at 0, and not from any row count
    ''' the grid keeps. Overridable, so a derived class can replace the whole layout. The method
    ''' adds to header_rows_list, Decimal_rows and combo_rows, so those must already exist when it
    ''' is called.
    ''' </summary>
    Public Overridable Sub UpdateDataGridPrecision(ByRef dg_table As datagridTable)
        ' intTableTotalRow is the row being written. intheader_row_list and intDecimalRowList are
        ' the next insert positions in header_rows_list and Decimal_rows. By the end, the shown
        ' code has made 16 header inserts, 22 Decimal_rows inserts and 13 define_grid_cell_combo
        ' calls.
        Dim intRowLine, intTableTotalRow, intheader_row_list, intDecimalRowList As Integer
        intRowLine = 0 : intTableTotalRow = 0 : intheader_row_list = 0 : intDecimalRowList = 0 : intDecimalRowList = 0
        ' dg and dg_table refer to the same grid. Cells are written through dg, and rows are added
        ' through dg_table.
        Dim dg = dg_table
        'TEMP CURVE
        dg_table.AddRow()
        ' The first header is recorded at list position 0 with row 0, read before the counter
        ' moves.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        ' Unlike the later headers, this one advances the counter on its description write and
        ' never writes its value cell, so the Offset row that follows lands at row 1.
        dg(increase(intTableTotalRow), CNS_DES, GRID) = Me.Language.Item("Sys_Param_Temp_Curve_Header").ToString.ToUpper
        dg_table.AddRow()
        ' Each data row writes four cells in a fixed order: translated description, display value,
        ' untranslated language key, then the hidden row number. Only the last of these moves the
        ' counter, so all four land on the same row.
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Offset")
        ' DiffToView converts the stored difference into its display value. Every row shown
        ' through DiffToView below is also entered in Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Offset)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Offset"
        ' This records the current row (1 here) at the next Decimal_rows position before the
        ' counter moves. If this line came after the next one, it would record the following row
        ' instead.
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        ' This stores the row's own index in the hidden column and, through increase, moves the
        ' counter on to the next row. Every non-combo row ends this way.
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Reminder")
        ' Rows 2, 3 and 4 (Reminder, Target_Hyst, Heater_Hyst) repeat the Offset pattern, each
        ' adding one more Decimal_rows entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Reminder)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Reminder"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Target_Hyst")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Target_Hyst"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Heater_Hyst")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Heater_Hyst"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Temp_Comp_Percent")
        ' Temp_Comp_Percent is shown as stored, without DiffToView, and gets no Decimal_rows
        ' entry, unlike its neighbours.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Temp_Comp_Percent"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Fast_Cool_respond")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Fast_Cool_respond"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Min_Heater")
        ' The stored number is appended to the option-list key to pick the display text. For
        ' example, a Min_Heater of 1 looks up "PP_Min_Vent_Combo1".
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Min_Vent_Combo" & Me.m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Min_Heater"
        ' Combo rows write their index into column 3 while the counter still points at them, then
        ' hand the same row to define_grid_cell_combo through increase, which advances the counter
        ' for the next row.
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        ' This registers row 7 as a combo over the "PP_Min_Vent_Combo" list in combo_rows. The
        ' second argument differs between combos: 2 here and in the soft-level rows, CNS_VALUE (1)
        ' for the yes/no and side-vent rows, 4 for the light signal, 7 for the feed cycle and the
        ' silo count for the active silo.
        define_grid_cell_combo(increase(intTableTotalRow), 2, "PP_Min_Vent_Combo", combo_rows)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_TempCurve_Struct.Non_Brood_diff")
        ' Non_Brood_diff at row 8 closes the temperature-curve section with the sixth Decimal_rows
        ' entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_TempCurve_Struct.Non_Brood_diff"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        'RADIANT HEATERS
        dg_table.AddRow()
        ' From here on, a header takes two writes: the description at the current row, then an
        ' empty value cell whose write advances the counter. The radiant header lands at row 9.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Radiant_Header").ToString.ToUpper
        ' This clears the header's value cell and moves the counter past the header row.
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_RadiantHeaters_Struct.Rad_Diff")
        ' Rad_Diff and High_Rad_Diff at rows 10 and 11 are differences shown through DiffToView
        ' and entered in Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_RadiantHeaters_Struct.Rad_Diff"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_RadiantHeaters_Struct.High_Rad_Diff")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_RadiantHeaters_Struct.High_Rad_Diff"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

        ' The ignition time at row 12 is shown as stored, with no Decimal_rows entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        ' HUMIDITY
        dg_table.AddRow()
        ' The humidity header lands at row 13, and its two settings follow at rows 14 and 15.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Humidity_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Humidity_struct.Humidity_Hyst")
        ' The humidity values are read from properties of m_objSys_Humidity rather than from a
        ' nested structure like the other sections use. The hysteresis is shown as stored, with no
        ' Decimal_rows entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Humidity.HumidityHyst
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Humidity_struct.Humidity_Hyst"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)


        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Humidity_struct.Humidity_Below_heat")
        ' The yes/no text comes from the "PP_Yes_No" key with the stored value appended. For
        ' example, a stored 0 looks up "PP_Yes_No0".
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & Me.m_objSys_Humidity.HumidityBelowheat)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Humidity_struct.Humidity_Below_heat"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)

        ' CO2
        dg_table.AddRow()
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_CO2_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CO2Level_Struct.CO2TreatmentBelowHeat")
        ' The CO2 row (17) takes its yes/no value from m_intCO2Treatment, while its language key
        ' names the below-heat treatment setting.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & Me.m_objSys_CO2.m_intCO2Treatment)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)
        'SOFT MIN MAX LEVEL
        dg_table.AddRow()
        ' The soft-level header lands at row 18.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Soft_Level_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        ' Both branches add two rows, at 19 and 20, and store the same struct keys in the
        ' language-key column. Only the translated description keys differ, so later row indices
        ' and lookups by key do not depend on Table_Version.
        If Me.m_objSys_SoftMinMaxLevel.Table_Version >= 2 Then
            dg_table.AddRow()
            dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("MinMaxLevelByWeightSetPointWarm")
            ' Soft_Diff is shown through DiffToView and recorded in Decimal_rows in both branches.
            dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff)
            dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_MinMaxLevel_Struct.Soft_Diff"
            Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
            dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

            dg_table.AddRow()
            dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("MinMaxLevelByWeightSetPointCold")
            ' The display text comes from m_listStrInOutAtticText indexed by the stored
            ' Temp_Choice, while the combo is built from the "PP_Out_In" list.
            dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_listStrInOutAtticText(Me.m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice)
            dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_MinMaxLevel_Struct.Temp_Choice"
            dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
            define_grid_cell_combo(CInt(increase(intTableTotalRow)), 2, "PP_Out_In", combo_rows)
        Else

            dg_table.AddRow()
            dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_MinMaxLevel_Struct.Soft_Diff")
            dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff)
            dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_MinMaxLevel_Struct.Soft_Diff"
            Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
            dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

            dg_table.AddRow()
            dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_MinMaxLevel_Struct.Temp_Choice")
            ' This matches the version-2 branch, apart from the description key.
            dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_listStrInOutAtticText(Me.m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice)
            dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_MinMaxLevel_Struct.Temp_Choice"
            dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
            define_grid_cell_combo(CInt(increase(intTableTotalRow)), 2, "PP_Out_In", combo_rows)

        End If
        ' PRESSURE
        dg_table.AddRow()
        ' The pressure header lands at row 21, and its eleven settings fill rows 22 to 32.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Pressuer_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.Wind_Gust")
        ' Wind_Gust at row 22 is shown as stored, with no Decimal_rows entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Wind_Gust"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.Tunnel_press")
        ' Tunnel_press and TransitionTunnel (rows 23 and 24) are yes/no combos looked up the same
        ' way as the humidity row.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & Me.m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Tunnel_press"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.TransitionTunnel")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & Me.m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.TransitionTunnel"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.SideVent")
        ' SideVent uses its own "PP_Min_Vent_Press_Combo" list both for its text and for its
        ' combo.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Min_Vent_Press_Combo" & Me.m_objSys_StaticPressure.m_structSysPressure.SideVent)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.SideVent"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Min_Vent_Press_Combo", combo_rows)

        dg_table.AddRow()
        ' The low and high incoming-air rows (25 and 26) use description keys that differ from the
        ' struct keys stored in the language-key column.
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Static_pressure_Set_Low_Incoming_Air")
        ' The low and high pressure settings go through DiffToView and are entered in
        ' Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Static_pressure_Set_High_Incoming_Air")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.PressEmergencyDelay")
        ' Rows 27 to 32 (emergency delay and opening, minimum and tunnel low-pressure levels,
        ' produce time, attic advance opening) are all shown as stored, with no Decimal_rows
        ' entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.EmergecyOpen")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.EmergecyOpen"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.Min_Level_Low_Press")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.Tunnel_Low_Press")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.Press_Produce_Time")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.Press_Produce_Time"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_StaticPressure_Struct.AtticAdvanceOpen")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_StaticPressure_Struct.AtticAdvanceOpen"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        ' VENT LEVEL
        dg_table.AddRow()
        ' The vent-level header lands at row 33, with its nine settings at rows 34 to 42.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Vent_Level_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.Max_levels")
        ' Max_levels, First_Tunnel_Level and Max_Fan_To_Tunnel are shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.Max_levels"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.First_Tunnel_Level")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.First_Tunnel_Level"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
        ' Only the two tunnel-exit differences (rows 37 and 38) in this section use DiffToView and
        ' Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.High_Level_Delay")
        ' The three delays and the cycle time that close this section are shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.High_Level_Delay"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.Low_Level_Delay")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.Low_Level_Delay"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.Cycle_Time_Sec")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.Cycle_Time_Sec"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        'end
        'CURTAINS
        dg_table.AddRow()
        ' The curtains header lands at row 43.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Curtains_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Curtain_Step")
        ' All five curtain settings at rows 44 to 48 are read from m_structSysCurtain and shown as
        ' stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Curtain_Step"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Day")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Level")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Calib")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Power_Up_Calib")
        ' The power-up calibration at row 49 is a yes/no combo.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)
        ' ATTIC
        dg_table.AddRow()
        ' The attic header lands at row 50. Its settings come from the same curtain structure as
        ' the section above.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Attic_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.AtticMinTemp")
        ' The two attic temperatures (rows 51 and 55) are converted with TempToView instead of
        ' DiffToView, yet are still entered in Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = TempToView(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Level")
        ' Attic_To_Level is shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Attic_From_Time")
        ' FromNumToTime turns the stored from-time and to-time numbers into time text. These rows
        ' get no Decimal_rows entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = FromNumToTime(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Time")
        dg(intTableTotalRow, CNS_VALUE, GRID) = FromNumToTime(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CurtainsSetup_Struct.MaxTempForAttic")
        dg(intTableTotalRow, CNS_VALUE, GRID) = TempToView(Me.m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        'end
        'COOL PAD
        dg_table.AddRow()
        ' The cool-pad header lands at row 56.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Cool_Pad_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CoolPad_Struct.Cool_Temp_Hyst")
        ' The temperature hysteresis and pad difference go through DiffToView and into
        ' Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CoolPad_Struct.Cool_Hum_Hyst")
        ' The humidity hysteresis skips DiffToView and is formatted to one decimal, so 2.5 stays
        ' "2.5" and 3 becomes "3.0". It is still entered in Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = String.Format("{0:0.0}", Me.m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CoolPad_Struct.Cool_Flush_Time")
        ' The flush time is shown as time text through FromNumToTime, and the flush duration as
        ' stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = FromNumToTime(Me.m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CoolPad_Struct.Cool_Flush_Time"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CoolPad_Struct.Cool_Flush_Duration")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CoolPad_Struct.Cool_PadDiff")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CoolPad_Struct.Cool_PadDiff"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_CoolPad_Struct.Cool_Min_Level")
        ' The cool-pad minimum level at row 62 is shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_CoolPad_Struct.Cool_Min_Level"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        ' FOGGERS 
        dg_table.AddRow()
        ' The foggers header lands at row 63.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Foggers_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Foggers_Struct.Foog_Temp_Hyst")
        ' The fogger temperature hysteresis goes through DiffToView like the cool-pad one.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Foggers_Struct.Foog_Temp_Hyst"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Foggers_Struct.Foog_Hum_Hyst")
        ' Unlike Cool_Hum_Hyst, this humidity hysteresis is written unformatted, though it is also
        ' entered in Decimal_rows.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Foggers_Struct.Foog_Hum_Hyst"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Foggers_Struct.FoggMinLevel")
        ' The fogger minimum and maximum levels are shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Foggers.m_structFoggers.FoggMinLevel
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Foggers_Struct.FoggMinLevel"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Foggers_Struct.FoggMaxLevel")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Foggers.m_structFoggers.FoggMaxLevel
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Foggers_Struct.FoggMaxLevel"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        ' The lights header lands at row 68 and follows the same two-write header pattern.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Lights_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.Sunrise")
        ' The sunrise, sunset and spike settings at rows 69 to 74 are shown as stored, with no
        ' Decimal_rows entry.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.Sunrise
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.Sunrise"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.Sunset")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.Sunset
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.Sunset"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.SpikeDay")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.SpikeDay
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.SpikeDay"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.SpikeCycle")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.SpikeCycle
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.SpikeCycle"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.SpikeTime")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.SpikeTime
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.SpikeTime"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.SpikeAdd")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.SpikeAdd
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.SpikeAdd"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.Signal")
        Dim signal_relay = Me.m_objSys_Light.m_structSysLight.Signal
        ' A stored signal of 0 is passed on unchanged. Any other value is raised by 145 before the
        ' relay text lookup, so a stored 3 is looked up as 148.
        signal_relay = If(signal_relay = 0, signal_relay, signal_relay + 145)
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.GetRelayLanguageString(signal_relay)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.Signal"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        ' This combo is keyed by the field's own language key rather than by a "PP_" option list,
        ' with 4 as its second argument.
        define_grid_cell_combo(increase(intTableTotalRow), 4, "Sys_Light_Struct.Signal", combo_rows)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.SignalBefore")
        ' SignalBefore and SignalDuring are shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.SignalBefore
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.SignalBefore"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.SignalDuring")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_Light.m_structSysLight.SignalDuring
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.SignalDuring"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Light_Struct.Sensor")
        ' The sensor flag is copied to a local and then mapped through "PP_Yes_No" like the other
        ' yes/no rows.
        Dim r = Me.m_objSys_Light.m_structSysLight.Sensor
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & r)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Light_Struct.Sensor"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)
        ' end
        dg_table.AddRow()
        ' The water-and-feed header lands at row 79, with the feed-cycle combo at row 80.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_WaterAndFeed_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_WaterAndFeed_Struct.FeedCycle")
        ' The text is the FeedCycleOptions entry at the stored FeedCycle index. The combo uses the
        ' "FeedCycle" list with 7 as its second argument.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_WaterAndFeed.FeedCycleOptions(Me.m_objSys_WaterAndFeed.FeedCycle)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_WaterAndFeed_Struct.FeedCycle"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), 7, "FeedCycle", combo_rows)
        dg_table.AddRow()
        ' The feed header lands at row 81. Its value write leaves the counter at 82.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Feed_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""
        ' At this point the counter already points at the first silo row (82 in this trace), which
        ' is recorded as StartRowToLockCell.
        Me.StartRowToLockCell = intTableTotalRow
        ' Feed Left To Feed text
        For index = 0 To Me.m_intNumberOfSilos - 1
            dg_table.AddRow()
            ' The "#" in the description is replaced by the 1-based silo number, and the stored
            ' key gets the same suffix. For example, index 0 gives the key
            ' "Sys_FeedInv_Struct.Total_Feed_In_Bin1", so each silo row has a distinct key.
            dg(intTableTotalRow, CNS_DES, GRID) = Language.Item("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (index + 1).ToString)
            ' The inventory is converted with WeightToViewNoFormat, then formatted with the
            ' "{0:0}" pattern. These rows get no Decimal_rows entry.
            dg(intTableTotalRow, CNS_VALUE, GRID) = String.Format("{0:0}", WeightToViewNoFormat(Me.m_snlArrayFeedInventory(index)))
            dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (index + 1).ToString
            dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        Next
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_FeedInv_Struct.Active_Silo")
        ' ActiveFeedBin, converted with CInt, indexes m_strListActiveFeeder for the text. The
        ' combo passes m_intNumberOfSilos as its second argument.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_strListActiveFeeder(CInt(Me.m_objActiveSilo.ActiveFeedBin))
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_FeedInv_Struct.Active_Silo"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        define_grid_cell_combo(increase(intTableTotalRow), Me.m_intNumberOfSilos, "PP_ActiveFeedBin", combo_rows)
        'EMERGENCY
        dg_table.AddRow()
        ' With N silos, the active silo sits at row 82 + N and this emergency header at row 83 +
        ' N.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Emergency_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.Back_High_Diff")
        ' The two backup differences go through DiffToView and are the last two of the 22
        ' Decimal_rows entries.
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_EmergencySet.m_structEmergency.Back_High_Diff)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.Back_High_Diff"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.Backup_Low_Diff")
        dg(intTableTotalRow, CNS_VALUE, GRID) = DiffToView(Me.m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
        Decimal_rows.Insert(increase(intDecimalRowList), intTableTotalRow)
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.MV_Day_1_On")
        ' The day-1 and day-50 on/off values and the fan delay are shown as stored.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.MV_Day_1_On"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.MV_Day_1_Off")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.MV_Day_50_On")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.MV_Day_50_On"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.MV_Day_50_Off")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)

        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_EmergencySet_Struct.Fans_Delay")
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.m_objSys_EmergencySet.m_structEmergency.Fans_Delay
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_EmergencySet_Struct.Fans_Delay"
        dg(intTableTotalRow, CNS_DECIMAL_COL, GRID) = increase(intTableTotalRow)
        'ALARM
        dg_table.AddRow()
        ' The alarm header lands at row 91 + N, and its single setting follows at 92 + N.
        Me.header_rows_list.Insert(increase(intheader_row_list), intTableTotalRow)
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Param_Alarm_Header").ToString.ToUpper
        dg(increase(intTableTotalRow), CNS_VALUE) = ""

        ' Because the counter starts at 0 and moves once per row, the final count is 93 + N. For
        ' example, four silos give 97 rows, and the Table_Version branch does not change this
        ' total.
        dg_table.AddRow()
        dg(intTableTotalRow, CNS_DES, GRID) = Me.Language.Item("Sys_Alarm_Setting_Struct.Advanced")
        ' The advanced alarm flag is taken from AlarmMode and shown through the "PP_Yes_No"
        ' lookup.
        dg(intTableTotalRow, CNS_VALUE, GRID) = Me.Language.Item("PP_Yes_No" & Me.m_objSys_Alarm_Setting.AlarmMode)
        dg(intTableTotalRow, CNS_COL_NAME_LANG_KEY, GRID) = "Sys_Alarm_Setting_Struct.Advanced"
        dg(intTableTotalRow, CNS_CONTROL_TYPE, GRID) = intTableTotalRow
        ' The counter moves past this last row, so m_intTableTotalRows below gets the row count.
        define_grid_cell_combo(increase(intTableTotalRow), CNS_VALUE, "PP_Yes_No", combo_rows)
        ' end

        m_intTableTotalRows = intTableTotalRow

    End Sub


End Class
