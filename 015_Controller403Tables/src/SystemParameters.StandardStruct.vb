' Copies standard-ventilation settings edited in the parameter grids into the per-subsystem
' structures held by the partial SystemParameters class, converting differentials, temperatures
' and times on the way. UpdateStructStandard looks up each setting by its row name and writes it
' into the matching struct field. It reads some settings from the table grid through
' GetValueFromGridByName and others from column 1 of the display grid, at the row that
' GetRowNumFromGridByName finds. The Sys_* objects in the protected fields must be assigned before
' it runs, because every assignment goes through them. ValueValidation sends a grid edit to the
' precision or standard validator according to the current ventilation mode, and
' Get2ndPressureString turns the stored second pressure fan number into a display label.
Imports System.Math
Imports DalnoMex
Imports Ralsator
Imports SolnoLio
Partial Public Class SystemParameters
    Inherits cPlatinumTable
    ''' <summary>
    ''' Each field holds one subsystem's settings object; UpdateStructStandard writes into the
    ''' struct inside it, such as m_structSysPressure, and Get2ndPressureString reads the static
    ''' pressure one back.
    ''' </summary>
    Protected m_objSys_Temp_Curve As Sys_Temp_Curve
    Protected m_objSys_RadiantHeaters As Sys_RadiantHeaters
    Protected m_objSys_VentilationLevels As Sys_VentilationLevels
    Protected m_objSys_StirFan As Sys_StirFan
    Protected m_objSys_StaticPressure As Sys_StaticPressure
    Protected m_objSys_CoolPad As Sys_CoolPad
    Protected m_objSys_VentAndCurtainLevels As Sys_VentAndCurtainLevels
    Protected m_objSys_Light As Sys_Light
    Protected m_objSys_EmergencySet As Sys_EmergencySet
    Protected m_objSys_Alarm_Setting As Sys_Alarm_Setting
    Protected m_objSys_MinimumVentTimer As Sys_MinimumVentTimer
    ''' <summary>
    ''' Declared as Object, so FeedCycle is set through late binding and its member is resolved only
    ''' at run time.
    ''' </summary>
    Protected m_objSys_WaterAndFeed As Object


#Region "Update"

    ''' <summary>
    ''' Each assignment writes a different field, so the order of steps matters only for the Curtain
    ''' lines, which build one value across five statements.
    ''' </summary>
    Public Overridable Sub UpdateStructStandard(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim row_num As Integer = 0
        With dg_table
            ' Offset, Reminder and the other differential settings pass through DiffToTransmit, so
            ' the struct holds the converted form rather than the grid's value.
            m_objSys_Temp_Curve.m_structSysTempCurve.Offset = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
            m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
            m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust")
            ' Tunnel_press, TransitionTunnel, SideVent, Motor, SecondPressureFan and the other
            ' dg_display reads take column 1 of the display grid, at the row located by name in
            ' the table grid, instead of using GetValueFromGridByName.
            m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1)
            m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1)
            m_objSys_StaticPressure.m_structSysPressure.SideVent = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1)
            m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay")
            m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen")
            m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.STD_MinTunLevel")
            m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.TR_Start_Fan")

            m_objSys_StaticPressure.m_structSysPressure.Motor = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Motor"), 1)
            m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time")
            m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SecondPressureFan"), 1)
            ' Curtain is packed as a bit field: this plain assignment sets it from Curtain1 and
            ' discards the previous value, and the next four lines add Curtain2 times 2, Curtain3
            ' times 4, Curtain4 times 8 and Tunnel times 16. With Curtain1, Curtain3 and Tunnel at
            ' 1 and the others at 0, the result is 1 + 4 + 16 = 21. Moving any of the adding lines
            ' above this one would let this assignment overwrite its contribution.
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain = dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain1"), 1)
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain2"), 1)) * 2
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain3"), 1)) * 4
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain4"), 1)) * 8
            m_objSys_MinimumVentTimer.m_structMinVent.Curtain += CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Tunnel"), 1)) * 16
            m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On = GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Tun_Fan_On")
            m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")
            m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff"))
            m_objSys_StirFan.m_structSetStirFan.Stir_Dev = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.Stir_Dev")
            m_objSys_StirFan.m_structSetStirFan.stir_Duration = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.stir_Duration")
            m_objSys_StirFan.m_structSetStirFan.StirFlag = dg_display(GetRowNumFromGridByName(dg_table, "Sys_StirFan_Struct.StirFlag"), 1)
            ' The row read is High_Rad_Diff_ForStandard, whose name differs from the High_Rad_Diff
            ' field it fills.
            m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff_ForStandard"))
            m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

            m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst"))
            m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
            ' Time settings, here and for the attic from and to times below, are converted by
            ' FromTimeToNum before storage.
            m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time"))
            m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration")
            m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff"))
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Step_Size = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Step_Size")
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step")
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Stage_Delay = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Stage_Delay")
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curt_Stop_Fan = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curt_Stop_Fan")
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.CurtRelayLock = dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.CurtRelayLock"), 1)


            ' Attic temperatures go through TempToTransmit rather than DiffToTransmit.
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time"))
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time"))
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_Stop_Fan = dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan"), 1)
            m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
            ' Only Sunrise is converted to Byte explicitly; the other light values are converted
            ' implicitly into their fields.
            m_objSys_Light.m_structSysLight.Sunrise = CType(GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise"), Byte)
            m_objSys_Light.m_structSysLight.Sunset = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset")
            m_objSys_Light.m_structSysLight.SpikeDay = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay")
            m_objSys_Light.m_structSysLight.SpikeCycle = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle")
            m_objSys_Light.m_structSysLight.SpikeTime = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime")
            m_objSys_Light.m_structSysLight.SpikeAdd = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd")
            m_objSys_Light.m_structSysLight.Signal = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal"), 1)
            m_objSys_Light.m_structSysLight.SignalBefore = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore")
            m_objSys_Light.m_structSysLight.SignalDuring = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring")
            m_objSys_Light.m_structSysLight.Sensor = dg_display(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor"), 1)
            ' The display value is converted with CByte before the late-bound assignment, so a
            ' value outside 0 to 255 fails here.
            m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1))

            m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
            m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
            m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
            m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
            m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
            m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")

            m_objSys_EmergencySet.m_structEmergency.Fans_Delay = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")
            ' AlarmMode comes from the display row named Advanced and is set on the alarm object
            ' itself, not on a struct inside it.
            m_objSys_Alarm_Setting.AlarmMode = dg_display.Item(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1)

        End With

    End Sub

#End Region


    
    ''' <summary>
    ''' Any mode other than PrecisionVentilation goes to ValueValidationStandard. dg_table is passed
    ''' on by reference, so either validator can change the caller's grid.
    ''' </summary>
    Public Overrides Sub ValueValidation(ByVal row_num As Integer, ByVal col_num As Integer, ByRef dg_table As datagridTable)
        If m_enumVentMode = VentMode.PrecisionVentilation Then
            ValueValidationPrecision(row_num, col_num, dg_table)
            Exit Sub
        Else
            ValueValidationStandard(row_num, col_num, dg_table)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds the label from the stored SecondPressureFan: 0 gives the None text, 1 to 20 the
    ''' tunnel fan text and 21 to 30 the exhaust fan text. In the last two cases the raw number is
    ''' appended, so 23 gives the exhaust fan text followed by 23. Values above 30 match no branch,
    ''' and the function returns its default Nothing.
    ''' </summary>
    Private Function Get2ndPressureString() As String
        Dim PressureFanValue As Byte = m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
        If PressureFanValue = 0 Then
            Get2ndPressureString = Language.Item("Relay_layout_None")
        ElseIf PressureFanValue >= 1 And PressureFanValue <= 20 Then
            Get2ndPressureString = Language.Item("Relay_layout_TunnelFan") & m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
        ElseIf PressureFanValue >= 21 And PressureFanValue <= 30 Then
            Get2ndPressureString = Language.Item("Relay_layout_ExhFan") & m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan
        End If
    End Function
End Class
