' Builds the pressure and ventilation-by-weight sections of the system parameters grid by
' appending one row per setting to a datagridTable. Each row holds a localized label in column 0,
' the display value in column 1, a key naming the source struct field in column 2 and the row
' number in column 3. Both methods share the caller's row, header and decimal counters through
' ByRef parameters. They record row numbers in header_rows_list, Decimal_rows and combo_rows to
' mark header rows, decimal cells and drop-down cells. Which rows appear depends on VentMode for
' the pressure section, and on the stored table version and curve point setting for the
' ventilation section.
Imports DalnoMex
Imports DalnoMex.Utilities
Imports Rotem.Ralsator

Partial Public Class SystemParameters
    Inherits cPlatinumProTable


    ''' <summary>
    ''' Appends the static pressure block: a header row, the rows common to both modes, and then the
    ''' rows for either Etanering mode or the other mode. Counting the code, Etanering gives 13 rows
    ''' (header plus 12 settings) and the other mode gives 12 rows (header plus 11 settings). The
    ''' counters are ByRef, so any change made to them here is seen by the caller. combo_row_index
    ''' is accepted but not read in this method.
    ''' </summary>
    Protected Sub UpdatePressureSetInGrid(ByRef dg_table As datagridTable, _
                                          ByRef row_num As Integer, _
                                          ByRef combo_row_index As Integer, _
                                          ByRef header_row_index As Integer, _
                                          ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            ' The header row is listed in header_rows_list before its cells are written, so the
            ' entry holds the same row_num that the title row uses.
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' The title is upper-cased after translation, so the header always shows the localized
            ' text in capitals.
            .FromString(row_num, 0, -1) = language("Sys_Param_Pressuer_Header").ToString.ToUpper
            ' The header row gets an empty value cell. Its final write goes through increase, like
            ' the last write of every other row, so each row's writes must keep this order.
            .FromString(increase(row_num), 1, -1) = ""

            dg_table.AddRow()
            ' Plain numeric rows copy the struct value straight into the value cell without
            ' conversion.
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.Wind_Gust")
            .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.Wind_Gust
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Wind_Gust"
            ' Column 3 stores the row's own number.
            .FromString(row_num, 3, -1) = increase(row_num)

            ' Tunnel press 
            dg_table.AddRow()
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.Tunnel_press")
            ' Combo rows show text rather than the raw number: the stored value is appended to the
            ' combo's language key. For example, a Tunnel_press of 1 looks up "PP_Yes_No1".
            .FromString(row_num, 1, -1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.Tunnel_press)
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Tunnel_press"
            .FromString(row_num, 3, -1) = row_num
            ' For combo rows, column 3 is written before define_grid_cell_combo, and the row
            ' number passed through increase goes to the combo definition instead.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.TransitionTunnel")
            .FromString(row_num, 1, -1) = Language("PP_Yes_No" & m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel)
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.TransitionTunnel"
            .FromString(row_num, 3, -1) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)


            ' Side Vent Min Ventilation Perssure'
            dg_table.AddRow()
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.SideVent")
            ' Same lookup scheme with a different key prefix. For example, a SideVent of 2 looks
            ' up "PP_Min_Vent_Press_Combo2".
            .FromString(row_num, 1, -1) = Language("PP_Min_Vent_Press_Combo" & m_objSys_StaticPressure.m_structSysPressure.SideVent)
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.SideVent"
            .FromString(row_num, 3, -1) = row_num
            define_grid_cell_combo(increase(row_num), 1, "PP_Min_Vent_Press", combo_rows, Nothing, Nothing)

            ' Only Etanering mode shows the low and high incoming air pressure set points. They
            ' are converted by DiffToView and listed in Decimal_rows.
            If VentMode = DalnoMex.VentMode.Etanering Then
                ' Pressure_Low_Temp 
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Static_pressure_Set_Low_Incoming_Air")
                .FromString(row_num, 1, -1) = DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp)
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Pressure_Low_Temp"
                ' Decimal_rows gets the row number at position Decimal_row_index, before column 3
                ' is written, so both refer to the same row.
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .FromString(row_num, 3, -1) = increase(row_num)

                ' Pressure_Hi_Temp 
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Static_pressure_Set_High_Incoming_Air")
                .FromString(row_num, 1, -1) = DiffToView(m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp)
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Pressure_Hi_Temp"
                Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                .FromString(row_num, 3, -1) = increase(row_num)

            End If

            ' Emergency open Press Delay 
            dg_table.AddRow()
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.PressEmergencyDelay")
            ' The emergency delay and opening percentage appear in every mode and are shown
            ' unconverted.
            .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.PressEmergencyDelay"
            .FromString(row_num, 3, -1) = increase(row_num)

            ' Emergency open % 
            dg_table.AddRow()
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.EmergecyOpen")
            .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.EmergecyOpen"
            .FromString(row_num, 3, -1) = increase(row_num)

            ' The two modes fill this part of the block with different settings: two rows for
            ' Etanering, three for the other mode.
            If VentMode = DalnoMex.VentMode.Etanering Then

                ' Pressure_low   
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.Min_Level_Low_Press")
                .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Min_Level_Low_Press"
                .FromString(row_num, 3, -1) = increase(row_num)

                ' Tunnel_Low_Press  
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.Tunnel_Low_Press")
                .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Tunnel_Low_Press"
                .FromString(row_num, 3, -1) = increase(row_num)

            Else

                'STD_MinTunLevel'
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.STD_MinTunLevel")
                .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.STD_MinTunLevel"
                .FromString(row_num, 3, -1) = increase(row_num)



                'TR_Start_Fan'
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.TR_Start_Fan")
                .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.TR_Start_Fan"
                .FromString(row_num, 3, -1) = increase(row_num)

                ' Motor 
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.Motor")
                ' The Motor value selects its display text from the "PP_Slow_Fast" keys, the same
                ' way the yes/no rows do.
                .FromString(row_num, 1, -1) = Language("PP_Slow_Fast" & m_objSys_StaticPressure.m_structSysPressure.Motor)
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Motor"
                .FromString(row_num, 3, -1) = row_num
                define_grid_cell_combo(increase(row_num), 1, "PP_Slow_Fast", combo_rows, Nothing, Nothing)
            End If

            ' open tunnel Press Delay 
            dg_table.AddRow()
            ' Press_Produce_Time sits between the two mode-dependent groups in both modes, so its
            ' position in the grid does not depend on VentMode.
            .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.Press_Produce_Time")
            .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time
            .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.Press_Produce_Time"
            .FromString(row_num, 3, -1) = increase(row_num)

            ' Etanering mode ends the block with AtticAdvanceOpen. The other mode ends it with the
            ' SecondPressureFan drop-down.
            If VentMode = DalnoMex.VentMode.Etanering Then

                ' AtticAdvanceOpen   
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.AtticAdvanceOpen")
                .FromString(row_num, 1, -1) = m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.AtticAdvanceOpen"
                .FromString(row_num, 3, -1) = increase(row_num)

            Else
                ' SecondPressureFan  
                dg_table.AddRow()
                .FromString(row_num, 0, -1) = Language("Sys_StaticPressure_Struct.SecondPressureFan")
                ' No value is shown for SecondPressureFan. The cell is left empty and only the
                ' combo is defined.
                .FromString(row_num, 1, -1) = ""
                .FromString(row_num, 2, -1) = "Sys_StaticPressure_Struct.SecondPressureFan"
                .FromString(row_num, 3, -1) = row_num
                ' Unlike the other combo rows, the second argument here is computed. It is the
                ' maximum output device count of the ExhaustFan group plus that of the TunnelFan
                ' group, plus one. For example, 4 and 2 give 7. The key passed is "Tunnel".
                define_grid_cell_combo(increase(row_num), _
                                       CShort(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.Output) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Output)) + 1, _
                                       "Tunnel", _
                                       combo_rows, _
                                       Nothing, _
                                       Nothing)
            End If

        End With
    End Sub


    ''' <summary>
    ''' Appends the ventilation levels by weight block. It reads the older struct layout for table
    ''' versions 1 and 2, and the Ver3 layout for any other version. The older layout gives a header
    ''' plus 8 setting rows. The Ver3 layout adds a medium temperature row, giving a header plus 9
    ''' rows. As in the pressure block, the counters are shared ByRef and combo_row_index is not
    ''' read.
    ''' </summary>
    Protected Sub UpdateVentLevelsByWeghtSetInGrid(ByRef dg_table As datagridTable, _
                                                   ByRef row_num As Integer, _
                                                   ByRef combo_row_index As Integer, _
                                                   ByRef header_row_index As Integer, _
                                                   ByRef Decimal_row_index As Integer)
        With dg_table
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' The title row follows the same pattern as the pressure header: register it in
            ' header_rows_list, write the upper-cased title, then blank the value cell.
            .FromString(row_num, 0, -1) = language("MinMaxLevelByWeightSetTitle").ToString.ToUpper
            .FromString(increase(row_num), 1, -1) = ""


            ' The object is cast to SolnoLio.cTable only to read Table_Version, which selects the
            ' struct layout to read.
            Select Case DirectCast(Me.m_objSys_VentilationLevelsByWeight, SolnoLio.cTable).Table_Version
                Case 1, 2
                    ' VentilationLevelsByWeight Set Point 
                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointWarm")
                    ' The warm value goes through DiffToView, while the cold and medium
                    ' temperatures go through TempToView with True. The same grid column therefore
                    ' holds values converted in two different ways.
                    .FromString(row_num, 1, -1) = DiffToView(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.WarmTemperature)
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.WarmTemperature"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointCold")
                    .FromString(row_num, 1, -1) = TempToView(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.ColdTemperature, True)
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.ColdTemperature"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointAirChange")
                    ' AirWeightConvertor converts the air change for display with the "{0:0.00}"
                    ' format, so a converted 1.5 shows as 1.50. The row is listed in Decimal_rows.
                    .FromString(row_num, 1, -1) = AirWeightConvertor(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.AirChange, DataDirection.ConverToView, "{0:0.00}")
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.AirChange"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointCycleTime")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.CycleTime
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.CycleTime"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointOnTime")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.OnTime
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.OnTime"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointOffTime")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel.OffTime
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.OffTime"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightAirChangeByHumidity")
                    ' HumCo2Percent and NumOfCurvePoints are read through a cast to
                    ' Sys_ByWeightMinMaxLevel_StructVer2. The cast succeeds only when the value
                    ' held at run time is of that type, for version 1 tables as well as version 2.
                    .FromString(row_num, 1, -1) = DirectCast(CObj(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel), Sys_ByWeightMinMaxLevel.Sys_ByWeightMinMaxLevel_StructVer2).HumCo2Percent
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.HumCo2Percent"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightAirPerWeight")
                    .FromString(row_num, 1, -1) = DirectCast(CObj(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevel), Sys_ByWeightMinMaxLevel.Sys_ByWeightMinMaxLevel_StructVer2).NumOfCurvePoints
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.NumOfCurvePoints"
                    .FromString(row_num, 3, -1) = increase(row_num)
                ' Every version other than 1 and 2, including any value above 3, takes the Ver3
                ' layout.
                Case Else

                    ' VentilationLevelsByWeight Set Point 
                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointWarm")
                    .FromString(row_num, 1, -1) = DiffToView(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.WarmTemperature)
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.WarmTemperature"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointMed")
                    ' With a two-point curve, the medium temperature shows "---" instead of a
                    ' value. The row is still added, keyed and listed in Decimal_rows, so the row
                    ' count does not change with the curve setting.
                    If m_objProgramSetup.CurvePoint = CurvePoint.Two Then
                        .FromString(row_num, 1, -1) = "---"
                    Else
                        .FromString(row_num, 1, -1) = TempToView(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.MedTemperature, True)
                    End If
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.MedTemperature"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointCold")
                    .FromString(row_num, 1, -1) = TempToView(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.ColdTemperature, True)
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.ColdTemperature"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointAirChange")
                    .FromString(row_num, 1, -1) = AirWeightConvertor(Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.AirChange, DataDirection.ConverToView, "{0:0.00}")
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.AirChange"
                    Decimal_rows.Insert(increase(Decimal_row_index), row_num)
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointCycleTime")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.CycleTime
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.CycleTime"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointOnTime")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.OnTime
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.OnTime"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightSetPointOffTime")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.OffTime
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.OffTime"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightAirChangeByHumidity")
                    ' In the Ver3 layout, these two fields are read directly from
                    ' m_StructMinMaxLevelVer3, with no cast.
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.HumCo2Percent
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.HumCo2Percent"
                    .FromString(row_num, 3, -1) = increase(row_num)

                    dg_table.AddRow()
                    .FromString(row_num, 0, -1) = Language("MinMaxLevelByWeightAirPerWeight")
                    .FromString(row_num, 1, -1) = Me.m_objSys_VentilationLevelsByWeight.m_StructMinMaxLevelVer3.NumOfCurvePoints
                    .FromString(row_num, 2, -1) = "Sys_VentilationLevelsByWeight_Struct.NumOfCurvePoints"
                    .FromString(row_num, 3, -1) = increase(row_num)
            End Select
        End With
    End Sub

End Class
