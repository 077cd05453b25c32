' Copies the operator's edited settings from a table grid and its display grid into the
' per-subsystem structs kept by the inherited SystemParameters objects. Each value is found by a
' "StructName.Field" row name. Numeric entries are read with GetValueFromGridByName, while option
' cells are read from column 1 of dg_display at the row that GetRowNumFromGridByName finds in
' dg_table. Some values are converted on the way: differentials through DiffToTransmit, absolute
' temperatures through TempToTransmit, and clock times through FromTimeToNum. With Option Strict
' Off, every assignment relies on implicit runtime conversion, so a cell that cannot convert to
' the field's type throws at runtime.
Option Strict Off
Option Explicit On

Imports Ralsator.MstGrid
Imports DalnoMex.Utilities
Partial Public Class SystemParameters
    Inherits Controller_403_Tables.SystemParameters
#Region "Table Data"

#End Region
#Region "Update TableStruct"


    ''' <summary>
    ''' Overrides the base behaviour for the standard table layout by writing straight into the
    ''' shared struct fields. Any field whose row is not read here keeps whatever value it already
    ''' held.
    ''' </summary>
    Public Overrides Sub UpdateStructStandard(dg_table As DalnoMex.datagridTable, dg_display As DalnoMex.datagridDisplay)

        Dim index = 0
        With dg_table

            'Sys_TempCurve_Struct
            m_objSys_Temp_Curve.m_structSysTempCurve.Offset = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset", 0))
            ' Like Offset above, the grid value passes through DiffToTransmit before it is stored,
            ' so the struct holds the converted differential rather than the raw grid figure.
            m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder", 0))

            'Sys_StaticPressure_Struct
            m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust", 0)
            ' The row index comes from dg_table but the value is read from dg_display column 1, so
            ' both grids must keep the same row order, or the wrong cell is read.
            m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press", 0), 1)
            m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel", 0), 1)
            m_objSys_StaticPressure.m_structSysPressure.SideVent = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent", 0), 1)

            ' Plain numeric fields are copied unconverted, and the lookup strings must match the
            ' grid row names exactly, including spellings such as EmergecyOpen.
            m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay", 0)
            m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen", 0)
            m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.STD_MinTunLevel", 0)

            m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.TR_Start_Fan", 0)
            ' Motor is read from the display grid like the other option cells in this group, not
            ' from the table value.
            m_objSys_StaticPressure.m_structSysPressure.Motor = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Motor", 0), 1)
            m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time", 0)
            m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SecondPressureFan", 0), 1)

            'Sys_MinVent_Struct
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain = dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain1", 0), 1)
            ' Curtain is built as a bit mask: Curtain1 is bit 0 and is assigned directly, then
            ' Curtain2 adds ×2, Curtain3 ×4, Curtain4 ×8 and Tunnel ×16. For example, Curtain1=1,
            ' Curtain3=1 and Tunnel=1 give 1+4+16=21. The bits stay distinct only when each cell
            ' holds 0 or 1, and CByte throws on values outside 0–255.
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain2", 0), 1)) * 2
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain3", 0), 1)) * 4
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain4", 0), 1)) * 8
            ' The Tunnel flag shares the Curtain mask as bit 4, so the order of these additions
            ' does not matter, but Curtain1 must be assigned first because it resets the field.
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Tunnel", 0), 1)) * 16

            'Sys_TempCurve_Struct
            m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On = GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Tun_Fan_On", 0)

            'Sys_VentLevels_Struct
            m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay", 0)

            'Sys_TempCurve_Struct
            m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff", 0))

            'Sys_StirFan_Struct
            m_objSys_StirFan.m_structSetStirFan.Stir_Dev = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.Stir_Dev", 0)
            ' Stir_Dev and stir_Duration are plain numbers, while StirFlag is an option cell read
            ' from the display grid.
            m_objSys_StirFan.m_structSetStirFan.stir_Duration = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.stir_Duration", 0)
            m_objSys_StirFan.m_structSetStirFan.StirFlag = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StirFan_Struct.StirFlag", 0), 1)

            'Sys_RadiantHeaters_Struct
            m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard", 0))
            ' The line above reads the row "High_Rad_Diff_ForStandard", so the grid row name
            ' differs from the struct field name here, and both must be kept in step when either
            ' is renamed.
            m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time", 0)

            'Sys_CoolPad_Struct
            m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst", 0))
            ' Unlike Cool_Temp_Hyst, the humidity hysteresis is not a temperature and is stored
            ' without DiffToTransmit.
            m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst", 0)
            ' FromTimeToNum turns the time-of-day cell into the numeric form the struct stores.
            m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time", 0))
            m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration", 0)
            m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff", 0))

            'Sys_CurtainsSetup_Struct
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Step_Size = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Step_Size", 0)
            ' Curtain setup values are copied unconverted until the attic fields below.
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step", 0)
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Stage_Delay = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Stage_Delay", 0)
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan", 0)
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curt_Stop_Fan = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curt_Stop_Fan", 0)
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.CurtRelayLock = dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.CurtRelayLock", 0), 1)

            ' Absolute temperatures use TempToTransmit, whereas differentials elsewhere use
            ' DiffToTransmit. Mixing the two would store a wrongly scaled value.
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp", 0))
            ' Both attic window bounds go through FromTimeToNum, so they stay comparable to each
            ' other in the struct.
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time", 0))
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time", 0))
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan = dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan", 0), 1)
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic", 0))


            'Sys_Light_Struct
            m_objSys_Light.m_structSysLight.Sunrise = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise", 0)
            ' Sunrise and Sunset are stored as read, without the FromTimeToNum conversion applied
            ' to the cooling-pad and attic times.
            m_objSys_Light.m_structSysLight.Sunset = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset", 0)
            m_objSys_Light.m_structSysLight.SpikeDay = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay", 0)
            m_objSys_Light.m_structSysLight.SpikeCycle = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle", 0)
            m_objSys_Light.m_structSysLight.SpikeTime = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime", 0)
            m_objSys_Light.m_structSysLight.SpikeAdd = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd", 0)
            ' Signal and Sensor are option cells, while SignalBefore and SignalDuring are numeric
            ' entries.
            m_objSys_Light.m_structSysLight.Signal = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal", 0), 1)
            m_objSys_Light.m_structSysLight.SignalBefore = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore", 0)
            m_objSys_Light.m_structSysLight.SignalDuring = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring", 0)
            m_objSys_Light.m_structSysLight.Sensor = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor", 0), 1)

            ' FeedCycle is a member of the object itself rather than of a nested struct, and CByte
            ' limits it to 0–255.
            m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle", 0), 1))

            'Sys_EmergencySet_Struct
            m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff", 0))
            ' Both backup differentials are converted with DiffToTransmit, while the
            ' minimum-ventilation day timings and Fans_Delay below are copied as read.
            m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff", 0))
            m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On", 0)
            m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off", 0)
            m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On", 0)
            m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off", 0)
            m_objSys_EmergencySet.m_structEmergency.Fans_Delay = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay", 0)

            'Sys_Alarm_Setting_Struct
            m_objSys_Alarm_Setting.AlarmMode = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced", 0), 1)

            'Sys_STDFoggers_struct
            m_objSys_STDFoggers.m_floatBand = GetValueFromGridByName(dg_table, "Sys_STDFoggers_struct.m_floatBand", 0)

            ' MV_Off is converted as a differential, but MV_Day is stored unconverted.
            m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Off = Me.DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_SpeedFan_struct.MV_Off", 0))
            m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Day = GetValueFromGridByName(dg_table, "Sys_SpeedFan_struct.MV_Day", 0)
            ' OperationDuringTunnel is read only when the speed-fan table version is above 1. For
            ' version 1 or lower, the field keeps its previous value.
            If m_objSys_STDVar_Speed.Table_Version > 1 Then
                m_objSys_STDVar_Speed.m_objSetVarSpeedFan.OperationDuringTunnel = dg_display(GetRowNumFromGridByName(dg_table, "Sys_SpeedFan_struct.OperationDuringTunnel", 0), 1)

            End If

        End With


    End Sub

#End Region

End Class
