' Builds the curtain and attic sections of the system-parameter grid by appending rows to a
' datagridTable, with the layout and the source objects chosen by m_intMemoryVersion and the
' Platinum type. Each data row carries a translated label in column 0, the displayed value in
' column 1, the language key in column 2 and the row number in column 3. The row counter and the
' insert positions for header_rows_list and Decimal_rows are passed by reference and handed on to
' UpdateCurtainCalibrationSetInGrid and UpdateZoneInletSetInGrid, so the rows those helpers add
' continue the same numbering. Selectable cells are registered through
' Utilities.define_grid_cell_combo against combo_rows.
Imports DalnoMex

Partial Public Class SystemParameters
Inherits cPlatinumProTable



    ''' <summary>
    ''' Appends rows starting at row_num and leaves row_num, header_row_index and Decimal_row_index
    ''' advanced past what it added, so a caller can add the next section straight after.
    ''' combo_row_index is not changed here and is only passed on to the helpers.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        ' Case 0 To 10 and Case 11 To 16 read m_objSys_VentAndCurtainLevels. Case Else covers 17
        ' and up as well as any negative value, and reads m_objSysSTD_Curtain and
        ' m_objSys_VentAndCurtainLevelsNew.
        Select Case m_intMemoryVersion
            Case 0 To 10
                With dg_table
                    dg_table.AddRow()
                    ' The current row_num is stored at position header_row_index of
                    ' header_rows_list, and that index moves on, so each later header is inserted
                    ' after this one.
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                    ' A section header fills only columns 0 and 1, with column 1 blank. The
                    ' increase call on this row moves row_num on so that the next AddRow block
                    ' writes a fresh row.
                    .Item(Utilities.increase(row_num), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.TunnelCurtain_Step")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.CurtainStep
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.TunnelCurtain_Step"
                    ' Column 3 keeps the row's own number, taken in the same call that advances
                    ' row_num for the next block.
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    ' The stop-fan row is left out for all three HF types, so in this layout the
                    ' rows below it shift up by one for those models.
                    If (m_enumPlatinumType <> ePlatinumType.Platinum_Pro_HF _
                        And m_enumPlatinumType <> ePlatinumType.Platinum_Pro_Solar_Fan_Energy_HF _
                        And m_enumPlatinumType <> ePlatinumType.Platinum_Pro_Solar_Vent_Energy_HF) Then
                        dg_table.AddRow()
                        .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                        .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.TRCurtStopFan
                        .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
                        .Item((row_num), 3) = Utilities.increase(row_num)
                    End If

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.Inlet2Day
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.Inlet2Level
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.Inlet2Calib
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
                    ' The displayed text is looked up under the key with the stored value
                    ' appended, for example a value of 1 gives the key "PP_Yes_No1".
                    .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.PowerUpCalib)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
                    ' For a combo row, column 3 is set before row_num moves, and the advance
                    ' happens in the define_grid_cell_combo call that registers the "PP_Yes_No"
                    ' choice list in combo_rows.
                    .Item((row_num), 3) = row_num
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows)

                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    ' Only the attic header is upper-cased; the curtains header keeps the case of
                    ' its translation.
                    .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
                    .Item(Utilities.increase(row_num), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
                    ' Temperatures are converted by TempToView before display, and their row
                    ' numbers go into Decimal_rows at Decimal_row_index so those rows can be
                    ' handled as decimal values.
                    .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevels.AtticMinTemp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.AtticToLevel
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
                    ' Attic times are stored as numbers and shown through Utilities.FromNumToTime.
                    .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticFromTime)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
                    .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticToTime)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
                    .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevels.MaxTempForAttic, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .Item((row_num), 3) = Utilities.increase(row_num)

                End With

            ' From version 11 to 16 the stop-fan row is shown for every Platinum type, and the
            ' curtain step and power-up calibration rows of the older layout are replaced by the
            ' rows UpdateCurtainCalibrationSetInGrid adds.
            Case 11 To 16
                With dg_table
                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                    .Item(Utilities.increase(row_num), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.TRCurtStopFan
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Day")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.Inlet2Day
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Day"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Level")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.Inlet2Level
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Level"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    ' The ByRef counters are passed through, so the calibration rows land directly
                    ' after the Inlet2 rows and the attic header follows them.
                    UpdateCurtainCalibrationSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)

                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
                    .Item(Utilities.increase(row_num), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
                    .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevels.AtticMinTemp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
                    .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.AtticToLevel
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
                    .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticFromTime)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
                    .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevels.AtticToTime)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
                    ' This row keeps the MaxTempForAttic key but reads AtticMaxTemp, not the
                    ' MaxTempForAttic field used in the 0 To 10 layout.
                    .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevels.AtticMaxTemp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .Item((row_num), 3) = Utilities.increase(row_num)
                End With

            ' From version 17 on, the curtain rows come from m_objSysSTD_Curtain. The attic
            ' section comes from m_objSys_VentAndCurtainLevelsNew, in the order min temp, max
            ' temp, from time, to time, stop fan, and it has no Attic_To_Level row.
            Case Else
                With dg_table
                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                    .Item(Utilities.increase(row_num), 1) = ""

                    dg_table.AddRow()
                    ' In this layout the labels and column-2 keys use the "m_structCurtain."
                    ' prefix, not the "Sys_CurtainsSetup_Struct." prefix used elsewhere.
                    .Item(row_num, 0) = Language("m_structCurtain.MinPosition")
                    .Item(row_num, 1) = m_objSysSTD_Curtain.MinPosition
                    .Item(row_num, 2) = "m_structCurtain.MinPosition"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("m_structCurtain.StepsDelay")
                    .Item(row_num, 1) = m_objSysSTD_Curtain.StepsDelay
                    .Item(row_num, 2) = "m_structCurtain.StepsDelay"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("m_structCurtain.StepSizePercent")
                    .Item(row_num, 1) = m_objSysSTD_Curtain.StepSizePercent
                    .Item(row_num, 2) = "m_structCurtain.StepSizePercent"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                    .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
                    .Item(Utilities.increase(row_num), 1) = ""

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
                    .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsNew.AtticMinTemp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
                    .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsNew.AtticMaxTemp, False)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
                    Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
                    .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsNew.AtticFromTime)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
                    .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsNew.AtticToTime)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
                    .Item((row_num), 3) = Utilities.increase(row_num)

                    dg_table.AddRow()
                    .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
                    ' The stored AtticStopFanNew value is used as an index into m_listTunnelFan,
                    ' so the cell shows that list entry rather than the raw number.
                    .Item(row_num, 1) = m_listTunnelFan(m_objSys_VentAndCurtainLevelsNew.AtticStopFanNew)
                    .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
                    .Item((row_num), 3) = row_num
                    ' The number passed with the "PressureTunnel" list is the largest exhaust-fan
                    ' relay group plus the largest tunnel-fan relay group plus one. For example, 4
                    ' exhaust and 6 tunnel relays give 4 + 6 + 1 = 11.
                    Utilities.define_grid_cell_combo(Utilities.increase(row_num), CShort(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.Relay) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Relay)) + 1, "PressureTunnel", combo_rows)


                End With
        End Select


        ' This check runs after every layout, so for these two HF types the zone inlet rows always
        ' come last, whatever the memory version. Platinum_Pro_Solar_Vent_Energy_HF is not
        ' included here, even though it is excluded alongside them at the stop-fan check above.
        If (m_enumPlatinumType = ePlatinumType.Platinum_Pro_HF _
        Or m_enumPlatinumType = ePlatinumType.Platinum_Pro_Solar_Fan_Energy_HF) Then
            UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        End If
    End Sub


End Class
