' Builds the standard-model cool pad, curtain and attic sections of the system parameters grid.
' Each method adds rows to the shared datagridTable and moves the ByRef counters row_num,
' header_row_index and Decimal_row_index forward, so several calls can run one after another and
' each one carries on where the last stopped. A value row holds the localized label in column 0,
' the shown value in column 1, the language key in column 2 and the row index in column 3. Header
' rows are recorded in header_rows_list, rows with decimal values in Decimal_rows, and dropdown
' cells are set up through define_grid_cell_combo with combo_rows. Which table the attic values
' come from depends on m_intMemoryVersion or on the method called.
Imports DalnoMex
Imports DalnoMex.Utilities
Partial Public Class SystemParameters
    Inherits cPlatinumProTable



    ''' <summary>
    ''' Adds the cool pad section, which is one header row and three value rows, starting at the
    ''' current row_num. Every block ends with exactly one Utilities.increase(row_num) call, and
    ''' row_num moves only through that call.
    ''' </summary>
    Protected Sub UpdateCoolPadSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        Dim obj As Object
        With dg_table
            dg_table.AddRow()
            ' The header's position goes into header_rows_list at header_row_index, and that index
            ' is passed to increase so the next header is stored after it.
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Cool_Pad_Header").ToString.ToUpper
            ' A header row leaves its value cell empty and has no key in column 2 or index in
            ' column 3.
            .Item(Utilities.increase(row_num), 1) = ""

            'Cool_Hum_Hyst
            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Hum_Hyst")
            ' The "{0:0}" format shows the hysteresis with no decimals, so 2.6 is shown as "3".
            .Item(row_num, 1) = String.Format("{0:0}", m_objSys_CoolPad.CoolHumHyst)
            .Item(row_num, 2) = "Sys_CoolPad_Struct.Cool_Hum_Hyst"
            .Item(row_num, 3) = Utilities.increase(row_num)

            'Cool_Flush_Time
            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Time")
            ' The value is held in an Object before it goes to FromNumToTime, which turns the
            ' stored number into the time text shown in the cell.
            obj = m_objSys_CoolPad.CoolFlushTime
            .Item(row_num, 1) = Utilities.FromNumToTime(obj)
            .Item(row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Time"
            .Item(row_num, 3) = Utilities.increase(row_num)

            'Cool_Flush_Duration
            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CoolPad_Struct.Cool_Flush_Duration")
            .Item(row_num, 1) = m_objSys_CoolPad.CoolFlushDuration
            .Item(row_num, 2) = "Sys_CoolPad_Struct.Cool_Flush_Duration"
            .Item(row_num, 3) = Utilities.increase(row_num)

        End With

    End Sub

    ''' <summary>
    ''' Adds the curtain and attic rows, reading calibration values from
    ''' m_objSys_VentAndCurtainLevels and attic values from the table UpdateStruct saves them to:
    ''' m_objSys_VentAndCurtainLevels up to memory version 15, m_objSys_VentAndCurtainLevelsNew
    ''' from 16.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainAtticSetInGridForSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' CObj makes both branches of If Object, so they share a type, and the attic fields below
        ' are then read through late binding. For example, memory version 15 reads the older
        ' levels table and version 16 reads the New one.
        Dim objAttic As Object = If(m_intMemoryVersion <= 15, CObj(m_objSys_VentAndCurtainLevels), m_objSys_VentAndCurtainLevelsNew)

        With dg_table
            ' The curtain calibration rows appear only for memory versions 0 through 10. Later
            ' versions go straight to the attic header.
            If m_intMemoryVersion >= 0 AndAlso m_intMemoryVersion <= 10 Then
                dg_table.AddRow()
                header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
                .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                .Item(Utilities.increase(row_num), 1) = ""
                dg_table.AddRow()
                .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Inlet2_Calib")
                .Item(row_num, 1) = m_objSys_VentAndCurtainLevels.Inlet2Calib
                .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Inlet2_Calib"
                .Item(row_num, 3) = Utilities.increase(row_num)

                dg_table.AddRow()
                .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Power_Up_Calib")
                ' The stored flag is added to the end of the key, so a PowerUpCalib of 1 looks up
                ' "PP_Yes_No1". The combo below uses the same PP_Yes_No list.
                .Item(row_num, 1) = Language("PP_Yes_No" & m_objSys_VentAndCurtainLevels.PowerUpCalib)
                .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Power_Up_Calib"
                ' On combo rows, column 3 gets row_num as it is, because the advancing call is
                ' made inside define_grid_cell_combo's row argument instead.
                .Item(row_num, 3) = row_num
                define_grid_cell_combo(Utilities.increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
            End If

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .Item(Utilities.increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp_STD")
            .Item(row_num, 1) = TempToView(objAttic.AtticMinTemp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"
            ' This runs before row_num is advanced, so Decimal_rows records the index of this
            ' temperature row and not the next one.
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)


            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMaxTemp_STD")
            .Item(row_num, 1) = TempToView(objAttic.AtticMaxTemp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time_STD")
            .Item(row_num, 1) = Utilities.FromNumToTime(objAttic.AtticFromTime)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time_STD"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time_STD")
            .Item(row_num, 1) = Utilities.FromNumToTime(objAttic.AtticToTime)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time_STD"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' When the stored ID is not among the listed fans, the none entry is shown.
            .Item(row_num, 1) = If(m_listFans.ContainsKey(objAttic.AtticStopFanNew), m_listFans(objAttic.AtticStopFanNew), m_listFans(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Item(row_num, 3) = row_num
            ' The combo's numeric argument is m_listFans.Count - 1, so it follows the size of the
            ' fan list loaded for the display.
            define_grid_cell_combo(Utilities.increase(row_num), m_listFans.Count - 1, "Attic_Stop_Fan_New", combo_rows, Nothing, Nothing)

        End With

    End Sub

    ''' <summary>
    ''' Adds the newer curtain section, made of step and position rows, and then the attic section.
    ''' The attic values are read only from m_objSys_VentAndCurtainLevelsTableVer5 and never depend
    ''' on the memory version.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridNewSTD(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)

        With dg_table

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Curtains_Header")
            .Item(Utilities.increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structCurtain.MinPosition")
            ' The curtain position and step values are put in the grid as they are stored, with no
            ' formatting or conversion.
            .Item(row_num, 1) = m_objSysSTD_Curtain.MinPosition
            .Item(row_num, 2) = "m_structCurtain.MinPosition"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structCurtain.StepsDelay")
            .Item(row_num, 1) = m_objSysSTD_Curtain.StepsDelay
            .Item(row_num, 2) = "m_structCurtain.StepsDelay"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("m_structCurtain.StepSizePercent")
            .Item(row_num, 1) = m_objSysSTD_Curtain.StepSizePercent
            .Item(row_num, 2) = "m_structCurtain.StepSizePercent"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            header_rows_list.Insert(Utilities.increase(header_row_index), row_num)
            .Item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .Item(Utilities.increase(row_num), 1) = ""

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' As in the older layout, each attic temperature goes through TempToView and is
            ' recorded as a decimal row before row_num is advanced.
            .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsTableVer5.AtticMinTemp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)


            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            .Item(row_num, 1) = TempToView(m_objSys_VentAndCurtainLevelsTableVer5.AtticMaxTemp, False)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(Utilities.increase(Decimal_row_index), row_num)
            .Item(row_num, 3) = Utilities.increase(row_num)


            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsTableVer5.AtticFromTime)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .Item(row_num, 1) = Utilities.FromNumToTime(m_objSys_VentAndCurtainLevelsTableVer5.AtticToTime)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .Item(row_num, 3) = Utilities.increase(row_num)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD")
            ' This row looks up its fan in m_listTunnelFan instead of m_listFans. If the stored ID
            ' is not in that list, the NONE_DEVICE_ID entry is shown.
            .Item(row_num, 1) = If(m_listTunnelFan.ContainsKey(m_objSys_VentAndCurtainLevelsTableVer5.AtticStopFanNew), m_listTunnelFan(m_objSys_VentAndCurtainLevelsTableVer5.AtticStopFanNew), m_listTunnelFan(m_objDevicesGroupsManager.NONE_DEVICE_ID))
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"
            .Item(row_num, 3) = row_num
            ' The combo size is the relay exhaust fan count plus the relay tunnel fan count plus
            ' one. For example, 4 exhaust and 6 tunnel fans give 11.
            define_grid_cell_combo(Utilities.increase(row_num), CShort(m_objDevicesGroupsManager.MaxDevicesInGroup("ExhaustFan", TypeOfIO.Relay) + m_objDevicesGroupsManager.MaxDevicesInGroup("TunnelFan", TypeOfIO.Relay)) + 1, "PressureTunnel", combo_rows, Nothing, Nothing)

            dg_table.AddRow()
            .Item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Temp_Choice")
            ' TempChoice is used as the index into m_strListTempChoice, so the stored value
            ' selects the text shown in the cell.
            .Item(row_num, 1) = m_strListTempChoice(m_objSys_VentAndCurtainLevelsTableVer5.TempChoice)
            .Item(row_num, 2) = "Sys_CurtainsSetup_Struct.Temp_Choice"
            .Item(row_num, 3) = row_num
            define_grid_cell_combo(Utilities.increase(row_num), 1, "TempChoice", combo_rows, Nothing, Nothing)

        End With

        ' Only the two EL tunnel types get zone inlet rows. They are added after the attic rows
        ' and use the same ByRef counters, so their numbering follows on from this section.
        If m_enumPlatinumType = ThresholdType.ELTunnelType Or m_enumPlatinumType = ThresholdType.ELTunnelSBType Then

            UpdateZoneInletSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        End If

    End Sub

End Class
