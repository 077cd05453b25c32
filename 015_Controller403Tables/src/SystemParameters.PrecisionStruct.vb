' Copies edited system parameters from a pair of grids into nested structures held by member
' objects, one structure section at a time. UpdateStructPrecision finds each parameter by its
' "Struct.Field" row name in dg_table. Most values are read from dg_table itself. Others use the
' row number found there to read column 1 of dg_display. Some values pass through DiffToTransmit,
' TempToTransmit or FromTimeToNum, some are narrowed with CByte or CShort, and the rest are stored
' as read. All writes happen in source order inside one Try, so a failure leaves the sections
' before it already updated; the error is logged with m_intControllerID and m_intTableCommandID
' and rethrown.
Imports DalnoMex.Utilities
Imports SolnoLio

Imports DalnoMex


Partial Public Class SystemParameters
    Inherits cPlatinumTable

    ''' <summary>
    ''' Produces no return value; its effect is the changed fields on the member objects. Row
    ''' numbers looked up in dg_table are used directly as row indexes into dg_display, so both
    ''' grids must list the parameters in the same row order. Being Overridable, a derived class can
    ''' replace this whole mapping.
    ''' </summary>
    Public Overridable Sub UpdateStructPrecision(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim temp As Integer = 0
        ' Failures are logged below and then rethrown, so the caller can tell a full update
        ' from a partial one.
        Try
            With dg_table
                'Sys_TempCurve_Struct -----------------------------------------------------------
                m_objSys_Temp_Curve.m_structSysTempCurve.Offset = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst"))
                ' Temp_Comp_Percent is stored as read, unlike its neighbours that go through
                ' DiffToTransmit. The trailing note marks it as a byte, so the grid value has to
                ' fit whatever conversion assignment to the field applies.
                m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent = GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent")  'byte 
                m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond"))
                ' Min_Heater is read from dg_display: its row index is found by name in dg_table,
                ' then column 1 of dg_display at that row is taken. If the grids' row orders
                ' differed, this would read another parameter's value.
                m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater"), 1)
                m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff"))

                'Sys_RadiantHeaters_Struct ------------------------------------------------------
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff"))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff"))
                ' Ignition_Rad_Time is copied unchanged; in this section only the two radiant
                ' differentials are passed through DiffToTransmit.
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

                'Sys_Humidity_struct ------------------------------------------------------------
                m_objSys_Humidity.HumidityHyst = CByte(GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst")) '(byte)
                ' Here CByte converts the dg_display cell rather than a dg_table value. CByte
                ' accepts 0 to 255 and rounds halves to the nearest even integer, so 2.5 becomes 2
                ' and 3.5 becomes 4. A value outside that range raises OverflowException, which
                ' reaches the Catch after the temp-curve and radiant fields are already written.
                m_objSys_Humidity.HumidityBelowheat = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat"), 1)) '(byte)

                'Sys_CO2Level_Struct ------------------------------------------------------------
                m_objSys_CO2.m_intCO2Treatment = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat"), 1)) '(byte)

                'Sys_MinMaxLevel_Struct ---------------------------------------------------------
                m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Soft_Diff"))
                ' Temp_Choice is taken from the dg_display cell, while Soft_Diff just above is
                ' read from dg_table and converted with DiffToTransmit.
                m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Temp_Choice"), 1)

                'Sys_StaticPressure_Struct ------------------------------------------------------
                m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = (GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust"))
                ' Tunnel_press, TransitionTunnel and SideVent all use the dg_display lookup.
                ' Wind_Gust above and the delay and level fields below come from dg_table.
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1)
                m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1)
                m_objSys_StaticPressure.m_structSysPressure.SideVent = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1)
                ' In this structure, only the low and high temperature thresholds are passed
                ' through DiffToTransmit.
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp"))
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp"))
                m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay")
                ' The five fields marked byte here get no CByte call, so any narrowing is only
                ' what the assignment to the field's type performs.
                m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = (GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen")) 'byte
                m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press = (GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press")) 'byte
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press = (GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press")) 'byte
                m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = (GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time")) 'byte
                m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen = (GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen")) 'byte

                'Sys_VentLevels_Struct ----------------------------------------------------------
                m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels = (GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels")) 'byte
                m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level = (GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level")) 'byte
                m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel = (GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")) 'byte
                ' Diff_To_Exit_Tunnel and T_Out_To_Exit_Tunnel are the only fields in this
                ' structure converted by DiffToTransmit. The level counts before them and the
                ' delays and cycle time after them are copied unchanged.
                m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
                m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"))
                m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay")
                m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay")
                m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec")
                m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")

                'Sys_CurtainsSetup_Struct -------------------------------------------------------
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step") '(byte)
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day")
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level") '(byte)
                ' Power_Up_Calib is the only curtain-setup field read from dg_display.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib"), 1)
                ' AtticMinTemp and MaxTempForAttic are the only two fields in this method
                ' converted with TempToTransmit.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                ' CShort narrows to the Int16 range, -32768 to 32767, rounding halves to even. A
                ' larger value throws OverflowException and stops the remaining sections from
                ' being written.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level")) '(byte)
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib") '(byte)
                ' AtticFromTime and AtticToTime are read from rows named Attic_From_Time and
                ' Attic_To_Time and passed through FromTimeToNum. Cool_Flush_Time below uses the
                ' same helper.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))

                'Sys_CoolPad_Struct -------------------------------------------------------------
                m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                ' Cool_Hum_Hyst is stored as read, while Cool_Temp_Hyst above uses DiffToTransmit;
                ' the foggers section repeats this split between temperature and humidity
                ' hysteresis.
                m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                ' Cool_Flush_Time goes through FromTimeToNum, whereas Cool_Flush_Duration on the
                ' next line is stored as read.
                m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level = (GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level")) 'byte
                m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))

                'Sys_Foggers_Struct -------------------------------------------------------------
                m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst = GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                m_objSys_Foggers.m_structFoggers.FoggMinLevel = (GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")) 'byte
                m_objSys_Foggers.m_structFoggers.FoggMaxLevel = (GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")) 'byte

                'Sys_Light_Struct ----------------------------------------------------------
                m_objSys_Light.m_structSysLight.Sunrise = (GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise")) 'byte
                ' Sunrise and Sunset carry a byte note but, like the other light fields from
                ' dg_table, have no explicit conversion.
                m_objSys_Light.m_structSysLight.Sunset = (GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset")) 'byte
                m_objSys_Light.m_structSysLight.SpikeDay = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay")
                m_objSys_Light.m_structSysLight.SpikeCycle = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle")
                m_objSys_Light.m_structSysLight.SpikeTime = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime")
                m_objSys_Light.m_structSysLight.SpikeAdd = (GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd")) 'byte
                ' Signal and Sensor are the two dg_display lookups in the light section;
                ' SignalBefore and SignalDuring between them come from dg_table.
                m_objSys_Light.m_structSysLight.Signal = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal"), 1)
                m_objSys_Light.m_structSysLight.SignalBefore = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore")
                m_objSys_Light.m_structSysLight.SignalDuring = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring")
                m_objSys_Light.m_structSysLight.Sensor = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor"), 1)
                'Sys_WaterAndFeed_Struct --------------------------------------------------------
                m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1))

                'Sys_EmergencySet_Struct --------------------------------------------------------
                m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
                ' Both backup differentials use DiffToTransmit; the MV day on/off values and
                ' Fans_Delay below are copied as read.
                m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
                m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
                m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
                m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
                m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")
                m_objSys_EmergencySet.m_structEmergency.Fans_Delay = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")
                ' AlarmMode is filled from dg_display at the row named
                ' "Sys_Alarm_Setting_Struct.Advanced". It is assigned directly on
                ' m_objSys_Alarm_Setting rather than into a nested structure. As the last write,
                ' it is left unchanged by any earlier failure.
                m_objSys_Alarm_Setting.AlarmMode = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1)


            End With
        Catch ex As Exception
            ' ex.ToString includes the exception type, message and stack trace, so the log shows
            ' which assignment failed. The controller ID and table command ID are recorded
            ' alongside it.
            WriteErrorToFile("", "", m_intControllerID, m_intTableCommandID, ex.ToString)
            ' A bare Throw rethrows the same exception with its original stack trace, whereas
            ' Throw ex would reset the trace to this line.
            Throw
        End Try
    End Sub
End Class
