' Fills the system-parameters data grid with the curtain, attic, zone inlet and light sections,
' one labelled row per setting, read from the version 7 vent and curtain levels table and from the
' light table. Every routine shares the same ByRef cursors: row_num is the current grid row, while
' header_row_index and Decimal_row_index are insertion positions into header_rows_list and
' Decimal_rows. Each block advances these cursors so the next routine carries on from where the
' last one stopped. UpdateCurtainSetInGridVer7 calls UpdateCurtainCalibrationSetInGrid and, for
' two controller types, UpdateZoneInletSetInGridNew, so the row order in the grid follows the
' order of these calls. A data row holds the translated label, the display value, the untranslated
' key and the row index in columns 0 to 3.
Imports DalnoMex
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits cPlatinumProTable
#Region "Parameters"


#End Region


#Region "Update grid"
    ''' <summary>
    ''' Writes the curtain section, then the calibration rows, then the attic section, and finally
    ''' the zone inlet section for some controller types. The cursors are passed ByRef so that rows
    ''' appended here and in the called routines stay contiguous and the caller sees the final row
    ''' count.
    ''' </summary>
    Protected Overridable Sub UpdateCurtainSetInGridVer7(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        With dg_table

            ' The header row is recorded in header_rows_list at the current header position before
            ' its text is written, so header rows are listed in the order they appear in the grid.
            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' Memory versions 0 through 21 keep the older curtain header text, and any later
            ' version uses the _New key.
            Select Case Me.m_intMemoryVersion
                Case 0 To 21
                    .item(row_num, 0) = Language("Sys_Param_Curtains_Header")
                Case Else
                    .item(row_num, 0) = Language("Sys_Param_Curtains_Header_New")
            End Select
            ' A header row has an empty value cell, and this write is also where row_num moves
            ' past the header.
            .item(increase(row_num), 1) = ""
            ' The listed controller types get three day/level pairs (second, third and fourth),
            ' while every other type gets only the second pair. Platinum_10_VERS_5_0_0 is not in
            ' this list, so it falls to the single-pair branch even though it later gets the zone
            ' inlet section.
            Select Case Me.m_enumPlatinumType
                'V	Platinum HSE ???
                Case ControllerType.Platinum_8_VERS_1_1_1,
                                ControllerType.Platinum_10_VERS_3_0,
                                ControllerType.Platinum_10_VERS_5_0_1,
                                ControllerType.Platinum_10_VERS_5_0_2,
                                ControllerType.Platinum_10_VERS_6_0_0,
                                ControllerType.Platinum_10_8_INCH_VERS_1_0_0,
                                ControllerType.Platinum_8_VERS_3_0, ControllerType.PlatinumHSE_VERS_1_0_0
                    ' add sec day
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_SecDay")
                    ' The day number is offset from the array slot: the second day reads
                    ' Inlet2Day(0), the third reads 1 and the fourth reads 2. Each level row reads
                    ' the same slot through the default indexer.
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(0)
                    .item(row_num, 2) = "SysParVer7_Curts_SecDay"
                    ' Column 3 stores the row index, and increase(row_num) is the only step that
                    ' moves on to the next row, so each block ends with it. Without it, the next
                    ' block would write over this row.
                    .item(row_num, 3) = increase(row_num)

                    'add sec level
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_SecLevel")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7(0)
                    .item(row_num, 2) = "SysParVer7_Curts_SecLevel"
                    .item(row_num, 3) = increase(row_num)

                    'add third day
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_ThirdDay")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(1)
                    .item(row_num, 2) = "SysParVer7_Curts_ThirdDay"
                    .item(row_num, 3) = increase(row_num)

                    ' add third level
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_ThirdLevel")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7(1)
                    .item(row_num, 2) = "SysParVer7_Curts_ThirdLevel"
                    .item(row_num, 3) = increase(row_num)

                    ' add forth day
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_ForthDay")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(2)
                    .item(row_num, 2) = "SysParVer7_Curts_ForthDay"
                    .item(row_num, 3) = increase(row_num)

                    ' add forth level
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_ForthLevel")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7(2)
                    .item(row_num, 2) = "SysParVer7_Curts_ForthLevel"
                    .item(row_num, 3) = increase(row_num)

                ' Same second day/level pair as above, slots 0, with no third or fourth rows.
                Case Else
                    ' add sec day
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_SecDay")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7.Inlet2Day(0)
                    .item(row_num, 2) = "SysParVer7_Curts_SecDay"
                    .item(row_num, 3) = increase(row_num)

                    'add sec level
                    dg_table.AddRow()
                    .item(row_num, 0) = Language("SysParVer7_Curts_SecLevel")
                    .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7(0)
                    .item(row_num, 2) = "SysParVer7_Curts_SecLevel"
                    .item(row_num, 3) = increase(row_num)
            End Select

            ' add Deg C diff 
            UpdateCurtainCalibrationSetInGrid(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)


            'add ATTIC header 
            dg_table.AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            ' The attic header is upper-cased, unlike the curtain header.
            .item(row_num, 0) = Language("Sys_Param_Attic_Header").ToString.ToUpper
            .item(increase(row_num), 1) = ""

            'add attic temp
            dg_table.AddRow()
            .item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.AtticMinTemp")
            ' Temperatures go through TempToView instead of being shown raw, and the row is added
            ' to Decimal_rows at the current decimal position.
            .item(row_num, 1) = Me.TempToView(Me.m_objSys_VentAndCurtainLevelsTableVer7.AtticMinTemp, False)
            .item(row_num, 2) = "Sys_CurtainsSetup_Struct.AtticMinTemp"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .item(row_num, 3) = increase(row_num)

            'add attic to level
            dg_table.AddRow()
            .item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Level")
            .item(row_num, 1) = Me.m_objSys_VentAndCurtainLevelsTableVer7.AtticToLevel
            .item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Level"
            .item(row_num, 3) = increase(row_num)

            'add attic from time
            dg_table.AddRow()
            .item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_From_Time")
            ' The attic start and end times are stored as numbers and shown through FromNumToTime.
            .item(row_num, 1) = FromNumToTime(Me.m_objSys_VentAndCurtainLevelsTableVer7.AtticFromTime)
            .item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_From_Time"
            .item(row_num, 3) = increase(row_num)

            'add attic to time
            dg_table.AddRow()
            .item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.Attic_To_Time")
            .item(row_num, 1) = FromNumToTime(Me.m_objSys_VentAndCurtainLevelsTableVer7.AtticToTime)
            .item(row_num, 2) = "Sys_CurtainsSetup_Struct.Attic_To_Time"
            .item(row_num, 3) = increase(row_num)

            'add attic temp limit
            dg_table.AddRow()
            .item(row_num, 0) = Language("Sys_CurtainsSetup_Struct.MaxTempForAttic")
            ' Uses the same temperature conversion and decimal-row registration as the attic
            ' minimum temperature.
            .item(row_num, 1) = Me.TempToView(Me.m_objSys_VentAndCurtainLevelsTableVer7.AtticMaxTemp, False)
            .item(row_num, 2) = "Sys_CurtainsSetup_Struct.MaxTempForAttic"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .item(row_num, 3) = increase(row_num)
        End With


        ' The zone inlet section is appended only for these two types, after all attic rows, so it
        ' follows them in the grid.
        If Me.m_enumPlatinumType = ControllerType.Platinum_10_VERS_5_0_0 Or Me.m_enumPlatinumType = ControllerType.PlatinumHSE_VERS_1_0_0 Then
            UpdateZoneInletSetInGridNew(dg_table, row_num, combo_row_index, header_row_index, Decimal_row_index)
        End If
    End Sub
    ''' <summary>
    ''' Writes the zone inlet header and its settings, starting at row_num. The operation-mode row
    ''' is a combo cell, and the hysteresis row is registered as a decimal row.
    ''' </summary>
    Protected Overridable Sub UpdateZoneInletSetInGridNew(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' The stored IsByPosition value is cast to ZoneInletOperationMode and then used as an
        ' index into m_strListZoneInletOperationMode to get the display text.
        Dim pos As ZoneInletOperationMode = CType(m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.IsByPosition, ZoneInletOperationMode)
        With dg_table

            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .item(row_num, 0) = Language("ZoneInlet").ToString.ToUpper
            .item(increase(row_num), 1) = ""
            .AddRow()
            .item(row_num, 0) = Language("m_structZoneInletSet.IsByPosition")
            .item(row_num, 1) = m_strListZoneInletOperationMode(pos)
            .item(row_num, 2) = "m_structZoneInletSet.IsByPosition"

            ' Column 3 is set without advancing, because the advance happens inside the
            ' define_grid_cell_combo call on the next line.
            .item(row_num, 3) = row_num
            ' Registers this row's cell as a combo in combo_rows under the
            ' "ZoneInletOperationMode" list, with 1 as the second argument, and moves row_num past
            ' the row.
            define_grid_cell_combo(increase(row_num), 1, "ZoneInletOperationMode", combo_rows, Nothing, Nothing)

            .AddRow()
            .item(row_num, 0) = Language("m_structZoneInletSet.Compensation")
            .item(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.Compensation
            .item(row_num, 2) = "m_structZoneInletSet.Compensation"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("m_structZoneInletSet.CompensationDelay")
            .item(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.CompensationDelay
            .item(row_num, 2) = "m_structZoneInletSet.CompensationDelay"
            .item(row_num, 3) = increase(row_num)


            .AddRow()
            .item(row_num, 0) = Language("m_structZoneInletSet.maxCompnsationOpening")
            .item(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.MaxCompnsationOpening
            .item(row_num, 2) = "m_structZoneInletSet.maxCompnsationOpening"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("m_structZoneInletSet.Hysteresis")
            ' The hysteresis is a difference value, so it goes through DiffToView rather than
            ' TempToView.
            .item(row_num, 1) = Me.DiffToView(m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.Hysteresis)
            .item(row_num, 2) = "m_structZoneInletSet.Hysteresis"
            Decimal_rows.Insert(increase(Decimal_row_index), row_num)
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            ' Unlike the rows above, the label key (SysPar_ZoneInlet_...) differs from the key
            ' stored in column 2 (m_structZoneInletSet...).
            .item(row_num, 0) = Language("SysPar_ZoneInlet_AbsMinPosition")
            .item(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.AbsMinPosition
            .item(row_num, 2) = "m_structZoneInletSet.AbsMinPosition"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("SysPar_ZoneInlet_MotorDelay")
            .item(row_num, 1) = m_objSys_VentAndCurtainLevelsTableVer7.m_structZoneInletSet.MotorDelay
            .item(row_num, 2) = "m_structZoneInletSet.MotorDelay"
            .item(row_num, 3) = increase(row_num)

        End With
    End Sub
#End Region

#Region "Update grid"


    ''' <summary>
    ''' Writes the lights header and the light settings from m_objSys_Light.m_structSysLight,
    ''' starting at row_num. Two of these rows are combo cells: the signal choice and the sensor
    ''' yes/no.
    ''' </summary>
    Protected Overridable Sub UpdateLightSetInGrid(ByRef dg_table As datagridTable, ByRef row_num As Integer, ByRef combo_row_index As Integer, ByRef header_row_index As Integer, ByRef Decimal_row_index As Integer)
        ' Holds the raw signal and sensor values before they are turned into display text.
        Dim value As Object
        With dg_table

            .AddRow()
            header_rows_list.Insert(increase(header_row_index), row_num)
            .item(row_num, 0) = Language("Sys_Param_Lights_Header").ToString.ToUpper
            .item(increase(row_num), 1) = ""

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.Sunrise")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.Sunrise
            .item(row_num, 2) = "Sys_Light_Struct.Sunrise"
            .item(row_num, 3) = increase(row_num)


            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.Sunset")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.Sunset
            .item(row_num, 2) = "Sys_Light_Struct.Sunset"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.SpikeDay")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.SpikeDay
            .item(row_num, 2) = "Sys_Light_Struct.SpikeDay"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.SpikeCycle")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.SpikeCycle
            .item(row_num, 2) = "Sys_Light_Struct.SpikeCycle"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.SpikeTime")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.SpikeTime
            .item(row_num, 2) = "Sys_Light_Struct.SpikeTime"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.SpikeAdd")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.SpikeAdd
            .item(row_num, 2) = "Sys_Light_Struct.SpikeAdd"
            .item(row_num, 3) = increase(row_num)


            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.Signal")
            value = Me.m_objSys_Light.m_structSysLight.Signal
            ' The stored signal is converted with CInt and used directly as an index into
            ' m_strListLight.
            .item(row_num, 1) = Me.m_strListLight.Item(CInt(value))
            .item(row_num, 2) = "Sys_Light_Struct.Signal"
            .item(row_num, 3) = row_num
            ' The second argument is the last index of m_strListLight, whereas the yes/no combo
            ' below passes 1.
            define_grid_cell_combo(increase(row_num), Me.m_strListLight.Count - 1, "Sys_Light_Struct.Signal", combo_rows, Nothing, Nothing)


            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.SignalBefore")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.SignalBefore
            .item(row_num, 2) = "Sys_Light_Struct.SignalBefore"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.SignalDuring")
            .item(row_num, 1) = Me.m_objSys_Light.m_structSysLight.SignalDuring
            .item(row_num, 2) = "Sys_Light_Struct.SignalDuring"
            .item(row_num, 3) = increase(row_num)

            .AddRow()
            .item(row_num, 0) = Language("Sys_Light_Struct.Sensor")
            value = Me.m_objSys_Light.m_structSysLight.Sensor
            ' The display key is built by appending the stored value, so a sensor value of 0 looks
            ' up "PP_Yes_No0" and 1 looks up "PP_Yes_No1".
            .item(row_num, 1) = Language("PP_Yes_No" & value)
            .item(row_num, 2) = "Sys_Light_Struct.Sensor"
            .item(row_num, 3) = row_num
            ' This is the last light row, and the increase inside this call leaves row_num on the
            ' first row after the section.
            define_grid_cell_combo(increase(row_num), 1, "PP_Yes_No", combo_rows, Nothing, Nothing)
        End With
    End Sub

#End Region

End Class
