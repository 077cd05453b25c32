' Copies system-parameter values from a pair of grids into the in-memory structure
' m_objSystemParameters and the m_objFeedQuantityUpdate array, converting each value into its
' transmit form. Values are found by "Struct.Field" row names. Differences go through
' DiffToTransmit, absolute temperatures through TempToTransmit, times through FromTimeToNum and
' weights through WeightToTransmit. Selection-style fields are read from column 1 of the display
' grid, at the row number that the table grid reports for that name. Table_Version decides how the
' pressure temperatures are converted and whether the attic time window is written at all.
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable


#Region "Update each class module from dgv_table and dgv_display"
    ''' <summary>
    ''' Both grids must list their rows in the same order, because a row number found by name in
    ''' dg_table is used directly as an index into dg_display. Fields are written one after another
    ''' straight into the shared structures, so if a conversion throws partway through, the fields
    ''' already set keep their new values.
    ''' </summary>
    Private Sub UpdateStructVer7P(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        Dim i As Integer = 0

        With dg_table
            With m_objSystemParameters.Temp_Curve
                ' Hysteresis and offset values pass through DiffToTransmit, while
                ' Temp_Comp_Percent is assigned exactly as read from the grid.
                .Offset = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
                .Reminder = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
                .Target_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst"))
                .Heater_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst"))
                .Temp_Comp_Percent = GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent")
                .Fast_Cool_respond = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond"))
                ' Min_Heater is not read as a table value; it comes from the display grid, column
                ' 1, at the row that dg_table reports for this name.
                .Min_Heater = dg_display(GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater"), 1)
                .Non_Brood_diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff"))
            End With
            With m_objSystemParameters.Rad_Heat
                ' The radiant-heater differences are converted, but Ignition_Rad_Time is copied as
                ' read.
                .Rad_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff"))
                .High_Rad_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff"))
                .Ignition_Rad_Time = GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
            End With
            With m_objSystemParameters.Humidity
                .Humidity_Hyst = GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst")
                ' Humidity_Below_heat follows the same display-grid lookup as Min_Heater, while
                ' Humidity_Hyst above is taken unconverted.
                .Humidity_Below_heat = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat"), 1)
            End With
            With m_objSystemParameters.Min_Max_Level
                .Soft_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Soft_Diff"))
                ' Temp_Choice is another selection read from display column 1, unlike Soft_Diff,
                ' which is converted as a difference.
                .Temp_Choice = dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Temp_Choice"), 1)
            End With
            With m_objSystemParameters.Pressure
                ' CByte rounds to the nearest integer, with halves going to the even neighbour,
                ' and throws OverflowException outside 0–255. For example, 2.5 becomes 2 and 300
                ' raises an exception.
                .Wind_Gust = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust"))
                .Tunnel_press = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1))
                .TransitionTunnel = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1))
                .SideVent = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1))
                ' From table version 10 onward, the pressure temperature limits are treated as
                ' differences. Older tables hold them as absolute temperatures, so the same grid
                ' rows are encoded with TempToTransmit instead.
                If Table_Version >= 10 Then
                    .Pressure_Low_Temp = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp"))
                    .Pressure_Hi_Temp = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp"))
                Else
                    .Pressure_Low_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp"))
                    .Pressure_Hi_Temp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp"))
                End If
                ' CShort accepts only -32768 to 32767, so a delay outside that range throws rather
                ' than wrapping.
                .PressEmergencyDelay = CShort(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay"))
                .EmergecyOpen = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen"))
                .Min_Level_Low_Press = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press"))
                .Tunnel_Low_Press = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press"))
                .Press_Produce_Time = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time"))
                .AtticAdvanceOpen = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen"))
            End With
            With m_objSystemParameters.Vent_Level
                ' The vent-level counts and delays are stored unconverted. Only the two
                ' tunnel-exit temperatures are encoded as differences.
                .Max_levels = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels")
                .First_Tunnel_Level = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level")
                .Max_Fan_To_Tunnel = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                .Diff_To_Exit_Tunnel = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
                .T_Out_To_Exit_Tunnel = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"))
                .High_Level_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay")
                .Low_Level_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay")
                .Cycle_Time_Sec = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec")
                .Tunnel_Exit_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            End With
            With m_objSystemParameters.Curtains
                .Curtain_Step = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step"))
                ' The curtain fields mix byte and short conversions. Each value must fit its
                ' target range, or the assignment throws.
                .TR_Curt_Stop_Fan = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"))
                .Inlet2_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day"))
                .Inlet2_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))
                .Power_Up_Calib = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib"), 1))
                .Attic_To_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Day"))
                .Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                ' TemperatureToDisableAttic is an absolute temperature, so it uses TempToTransmit
                ' rather than DiffToTransmit.
                .TemperatureToDisableAttic = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic"))
                .Inlet2_Calib = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib"))
                ' Before version 11, AtticFromTime and AtticToTime are not touched, so they keep
                ' whatever values they held before this call.
                If Table_Version >= 11 Then
                    ' The grid row names Attic_From_Time and Attic_To_Time differ from the member
                    ' names, so a lookup must use the underscored form.
                    .AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                    .AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
                End If
            End With
            With m_objSystemParameters.Cool_Pad
                .Cool_Temp_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                .Cool_Hum_Hyst = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                ' Cool_Flush_Time is a time of day and goes through FromTimeToNum.
                ' Cool_Flush_Duration, by contrast, is copied as read.
                .Cool_Flush_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                .Cool_Flush_Duration = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                .Cool_Min_Level = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level")
                .Cool_PadDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))
            End With
            With m_objSystemParameters.Foggers
                ' The fogger temperature hysteresis is converted as a difference. The humidity
                ' hysteresis and the level limits are copied as read.
                .Foog_Temp_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                .Foog_Hum_Hyst = GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                .FoggMinLevel = GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")
                .FoggMaxLevel = GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")
            End With
            With m_objSystemParameters.Light
                .Sunrise = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise")
                .Sunset = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset")
                ' The Increase_* members are filled from grid rows named Spike*, so the grid names
                ' and the member names do not match.
                .Increase_Day = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay")
                .Increase_Cycle = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle")
                .Increase_Time = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime")
                .Increase_Addition = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd")
            End With
            ' The feed quantities for bins 1 and 2 go into indices 0 and 1 of
            ' m_objFeedQuantityUpdate, not into m_objSystemParameters, after conversion by
            ' WeightToTransmit.
            m_objFeedQuantityUpdate(0) = WeightToTransmit(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin1"))
            m_objFeedQuantityUpdate(1) = WeightToTransmit(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin2"))
            ' The active silo is a selection, so it is read from display column 1 at the row for
            ' Active_Silo.
            m_objSystemParameters.ActiveSilo = dg_display(GetRowNumFromGridByName(dg_table, "Sys_FeedInv_Struct.Active_Silo"), 1)
            With m_objSystemParameters.Emergency
                ' The two backup thresholds are differences. The MV day on/off values and
                ' Fans_Delay that follow are assigned unconverted.
                .Back_High_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
                .Backup_Low_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
                .MV_Day_1_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
                .MV_Day_1_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
                .MV_Day_50_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
                .MV_Day_50_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")
                .Fans_Delay = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")
            End With
            ' AlarmMode comes from the display value of the row named
            ' Sys_Alarm_Setting_Struct.Advanced.
            m_objSystemParameters.AlarmMode = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1)

        End With
    End Sub
#End Region


End Class
