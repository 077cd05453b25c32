' Copies the system parameters a user edited in a grid back into this class's system-parameter
' objects: temperature curve, heaters, humidity, CO2, ammonia, pressure, ventilation, curtains,
' cool pad, foggers, feed, emergency, natural ventilation and alarm. Plain rows are read from the
' table grid by row name. Choice-type rows come from column 1 of the display grid, at the row that
' the table grid finds for that name. Which rows are read, and which object gets them, depends on
' the memory version, the program's heat mode, the cool pad and fogger table versions and the
' controller type, so these must be set before the call.
Imports Controller
Imports CDevice
Partial Public Class SystemParameters : Inherits cPlatinumProTable
#Region "Function"

    ''' <summary>
    ''' Each value is converted by its kind before it is stored: differences by DiffToTransmit,
    ''' absolute temperatures by TempToTransmit, wind speeds by WindSpeedTransmit and clock times by
    ''' FromTimeToNum. Counts, delays and percentages are stored by implicit conversion only. Rows
    ''' outside the active branch are never read, so their fields keep whatever they held before. A
    ''' value that cannot be converted, or an index outside a combo list, throws and ends the whole
    ''' update.
    ''' </summary>
    Protected Overridable Sub UpdateStructPigs(ByRef dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim intCurrRow As Integer = 0
        Try
            With dg_table

            With m_objSys_Temp_Curve.m_structSysTempCurve
                ' The hysteresis and offset fields here are differences, so each grid value goes
                ' through DiffToTransmit before it is stored, the same as every other difference
                ' field in this method.
                .Offset = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
                .Reminder = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
                .Target_Hyst = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst"))
                .Heater_Hyst = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst"))

                ' The compensation percentage is stored as read, with no DiffToTransmit, unlike
                ' the fields around it.
                .Temp_Comp_Percent = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent")
                .Fast_Cool_respond = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond"))
                ' Min_Heater is a choice-type row, so it is taken from column 1 of the display
                ' grid at the row the table grid finds for that name, not from the table value.
                ' The same pattern is used below for every mode, enable and selection row.
                m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater"), 1)
            End With

            ' The cycle heater block exists only from memory version 11 up. On older versions its
            ' fields are not touched.
            If m_intMemoryVersion >= 11 Then
                With m_objSysCycleHeater
                    .Low_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.Low_Diff"))
                    .High_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.High_Diff"))
                    .Min_On_Time = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysCycleHeater.Min_On_Time")
                End With
            End If

            ' Radiant heater settings are read on every memory version. The two diffs are
            ' converted and the ignition time is stored as read.
            With m_objSys_RadiantHeaters.m_structRadiantHeaters
                .Rad_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff"))
                .High_Rad_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff"))
                .Ignition_Rad_Time = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

            End With
            If m_intMemoryVersion >= 11 Then
                ' From version 11 the heater mode is not read from this grid but comes from
                ' m_objProgramSetup.HeatMode, so the program setup must be loaded first.
                ' Fixed-output-temperature mode fills the low and high output temperature diffs.
                ' Any other mode fills the above-heat and below-heat diffs and the response time
                ' instead.
                If m_objProgramSetup.HeatMode = DalnoMex.VarHeatMode.FixOutputTemp Then
                    With m_objSys_VariabletHeaters
                        .LowOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"))
                        .HighOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"))
                    End With
                    With m_objSysFloorHeater
                        .LowOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.LowOutputTemperatureDiff"))
                        .HighOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.HighOutputTemperatureDiff"))
                    End With
                Else
                    ' In the non-fixed-output modes the output temperature diff fields of both
                    ' heater objects are left unchanged, and in fixed-output mode the response
                    ' times are left unchanged.
                    With m_objSys_VariabletHeaters
                        .DiffAboveHeat = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Diff_Above_Heat"))
                        .DiffBelowHeat = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Diff_Below_Heat"))
                        .ResponseTime = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.ResponseTime")
                    End With
                    With m_objSysFloorHeater
                        .DiffAboveHeat = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.Diff_Above_Heat"))
                        .DiffBelowHeat = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.Diff_Below_Heat"))
                        .ResponseTime = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.ResponseTime")
                    End With

                End If
            Else 'the version is older then 11
                ' Before version 11, each heater object keeps its own mode, read from the display
                ' grid. It gets the output temperature diffs and a response time, but never the
                ' above-heat or below-heat diffs.
                With m_objSys_VariabletHeaters
                    .LowOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff"))
                    .HighOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff"))
                    m_objSys_VariabletHeaters.VarHeatMode = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_VariableHeaters_Struct.VarHeatMode"), 1)
                    .ResponseTime = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.ResponseTime")
                End With
                With m_objSysFloorHeater
                    .LowOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.LowOutputTemperatureDiff"))
                    .HighOutputTemperatureDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.HighOutputTemperatureDiff"))
                    m_objSysFloorHeater.Mode = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "m_objSysFloorHeater.Mode"), 1)
                    .ResponseTime = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "m_objSysFloorHeater.ResponseTime")
                End With
            End If

            ' CByte requires a whole value from 0 to 255. A humidity hysteresis of 300, for
            ' example, raises an OverflowException that ends the update in the Catch block.
            m_objSys_Humidity.HumidityHyst = CByte(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst"))
            m_objSys_Humidity.HumidityBelowheat = CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat"), 1))
            ' The treatment label is the text shown in the grid, so it is matched against the
            ' current Language strings, not against fixed text.
            m_objSys_Humidity.strSelectedDevice = CStr(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_Treatment"))
            ' The exact matches are "none" and "level". Any other label is tested for whether it
            ' contains the exhaust-fan text or the tunnel-fan text, so labels that carry a fan
            ' number after that text still match.
            Select Case m_objSys_Humidity.strSelectedDevice
                Case Language("PP_TreatmentBy0")
                    m_objSys_Humidity.HumidityTreatment = TreatmentBy.None
                Case Language("PP_Level")
                    m_objSys_Humidity.HumidityTreatment = TreatmentBy.Level
                Case Else
                    ' InStr returns the 1-based position of the text, or 0 if it is absent, and a
                    ' non-zero value counts as True. Exhaust is tested before tunnel, so a label
                    ' containing both texts becomes Exh. If neither text is found,
                    ' HumidityTreatment keeps its previous value even though strSelectedDevice now
                    ' holds the new label.
                    If InStr(m_objSys_Humidity.strSelectedDevice, Language("Relay_layout_ExhFan")) Then
                        m_objSys_Humidity.HumidityTreatment = TreatmentBy.Exh
                    ElseIf InStr(m_objSys_Humidity.strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
                        m_objSys_Humidity.HumidityTreatment = TreatmentBy.Tunnel
                    End If
            End Select
            ' The display value of the treatment row is used as an index into intComboList. If the
            ' display shows 2, Fan gets intComboList(2). The index must fit in a Byte and lie
            ' inside the list, or the update throws.
            m_objSys_Humidity.Fan = m_objSys_Humidity.intComboList(CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_Treatment"), 1)))

            ' CO2 follows the same pattern as humidity: a below-heat flag from the display grid,
            ' then the treatment chosen by label, then the fan chosen by combo index.
            m_objSys_CO2.CO2Belowheat = CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"), 1))
            m_objSys_CO2.strSelectedDevice = CStr(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CO2_Treatment"))
            Select Case m_objSys_CO2.strSelectedDevice
                Case Language("PP_TreatmentBy0")
                    m_objSys_CO2.CO2Treatment = TreatmentBy.None
                Case Language("PP_Level")
                    m_objSys_CO2.CO2Treatment = TreatmentBy.Level
                Case Else
                    ' The same InStr rule applies as for humidity. Exhaust wins over tunnel, and a
                    ' label matching neither leaves CO2Treatment unchanged.
                    If InStr(m_objSys_CO2.strSelectedDevice, Language("Relay_layout_ExhFan")) Then
                        m_objSys_CO2.CO2Treatment = TreatmentBy.Exh
                    ElseIf InStr(m_objSys_CO2.strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
                        m_objSys_CO2.CO2Treatment = TreatmentBy.Tunnel
                    End If
            End Select

            ' If the CO2 treatment display value is out of range for intComboList, the update
            ' throws.
            m_objSys_CO2.Fan = m_objSys_CO2.intComboList(CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2_Treatment"), 1)))

            ' Ammonia treatment rows exist only from memory version 18 up. Unlike humidity and
            ' CO2, the below-heat value and the label are stored by implicit conversion, without
            ' CByte or CStr.
            If m_intMemoryVersion >= 18 Then
                m_objSys_Ammonia_Pre.AmmoniaBelowheat = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_AmmoniaLevel_Struct.AmmoniaTreatmentBelowHeat"), 1)
                m_objSys_Ammonia_Pre.strSelectedDevice = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Ammonia_Treatment")
                Select Case m_objSys_Ammonia_Pre.strSelectedDevice
                    Case Language("PP_TreatmentBy0")
                        m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.None
                    Case Language("PP_Level")
                        m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Level
                    Case Else
                        ' The matching order is the same as above: exhaust-fan text first, then
                        ' tunnel-fan text, otherwise no change to AmmoniaTreatment.
                        If InStr(m_objSys_Ammonia_Pre.strSelectedDevice, Language("Relay_layout_ExhFan")) Then
                            m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Exh
                        ElseIf InStr(m_objSys_Ammonia_Pre.strSelectedDevice, Language("Relay_layout_TunnelFan")) Then
                            m_objSys_Ammonia_Pre.AmmoniaTreatment = TreatmentBy.Tunnel
                        End If
                End Select
                ' The ammonia fan is chosen from IntComboList by the display index, in the same
                ' way as for humidity and CO2.
                m_objSys_Ammonia_Pre.Fan = m_objSys_Ammonia_Pre.IntComboList(CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_Ammonia_Treatment"), 1)))

            End If

            ' Of the pressure fields, only the two temperature limits are differences passed
            ' through DiffToTransmit. Tunnel_press, TransitionTunnel and SideVent are choice rows
            ' read from the display grid. The delays, levels and times are stored as read.
            With m_objSys_StaticPressure.m_structSysPressure
                .Wind_Gust = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust")
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1)
                m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1)
                m_objSys_StaticPressure.m_structSysPressure.SideVent = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1)
                .Pressure_Low_Temp = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp"))
                .Pressure_Hi_Temp = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp"))
                .PressEmergencyDelay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay")
                .EmergecyOpen = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen")
                .Min_Level_Low_Press = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press")
                .Tunnel_Low_Press = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press")
                .Press_Produce_Time = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time")
                .AtticAdvanceOpen = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen")
            End With

            ' Level counts and delays are stored as read. Only the two tunnel-exit thresholds are
            ' passed through DiffToTransmit.
            With m_objSys_VentilationLevels
                .Maxlevels = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels")
                .FirstTunnelLevel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level")
                .MaxFanToTunnel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                .DiffToExitTunnel = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
                .TOutToExitTunnel = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"))

                .HighLevelDelay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay")
                .LowLevelDelay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay")
                .CycleTimeSec = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec")
                .TunnelExitDelay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            End With

            ' The memory version chooses which curtain object receives the curtain rows: 1 to 15,
            ' 16 to 17, 18 to 23, or any other value, including 24 and up and also 0 or below.
            ' Only the chosen object is written.
            Select Case m_intMemoryVersion
                Case 1 To 15
                    With m_objSys_VentAndCurtainLevels
                        ' Only versions 1 to 15 read TR_Curt_Stop_Fan. In this branch Inlet2Level
                        ' is stored without the CShort conversion that the later branches use.
                        .TRCurtStopFan = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                        .Inlet2Day = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day")
                        .Inlet2Level = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level")

                        ' The attic limits are absolute temperatures, so they go through
                        ' TempToTransmit rather than DiffToTransmit.
                        .AtticMinTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                        .AtticToLevel = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                        ' The attic from and to times are grid time values, which FromTimeToNum
                        ' turns into numbers before they are stored.
                        .AtticFromTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                        .AtticToTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
                        .AtticMaxTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                    End With
                ' Versions 16 to 17 read the same rows as 1 to 15, except TR_Curt_Stop_Fan, but
                ' into a different object.
                Case 16 To 17
                    With m_objSys_VentAndCurtainLevelsNew
                        .Inlet2Day = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day")
                        .Inlet2Level = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))

                        .AtticMinTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                        .AtticToLevel = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                        .AtticFromTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                        .AtticToTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
                        .AtticMaxTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                    End With

                ' Versions 18 to 23 read the attic rows and both Inlet2 rows into the TableVer5
                ' object.
                Case 18 To 23
                    With m_objSys_VentAndCurtainLevelsTableVer5
                        .AtticMinTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                        .AtticToLevel = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                        .AtticFromTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                        .AtticToTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
                        .AtticMaxTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                        .Inlet2Day = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day")
                        .Inlet2Level = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))

                    End With
                ' This branch fills only the five attic fields of the TableVer7 object. The Inlet2
                ' rows are not read here.
                Case Else
                    With m_objSys_VentAndCurtainLevelsTableVer7
                        .AtticMinTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                        .AtticToLevel = CShort(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                        .AtticFromTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                        .AtticToTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
                        .AtticMaxTemp = TempToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))

                    End With


            End Select
            ' From version 11, the curtain calibration rows are read by
            ' UpdateCurtainCalibrationStruct, which is given both grids.
            If m_intMemoryVersion >= 11 Then UpdateCurtainCalibrationStruct(dg_table, dg_display)

            ' The branch depends on the cool pad object's own Table_Version, not on anything in
            ' the grid, so that version must already be set. Version 1 has a single minimum level,
            ' and every other version has four per-pad minimum levels.
            With m_objSys_CoolPad
                Select Case .Table_Version
                    Case 1
                        ' Temperature hysteresis and pad diff are differences and go through
                        ' DiffToTransmit. The humidity hysteresis is stored as read.
                        .CoolTempHyst = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                        .CoolHumHyst = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                        .CoolFlushTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                        .CoolFlushDuration = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                        .CoolMinLevel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level")
                        .CoolPadDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))

                    Case Else
                        .CoolTempHyst = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                        .CoolHumHyst = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                        .CoolPadDiff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))
                        .CoolMinLevelPad1 = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad1")
                        .CoolMinLevelPad2 = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad2")
                        .CoolMinLevelPad3 = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad3")
                        .CoolMinLevelPad4 = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.CoolPad4")
                        ' The flush time is a clock time converted by FromTimeToNum, while the
                        ' flush duration is stored as read.
                        .CoolFlushTime = DalnoMex.Utilities.FromTimeToNum(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                        .CoolFlushDuration = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                End Select
            End With

            ' The branch again depends on the fogger object's Table_Version. Only versions 1 and 2
            ' are handled, and any other version leaves every fogger field unchanged.
            Select Case m_objSys_Foggers.Table_Version
                Case 1
                    ' In version 1 the hysteresis and min/max levels go into m_structFoggers,
                    ' while rotation and Fogg_Diff go into m_structFoggers_New.
                    With m_objSys_Foggers.m_structFoggers
                        .Foog_Temp_Hyst = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                        .Foog_Hum_Hyst = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                        .FoggMinLevel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")
                        .FoggMaxLevel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")
                    End With
                    With m_objSys_Foggers.m_structFoggers_New
                        .EnableRotation = CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_Foggers_Struct.EnableRotation"), 1))
                        .Fogg_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Fogg_Diff"))
                    End With
                Case 2
                    ' In version 2 all six fogger fields go into m_structFoggers_New.
                    With m_objSys_Foggers.m_structFoggers_New
                        .Foog_Temp_Hyst = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                        .Foog_Hum_Hyst = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                        .FoggMinLevel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")
                        .FoggMaxLevel = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")
                        .EnableRotation = CByte(dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_Foggers_Struct.EnableRotation"), 1))
                        .Fogg_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Fogg_Diff"))
                    End With
            End Select

            ' The feed cycle is a choice row, so it is read from the display grid.
            m_objSys_WaterAndFeed.FeedCycle = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1)

            ' Pro One and Pro Lite controllers skip the emergency settings, leaving them
            ' unchanged. All other types read them.
            Select Case m_enumPlatinumType
                Case DalnoMex.ControllerType.Platinum_Pro_One, DalnoMex.ControllerType.Platinum_Pro_Lite
                Case Else
                    With m_objSys_EmergencySet.m_structEmergency
                        ' The two backup diffs go through DiffToTransmit. The day-1 and day-50
                        ' on/off values and the fan delay are stored as read.
                        .Back_High_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
                        .Backup_Low_Diff = DiffToTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
                        .MV_Day_1_On = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
                        .MV_Day_1_Off = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
                        .MV_Day_50_On = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
                        .MV_Day_50_Off = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")
                        .Fans_Delay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")

                    End With
            End Select

            ' This test uses the PlatinumType property, not the m_enumPlatinumType field tested
            ' just above. Pro Three controllers skip the natural ventilation block entirely.
            If Not PlatinumType = DalnoMex.ControllerType.Platinum_Pro_Three Then


                ' EnableNatural and TunnelAsNatural are choice rows from the display grid. They
                ' sit outside the With blocks, but they write to the same m_structNaturalSet.
                m_objSys_NaturalProgram.m_structNaturalSet.NaturalInTunnel = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "SetNatural.EnableNatural"), 1)
                With m_objSys_NaturalProgram.m_structNaturalSet
                    .WindGustDelay = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.WindGustDelay")
                    ' All wind speed limits, including the stir-fan cut-off, go through
                    ' WindSpeedTransmit. The gust delay and the minimum time are stored as read.
                    .DisableStirFan = WindSpeedTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.DisableStirFan"))
                    .MinimumTime = DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.MinimumTime")
                End With
                m_objSys_NaturalProgram.m_structNaturalSet.TunnelAsNatural = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "SetNatural.TunnelAsNatural"), 1)
                With m_objSys_NaturalProgram.m_structNaturalSet
                    .WindLowSpd = WindSpeedTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeed"))
                    .WindHighSpd = WindSpeedTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeed"))
                    .WindRainLowSpd = WindSpeedTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.LowWindSpeedwithRain"))
                    .WindRainHighSpd = WindSpeedTransmit(DalnoMex.Utilities.GetValueFromGridByName(dg_table, "SetNatural.HighWindSpeedwithRain"))

                End With

            End If

            ' The alarm mode is read from the display row named Advanced, and it is read on every
            ' controller type and memory version.
            m_objSys_Alarm_Setting.AlarmMode = dg_display.Item(DalnoMex.Utilities.GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1)

            End With
        Catch ex As Exception
            ' Errors are logged and then rethrown, so the caller can tell a partial read
            ' from a complete one. Fields assigned before the failing line hold the new grid
            ' values. Fields after it keep their old values.
            DalnoMex.Utilities.WriteErrorToFile("", "", m_intControllerID, m_intTableCommandID, ex.ToString)
            ' A bare Throw rethrows the caught exception with its original stack trace intact.
            Throw
        End Try
    End Sub
#End Region
End Class
