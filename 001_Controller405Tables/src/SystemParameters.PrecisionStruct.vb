' Copies edited parameter values from two grids back into the member structures of the subsystem
' objects that this partial SystemParameters class holds. Among them are the temperature curve,
' radiant heaters, humidity, CO2, min/max level, static pressure, ventilation levels, curtains,
' cool pad, foggers, light, water and feed, emergency and alarm settings. UpdateStructPrecision
' overrides the method from Controller_403_Tables.SystemParameters, so callers holding the base
' type reach this version. Each value is found by row name in dg_table. Some values are stored as
' read, some pass first through DiffToTransmit, TempToTransmit or Utilities.FromTimeToNum, and
' some are taken from dg_display instead.
Option Explicit On

Imports DalnoMex

Partial Public Class SystemParameters
    Inherits Controller_403_Tables.SystemParameters

#Region "ReadAllFromGrid"
    ''' <summary>
    ''' dg_table serves two roles: it supplies most values by row name, and it supplies the row
    ''' number for the fields read from dg_display. For those fields the value comes from column 1
    ''' of dg_display at the row index that dg_table gives. Fields are written one at a time in the
    ''' order below, so a failure partway through leaves the structures holding a mix of new and old
    ''' values.
    ''' </summary>
    Public Overrides Sub UpdateStructPrecision(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim index As Integer = 0

        ' Every lookup, conversion and assignment sits inside this Try, so any exception from them
        ' reaches the handler at the end.
        Try
            With dg_table
                'Sys_TempCurve
                m_objSys_Temp_Curve.m_structSysTempCurve.Offset = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst"))
                ' Temp_Comp_Percent is stored as read, while the hysteresis and offset rows around
                ' it go through DiffToTransmit first.
                m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent = Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent")
                m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond"))

                ' The row number comes from dg_table and is reused as the row index into
                ' dg_display. This pattern, repeated for every dg_display read below, gives the
                ' right value only while both grids list their rows in the same order. If the
                ' orders differ, the field silently receives a neighbouring row's value.
                m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater", 0), Integer), 1)
                m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff"))

                'Sys_RadiantHeaters
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff"))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff"))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

                'Sys_StageVariableObject
                m_objSys_Humidity.HumidityHyst = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst"))
                ' Here and in the line above, CByte throws an OverflowException for values outside
                ' 0 to 255 and an InvalidCastException for non-numeric text. Either exception goes
                ' to the handler, and every field after this one keeps its old value.
                m_objSys_Humidity.HumidityBelowheat = CByte(dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat", 0), Integer), 1))

                'Sys_CO2Level_Struct
                m_objSys_CO2.m_intCO2Treatment = CByte(dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat", 0), Integer), 1))

                'Sys_SoftMinMaxLevel
                m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Soft_Diff"))
                ' Temp_Choice is read from dg_display, while Soft_Diff in the line above is read
                ' from dg_table and converted by DiffToTransmit.
                m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Temp_Choice", 0), Integer), 1)

                'Sys_StaticPressure
                m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust")
                ' In the static pressure group, only Tunnel_press, TransitionTunnel and SideVent
                ' come from dg_display. The other pressure rows are read from dg_table.
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press", 0), Integer), 1)
                m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel", 0), Integer), 1)
                m_objSys_StaticPressure.m_structSysPressure.SideVent = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent", 0), Integer), 1)
                ' Pressure_Low_Temp and Pressure_Hi_Temp are converted by DiffToTransmit, not
                ' TempToTransmit. TempToTransmit is applied only to the two attic temperatures
                ' further down.
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp"))
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp"))
                m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay")
                ' Each key must match its row name in dg_table exactly, including "EmergecyOpen"
                ' as written. The keys follow the grid's row names rather than the member names
                ' they fill.
                m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen")
                m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press")
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press")
                m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time")
                m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen = Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen")

                'Sys_VentilationLevels : מערך אויר
                m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels")
                ' The rows prefixed Sys_VentLevels_Struct fill m_objSys_VentilationLevels. A
                ' renamed row would break the match even though the object name is unchanged.
                m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level")
                m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
                ' In this group, only Diff_To_Exit_Tunnel and T_Out_To_Exit_Tunnel pass through
                ' DiffToTransmit. The level, fan, delay and cycle rows are stored as read.
                m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel"))
                m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel"))
                m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay")
                m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay")
                m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec")
                m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")

                'Sys_CurtainsSetup
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step")
                ' The curtain rows, keyed Sys_CurtainsSetup_Struct, fill m_structSysCurtain inside
                ' m_objSys_VentAndCurtainLevels.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day")
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level")

                ' Power_Up_Calib is the only curtain field taken from dg_display, so it depends on
                ' the two grids sharing the same row order.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib", 0), Integer), 1)

                ' TempToTransmit is used only here and for MaxTempForAttic two lines down. Every
                ' other converted value in this method goes through DiffToTransmit or
                ' FromTimeToNum.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                ' CShort throws for non-numeric text or values outside -32768 to 32767, which
                ' sends control to the handler before the remaining attic and later fields are
                ' written.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib = Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib")
                ' The grid keys Attic_From_Time and Attic_To_Time differ from the member names
                ' AtticFromTime and AtticToTime. FromTimeToNum converts these two values and
                ' Cool_Flush_Time before storing them.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))

                'Sys_CoolPad
                m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
                ' Cool_Hum_Hyst is stored as read, while Cool_Temp_Hyst in the line above goes
                ' through DiffToTransmit. The foggers group repeats the same split.
                m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
                ' Cool_Flush_Time is converted by FromTimeToNum, but Cool_Flush_Duration in the
                ' next line is stored without conversion.
                m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
                m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
                m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level")
                m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))

                'Sys_Foggers
                m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst"))
                ' Foog_Hum_Hyst is stored as read, unlike Foog_Temp_Hyst above it, and so are both
                ' fogger level limits.
                m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")
                m_objSys_Foggers.m_structFoggers.FoggMinLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel")
                m_objSys_Foggers.m_structFoggers.FoggMaxLevel = Utilities.GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel")

                'Sys_Light
                m_objSys_Light.m_structSysLight.Sunrise = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise")
                ' Sunrise and Sunset are stored as read without FromTimeToNum, unlike the attic
                ' and cool pad times above.
                m_objSys_Light.m_structSysLight.Sunset = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset")
                m_objSys_Light.m_structSysLight.SpikeDay = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay")
                m_objSys_Light.m_structSysLight.SpikeCycle = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle")
                m_objSys_Light.m_structSysLight.SpikeTime = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime")
                m_objSys_Light.m_structSysLight.SpikeAdd = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd")
                ' Signal, and Sensor three lines down, are the light fields taken from dg_display.
                ' The spike and signal timing rows are read from dg_table.
                m_objSys_Light.m_structSysLight.Signal = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal", 0), Integer), 1)
                m_objSys_Light.m_structSysLight.SignalBefore = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore")
                m_objSys_Light.m_structSysLight.SignalDuring = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring")
                m_objSys_Light.m_structSysLight.Sensor = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor", 0), Integer), 1)

                ' FeedCycle is read from dg_display and narrowed with CByte, so the same 0 to 255
                ' limit applies as for the humidity and CO2 bytes.
                m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle", 0), Integer), 1))

                'Sys_EmergencySet
                m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
                ' Of the emergency rows, only the two diff values pass through DiffToTransmit. The
                ' MV_Day and Fans_Delay values are stored as read.
                m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
                m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
                m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
                m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
                m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")
                ' This is the last read from dg_table by value. The final assignment below sets
                ' AlarmMode from the dg_display row whose dg_table key is
                ' Sys_Alarm_Setting_Struct.Advanced, so that key must stay as it is for AlarmMode
                ' to be filled.
                m_objSys_EmergencySet.m_structEmergency.Fans_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")

                'Sys_Alarm_Setting
                m_objSys_Alarm_Setting.AlarmMode = dg_display.Item(CType(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced", 0), Integer), 1)

            End With


        Catch ex As Exception
            ' Any exception is logged and then rethrown, so the caller can tell a partial
            ' read from a full one. Fields assigned before the failing line keep their new values,
            ' and every later field keeps its previous value.
            Utilities.WriteErrorToFile("", "", m_intControllerID, m_intTableCommandID, ex.ToString)
            ' A bare Throw rethrows the same exception with its original stack trace. The log
            ' entry written just before it carries m_intControllerID and m_intTableCommandID,
            ' which identify the controller and table command that failed.
            Throw
        End Try
    End Sub
#End Region

End Class
