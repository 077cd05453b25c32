' Fills a parameter grid with one labelled row per system parameter, grouped under section header
' rows. UpdateDataGridVer7S moves a single row counter down the grid. For each parameter it writes
' a localized label, a display value, a key string and the row's own index, in columns 0 to 3.
' Alongside the grid it records header rows, decimal-valued rows and drop-down rows in the class's
' header_rows_list, Decimal_rows and combo_rows collections. Rows that exist only for later table
' versions push every row below them down, so every row position comes from the running counter
' and none is a fixed number.
Imports System.Security.Permissions
Imports Dundas.Charting.WinControl
Imports SolnoLio.cPlatinumTable
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable
#Region "Platinum Table "


    ''' <summary>
    ''' Writes rows top to bottom into dg_table, which is filled in place, so the order of the
    ''' blocks below is the order on screen. Reads m_objSystemParameters, Table_Version,
    ''' m_intNumberOfSilos, m_snlArrayFeedInventory and m_strListActiveFeeder, so these must hold
    ''' current data before the call.
    ''' </summary>
    Private Sub UpdateDataGridVer7S(ByRef dg_table As DalnoMex.datagridTable)
        ' Next grid row to write. Every block advances it exactly once, through the increase call
        ' in its last statement. The statements that follow then address the next row, so a block
        ' can be added or removed without renumbering the others.
        Dim row_num As Integer = 0
        ' Position in header_rows_list for the next header. It counts up from 0, so each
        ' List.Insert index stays within the list's count, and any entries already in the list end
        ' up after the ones inserted here.
        Dim header_row_num As Integer = 0
        Dim header_index As Integer = 0
        ' Position in Decimal_rows for the next decimal row, used the same way as header_index.
        Dim decimal_index As Integer = 0


        ' Every write below goes through the grid's Set member with a row and a column.
        With dg_table
            ' The first header lands on row 0 and sets only column 0. The increase inside that
            ' same write leaves row_num at 1 for the first parameter.
            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](increase(row_num), 0) = Language("Sys_Param_Temp_Curve_Header")


            ' Standard parameter row: column 0 is the localized label, column 1 the displayed
            ' value, column 2 the key string naming the parameter, and column 3 the row's own
            ' index.
            .[Set](row_num, 0) = Language("Sys_TempCurve_Struct.Offset")
            ' Stored temperature differences pass through DiffToView before display, and the row
            ' is listed in Decimal_rows.
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Offset)
            .[Set](row_num, 2) = "Sys_TempCurve_Struct.Offset"
            ' The row is recorded before column 3 is written because that write advances row_num.
            ' Swapping the two lines would record the following row instead.
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_TempCurve_Struct.Reminder")
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Reminder)
            .[Set](row_num, 2) = "Sys_TempCurve_Struct.Reminder"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            ' Section header pattern: the row goes into header_rows_list, the title into column 0,
            ' and column 1 is blanked by the same write that advances row_num. Header rows get no
            ' key or index in columns 2 and 3.
            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Pressuer_Header")
            .[Set](increase(row_num), 1) = ""

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.Wind_Gust")
            ' Plain numeric parameters are shown as stored, with no conversion and no Decimal_rows
            ' entry.
            .[Set](row_num, 1) = m_objSystemParameters.Pressure.Wind_Gust
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.Wind_Gust"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.Tunnel_press")
            ' The display text comes from a language key built by appending the stored number to
            ' the combo prefix. A stored 0 reads "PP_Yes_No0" and a stored 1 reads "PP_Yes_No1".
            .[Set](row_num, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.Tunnel_press)
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.Tunnel_press"
            ' Combo rows write their index without advancing. The advance happens in the row
            ' argument of define_grid_cell_combo, which is handed this same row together with the
            ' key prefix and combo_rows.
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
            .[Set](row_num, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.TransitionTunnel)
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.TransitionTunnel"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.SideVent")
            ' Same lookup scheme with a different prefix, so the stored value must match a key
            ' suffix under "PP_Min_Vent_Press_Combo".
            .[Set](row_num, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSystemParameters.Pressure.SideVent)
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.SideVent"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Min_Vent_Press_Combo", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
            .[Set](row_num, 1) = m_objSystemParameters.Pressure.PressEmergencyDelay
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
            .[Set](row_num, 1) = m_objSystemParameters.Pressure.EmergecyOpen
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.EmergecyOpen"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.STD_MinTunLevel")
            .[Set](row_num, 1) = m_objSystemParameters.Pressure.STD_MinTunLevel
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.STD_MinTunLevel"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.TR_Start_Fan")
            .[Set](row_num, 1) = m_objSystemParameters.Pressure.TR_Start_Fan
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.TR_Start_Fan"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.Motor")
            ' Same lookup scheme under the "PP_Slow_Fast" prefix.
            .[Set](row_num, 1) = Language("PP_Slow_Fast" & m_objSystemParameters.Pressure.Motor)
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.Motor"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Slow_Fast", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            .[Set](row_num, 1) = m_objSystemParameters.Pressure.Press_Produce_Time
            .[Set](row_num, 2) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            .[Set](row_num, 3) = increase(row_num)

            ' Present only for table version 11 or later. For older tables this row is skipped and
            ' every row after it sits one position higher.
            If Table_Version >= 11 Then
                .[Set](row_num, 0) = Language("Sys_StaticPressure_Struct.SecondPressureFan")
                ' A stored 0 leaves the relay at Relays.NONE. A positive n is added to
                ' Relays.RADIANT16IGNITION, so n = 1 selects the value one above that member and n
                ' = 3 the value three above.
                Dim relay As Relays = Relays.NONE
                If m_objSystemParameters.Pressure.SecondPressureFan > 0 Then relay = Relays.RADIANT16IGNITION
                relay += m_objSystemParameters.Pressure.SecondPressureFan
                ' The relay text comes from GetRelayLanguageString and not from Language, so this
                ' row does not follow the prefix-plus-number key scheme used by the other combos.
                .[Set](row_num, 1) = GetRelayLanguageString(relay)
                .[Set](row_num, 2) = "Sys_StaticPressure_Struct.SecondPressureFan"
                .[Set](row_num, 3) = row_num
                ' Uses the "RelayCode_" prefix for its list and passes 30 where the yes/no combos
                ' pass 1.
                define_grid_cell_combo(increase(row_num), 30, "RelayCode_", combo_rows, Nothing, Nothing)
            End If

            header_rows_list.Insert(increase(header_index), row_num)
            ' Opens the minimum-ventilation section, whose five rows all read bits of the single
            ' Min_Vent.Curtain field.
            .[Set](row_num, 0) = Language("Sys_Param_Curtains_Minimun_Vent_Header")
            .[Set](increase(row_num), 1) = ""


            ' Curtain is a bit field: bit 1 is curtain 1, bit 2 curtain 2, bit 4 curtain 3, bit 8
            ' curtain 4 and bit 16 the tunnel row. The "#" in the shared label is replaced by the
            ' curtain number, and each row gets its own numbered key.
            .[Set](row_num, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "1")
            ' Masking with 1 already yields 0 or 1, so no division is needed here.
            .[Set](row_num, 1) = Language("PP_Yes_No" & (m_objSystemParameters.Min_Vent.Curtain And CInt(1)))
            .[Set](row_num, 2) = "Sys_MinVent_Struct.Curtain1"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "2")
            ' Masking then dividing by the bit value turns the bit into 0 or 1. The / result is a
            ' Double, and it concatenates as "0" or "1", so the yes/no key still matches. For
            ' example, Curtain = 13 (8+4+1) shows yes for curtains 1, 3 and 4 and no for curtain 2
            ' and the tunnel.
            .[Set](row_num, 1) = Language("PP_Yes_No" & ((m_objSystemParameters.Min_Vent.Curtain And CInt(2)) / 2))
            .[Set](row_num, 2) = "Sys_MinVent_Struct.Curtain2"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "3")
            .[Set](row_num, 1) = Language("PP_Yes_No" & ((m_objSystemParameters.Min_Vent.Curtain And CInt(4)) / 4))
            .[Set](row_num, 2) = "Sys_MinVent_Struct.Curtain3"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_MinVent_Struct.Curtain").ToString.Replace("#", "4")
            .[Set](row_num, 1) = Language("PP_Yes_No" & ((m_objSystemParameters.Min_Vent.Curtain And CInt(8)) / 8))
            .[Set](row_num, 2) = "Sys_MinVent_Struct.Curtain4"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            .[Set](row_num, 0) = Language("Sys_MinVent_Struct.Tunnel")
            ' The tunnel flag is bit 16 of the same Curtain field, not a separate Min_Vent member.
            .[Set](row_num, 1) = Language("PP_Yes_No" & ((m_objSystemParameters.Min_Vent.Curtain And CInt(16)) / 16))
            .[Set](row_num, 2) = "Sys_MinVent_Struct.Tunnel"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Temp_And_Timer_Header")
            .[Set](increase(row_num), 1) = ""


            ' Opens the temperature and timer section: two plain values, then one difference
            ' converted with DiffToView.
            .[Set](row_num, 0) = Language("Sys_TempCurve_Struct.Min_Tun_Fan_On")
            .[Set](row_num, 1) = m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On
            .[Set](row_num, 2) = "Sys_TempCurve_Struct.Min_Tun_Fan_On"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            .[Set](row_num, 1) = m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay
            .[Set](row_num, 2) = "Sys_VentLevels_Struct.Tunnel_Exit_Delay"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_TempCurve_Struct.Non_Brood_diff")
            ' Decimal row, like the other DiffToView rows.
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Non_Brood_diff)
            .[Set](row_num, 2) = "Sys_TempCurve_Struct.Non_Brood_diff"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Stir_Fan_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_StirFan_Struct.Stir_Dev")
            ' Stir fan rows: two plain values, then the StirFlag combo under the "PP_Stop_Cont"
            ' prefix.
            .[Set](row_num, 1) = m_objSystemParameters.Stir_Fan.Stir_Dev
            .[Set](row_num, 2) = "Sys_StirFan_Struct.Stir_Dev"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StirFan_Struct.stir_Duration")
            .[Set](row_num, 1) = m_objSystemParameters.Stir_Fan.stir_Duration
            .[Set](row_num, 2) = "Sys_StirFan_Struct.stir_Duration"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_StirFan_Struct.StirFlag")
            .[Set](row_num, 1) = Language("PP_Stop_Cont" & m_objSystemParameters.Stir_Fan.StirFlag)
            .[Set](row_num, 2) = "Sys_StirFan_Struct.StirFlag"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Stop_Cont", combo_rows, Nothing, Nothing)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Radiant_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard")
            ' The label key and the column-2 key differ in this row. The value comes from
            ' Rad_Heat.High_Rad_Diff and is converted as a difference.
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Rad_Heat.High_Rad_Diff)
            .[Set](row_num, 2) = "Sys_RadiantHeaters_Struct.Rad_Diff"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            .[Set](row_num, 1) = m_objSystemParameters.Rad_Heat.Ignition_Rad_Time
            .[Set](row_num, 2) = "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"
            .[Set](row_num, 3) = increase(row_num)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Cool_Pad_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Temp_Hyst")
            ' Cooling pad section: two decimal hysteresis rows, a time row, a plain duration and a
            ' decimal pad difference.
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst)
            .[Set](row_num, 2) = "Sys_CoolPad_Struct.Cool_Temp_Hyst"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            ' Shown without DiffToView, yet still listed in Decimal_rows, so the decimal marking
            ' does not depend on the conversion used.
            .[Set](row_num, 1) = m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst
            .[Set](row_num, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            ' The stored number is turned into time text by FromNumToTime and not shown raw. The
            ' row is not listed in Decimal_rows.
            .[Set](row_num, 1) = FromNumToTime(m_objSystemParameters.Cool_Pad.Cool_Flush_Time)
            .[Set](row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
            .[Set](row_num, 1) = m_objSystemParameters.Cool_Pad.Cool_Flush_Duration
            .[Set](row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CoolPad_Struct.Cool_PadDiff")
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_PadDiff)
            .[Set](row_num, 2) = "Sys_CoolPad_Struct.Cool_PadDiff"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Curtains_Header")
            .[Set](increase(row_num), 1) = ""

            .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Step_Size")
            ' Curtain setup rows: five plain numeric values followed by the CurtRelayLock yes/no
            ' combo.
            .[Set](row_num, 1) = m_objSystemParameters.Curtains.Step_Size
            .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Step_Size"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Curtain_Step")
            .[Set](row_num, 1) = m_objSystemParameters.Curtains.Curtain_Step
            .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Curtain_Step"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Stage_Delay")
            .[Set](row_num, 1) = m_objSystemParameters.Curtains.Stage_Delay
            .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Stage_Delay"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            .[Set](row_num, 1) = m_objSystemParameters.Curtains.TR_Curt_Stop_Fan
            .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            .[Set](row_num, 1) = m_objSystemParameters.Curtains.Curt_Stop_Fan
            .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Curt_Stop_Fan"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.CurtRelayLock")
            .[Set](row_num, 1) = Language("PP_Yes_No" & m_objSystemParameters.Curtains.CurtRelayLock)
            .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.CurtRelayLock"
            .[Set](row_num, 3) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            ' Version gating is nested. Tables at version 8 to 10 get Attic_To_Day, Attic_Stop_Fan
            ' and TemperatureToDisableAttic appended to the curtains section. Version 11 and later
            ' also get an attic header and the two attic time rows. Below 8, the whole block is
            ' skipped.
            If Table_Version >= 8 Then
                If Table_Version >= 11 Then
                    header_rows_list.Insert(increase(header_index), row_num)
                    .[Set](row_num, 0) = Language("Sys_Param_Attic_Header")
                    .[Set](increase(row_num), 1) = ""
                End If

                ' Attic_To_Day is the only attic row shown to every table at version 8 or later.
                .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Day")
                .[Set](row_num, 1) = m_objSystemParameters.Curtains.Attic_To_Day
                .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Day"
                .[Set](row_num, 3) = increase(row_num)

                If Table_Version >= 11 Then
                    .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
                    ' Both attic times go through FromNumToTime, like Cool_Flush_Time.
                    .[Set](row_num, 1) = FromNumToTime(m_objSystemParameters.Curtains.AtticFromTime)
                    .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                    .[Set](row_num, 3) = increase(row_num)

                    .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
                    .[Set](row_num, 1) = FromNumToTime(m_objSystemParameters.Curtains.AtticToTime)
                    .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                    .[Set](row_num, 3) = increase(row_num)
                End If

                .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan")
                ' Same relay offset rule as the second pressure fan: 0 gives NONE and a positive n
                ' gives RADIANT16IGNITION plus n.
                Dim relay As Relays = Relays.NONE
                If m_objSystemParameters.Curtains.Attic_Stop_Fan > 0 Then relay = Relays.RADIANT16IGNITION
                relay += m_objSystemParameters.Curtains.Attic_Stop_Fan
                .[Set](row_num, 1) = GetRelayLanguageString(relay)
                .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"
                .[Set](row_num, 3) = row_num
                ' The same "RelayCode_" prefix as the pressure fan row, but this call passes 31
                ' instead of 30.
                define_grid_cell_combo(increase(row_num), 31, "RelayCode_", combo_rows, Nothing, Nothing)

                .[Set](row_num, 0) = Language("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
                ' Converted as an absolute temperature with TempToView, not as a difference, and
                ' listed as a decimal row.
                .[Set](row_num, 1) = TempToView(m_objSystemParameters.Curtains.TemperatureToDisableAttic, False)
                .[Set](row_num, 2) = "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic"
                Decimal_rows.Insert(increase(decimal_index), row_num)
                .[Set](row_num, 3) = increase(row_num)
            End If

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Humidity_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_Humidity_struct.Humidity_Hyst")
            ' Humidity hysteresis is shown raw and is not listed in Decimal_rows, unlike
            ' Cool_Hum_Hyst.
            .[Set](row_num, 1) = m_objSystemParameters.Humidity.Humidity_Hyst
            .[Set](row_num, 2) = "Sys_Humidity_struct.Humidity_Hyst"
            .[Set](row_num, 3) = increase(row_num)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Lights_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_Light_Struct.Sunrise")
            .[Set](row_num, 1) = m_objSystemParameters.Light.Sunrise
            .[Set](row_num, 2) = "Sys_Light_Struct.Sunrise"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_Light_Struct.Sunset")
            .[Set](row_num, 1) = m_objSystemParameters.Light.Sunset
            .[Set](row_num, 2) = "Sys_Light_Struct.Sunset"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_Light_Struct.SpikeDay")
            ' The spike rows are labelled and keyed "Spike…" but read the Light.Increase_* fields,
            ' so column 2 here does not match the field name.
            .[Set](row_num, 1) = m_objSystemParameters.Light.Increase_Day
            .[Set](row_num, 2) = "Sys_Light_Struct.SpikeDay"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_Light_Struct.SpikeCycle")
            .[Set](row_num, 1) = m_objSystemParameters.Light.Increase_Cycle
            .[Set](row_num, 2) = "Sys_Light_Struct.SpikeCycle"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_Light_Struct.SpikeTime")
            .[Set](row_num, 1) = m_objSystemParameters.Light.Increase_Time
            .[Set](row_num, 2) = "Sys_Light_Struct.SpikeTime"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_Light_Struct.SpikeAdd")
            .[Set](row_num, 1) = m_objSystemParameters.Light.Increase_Addition
            .[Set](row_num, 2) = "Sys_Light_Struct.SpikeAdd"
            .[Set](row_num, 3) = increase(row_num)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Feed_Header")
            .[Set](increase(row_num), 1) = ""

            ' One row per silo. With zero silos the loop body never runs and only the active-silo
            ' row follows the header. Labels replace "#" with the 1-based silo number, and keys
            ' get the same number appended, for example "Sys_FeedInv_Struct.Total_Feed_In_Bin1"
            ' for index 0.
            For f = 0 To m_intNumberOfSilos - 1
                .[Set](row_num, 0) = Language("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", (f + 1).ToString)
                ' The inventory is rounded by RoundNumber to 0 places and formatted with "{0:0}",
                ' so the cell shows no decimal places.
                .[Set](row_num, 1) = String.Format("{0:0}", RoundNumber(m_snlArrayFeedInventory(f), 0))
                .[Set](row_num, 2) = "Sys_FeedInv_Struct.Total_Feed_In_Bin" & (f + 1).ToString
                .[Set](row_num, 3) = increase(row_num)
            Next
            .[Set](row_num, 0) = Language("Sys_FeedInv_Struct.Active_Silo")
            ' ActiveSilo is used directly as an index into m_strListActiveFeeder, so it must be
            ' within that list's range. The text shown comes from that list and not from a
            ' Language key.
            .[Set](row_num, 1) = m_strListActiveFeeder(m_objSystemParameters.ActiveSilo)
            .[Set](row_num, 2) = "Sys_FeedInv_Struct.Active_Silo"
            .[Set](row_num, 3) = row_num
            ' Passes 2 and the "PP_ActiveFeedBin" prefix, unlike the yes/no combos.
            define_grid_cell_combo(increase(row_num), 2, "PP_ActiveFeedBin", combo_rows, Nothing, Nothing)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Emergency_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.Back_High_Diff")
            ' Both emergency backup differences are converted with DiffToView and marked as
            ' decimal rows.
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Emergency.Back_High_Diff)
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.Back_High_Diff"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.Backup_Low_Diff")
            .[Set](row_num, 1) = DiffToView(m_objSystemParameters.Emergency.Backup_Low_Diff)
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.Backup_Low_Diff"
            Decimal_rows.Insert(increase(decimal_index), row_num)
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_On")
            ' Emergency minimum-ventilation on/off values and the fan delay are shown as stored.
            .[Set](row_num, 1) = m_objSystemParameters.Emergency.MV_Day_1_On
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_1_On"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_1_Off")
            .[Set](row_num, 1) = m_objSystemParameters.Emergency.MV_Day_1_Off
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_1_Off"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_On")
            .[Set](row_num, 1) = m_objSystemParameters.Emergency.MV_Day_50_On
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_50_On"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.MV_Day_50_Off")
            .[Set](row_num, 1) = m_objSystemParameters.Emergency.MV_Day_50_Off
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.MV_Day_50_Off"
            .[Set](row_num, 3) = increase(row_num)

            .[Set](row_num, 0) = Language("Sys_EmergencySet_Struct.Fans_Delay")
            .[Set](row_num, 1) = m_objSystemParameters.Emergency.Fans_Delay
            .[Set](row_num, 2) = "Sys_EmergencySet_Struct.Fans_Delay"
            .[Set](row_num, 3) = increase(row_num)

            header_rows_list.Insert(increase(header_index), row_num)
            .[Set](row_num, 0) = Language("Sys_Param_Alarm_Header")
            .[Set](increase(row_num), 1) = ""


            .[Set](row_num, 0) = Language("Sys_Alarm_Setting_Struct.Advanced")
            ' AlarmMode uses the yes/no key scheme, so only stored values with a matching
            ' "PP_Yes_No" key give readable text.
            .[Set](row_num, 1) = Language("PP_Yes_No" & m_objSystemParameters.AlarmMode)
            .[Set](row_num, 2) = "Sys_Alarm_Setting_Struct.Advanced"
            .[Set](row_num, 3) = row_num
            ' The last row. After this advance row_num equals the number of rows written, but it
            ' is local and not returned, so callers see the count only through the grid itself.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

        End With
    End Sub


#End Region
End Class
