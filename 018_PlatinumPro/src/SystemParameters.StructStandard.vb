' Copies the standard-parameter values edited in a pair of grids back into the parameter objects
' held by SystemParameters. Each value is found by its row name. Plain values come through
' GetValueFromGridByName on the table grid. Selection-style values are read from column 1 of the
' display grid, at the row number found by name in the table grid, so both grids must keep the
' same row order. Helpers such as DiffToTransmit, TempToTransmit, PressureToTransmit and
' FromTimeToNum convert view values into stored form, and m_intMemoryVersion and the controller
' type decide which objects and fields are written, so any group skipped for a version or type
' keeps its earlier contents.
Imports DalnoMex
Imports DalnoMex.Utilities
Partial Public Class SystemParameters
    Inherits cPlatinumProTable

    ''' <summary>
    ''' Writes the grid values into the standard-parameter members in a single pass and only reads
    ''' the two grids. Rows are located by name, so their position in the grid does not matter, but
    ''' a name missing from the table or a cell that cannot be converted is not caught here. The
    ''' error comes out of the helper or the conversion instead.
    ''' </summary>
    Protected Overridable Sub UpdateStructStandard(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim intRowScan As Integer = 0

        With dg_table
            ' Update m_structSysTempCurve STD
            m_objSys_Temp_Curve.m_structSysTempCurve.Offset = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset"))
            m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder"))
            '==========================================

            'Update  3300 
            If (Me.m_intMemoryVersion >= Memory_Version.VER11) Then
                'Update Sys_Humidity_Setup parameters and struct 
                ' *** ENGLAND ***
                m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.Band = GetValueFromGridByName(dg_table, "Sys_Hum_Treatment_Struct.Band")
                ' This humidity treatment block runs only for VER11 and above. For older versions
                ' Band, Delay, MinOffTime and BelowHeat keep their earlier values.
                m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.Delay = GetValueFromGridByName(dg_table, "Sys_Hum_Treatment_Struct.Delay")
                m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.MinOffTime = GetValueFromGridByName(dg_table, "Sys_Hum_Treatment_Struct.MinOffTime")
                ' BelowHeat is a selection. Its row number comes from the table grid by name, its
                ' value comes from column 1 of the display grid at that row, and CByte narrows it,
                ' so it must fall between 0 and 255.
                m_objSysHumidity_STD.Sys_Hum_Treatment_Struct.BelowHeat = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_Hum_Treatment_Struct.BelowHeat"), 1))
                ' ===============

            End If

            'Update 3800 
            If m_intMemoryVersion >= Memory_Version.VER18 Then
                '*** STD ***
                m_objSys_CO2_STD.Delay = GetValueFromGridByName(dg_table, "Sys_CO2_STD.DelayBeforeTreatment")
                ' From VER18 on, CO2 and ammonia use the same three-field pattern. Delay and
                ' minimum off time come from the table grid, and the below-heat choice comes from
                ' the display grid.
                m_objSys_CO2_STD.MinOffTime = GetValueFromGridByName(dg_table, "Sys_CO2_STD.CycleMinimumOFFtime")
                m_objSys_CO2_STD.BelowHeat = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CO2_STD.TreatmentbelowHeat"), 1))

                '*** Ammonia ***
                m_objSys_Ammonia_STD.Delay = GetValueFromGridByName(dg_table, "Sys_Ammonia_STD.DelayBeforeTreatment")
                m_objSys_Ammonia_STD.MinOffTime = GetValueFromGridByName(dg_table, "Sys_Ammonia_STD.CycleMinimumOFFtime")
                m_objSys_Ammonia_STD.BelowHeat = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_Ammonia_STD.TreatmentbelowHeat"), 1))
            End If
            'Update 3900 Table (SysStaticPressureSTD)
            m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust")
            ' Tunnel_press, TransitionTunnel and SideVent are display selections, unlike
            ' Wind_Gust, which is read from the table grid. All static-pressure fields are written
            ' for every memory version.
            m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press"), 1))
            m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel"), 1))
            m_objSys_StaticPressure.m_structSysPressure.SideVent = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent"), 1))
            m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay")
            m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen")
            m_objSys_StaticPressure.m_structSysPressure.STD_MinTunLevel = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.STD_MinTunLevel")
            m_objSys_StaticPressure.m_structSysPressure.TR_Start_Fan = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.TR_Start_Fan")
            m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time")
            ' The SecondPressureFan row feeds two fields. This line stores the raw display value
            ' as a byte, and the next line stores the key that this value indexes in
            ' m_listTunnelFan.
            m_objSys_StaticPressure.m_structSysPressure.SecondPressureFan = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SecondPressureFan"), 1))
            ' The display value is a position, not an id. For example, a value of 2 stores the
            ' third key of m_listTunnelFan, so the value must be less than the number of keys.
            m_objSys_StaticPressure.m_structSysPressure.SecondPressureFanVer2 = m_listTunnelFan.Keys(CInt(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SecondPressureFan"), 1)))
            ' Min_Tun_Fan_On belongs to the temperature-curve struct and is stored as read,
            ' without the DiffToTransmit used for Offset and Non_Brood_diff.
            m_objSys_Temp_Curve.m_structSysTempCurve.Min_Tun_Fan_On = GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Tun_Fan_On")


            'Update 4000  (m_structSysVentilationLevels)
            m_objSys_VentilationLevels.TunnelExitDelay = GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay")



            'Update 4100 (Table(15)  )
            m_objSys_Temp_Curve.m_structSysTempCurve.Non_Brood_diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff"))

            'Update 4200

            Select Case m_intMemoryVersion
                ' Versions 1 through 23 read every stir-fan field through GetValueFromGridByName.
                ' Any other value, including 0, falls to Case Else.
                Case 1 To 23
                    m_objSys_StirFan.m_structSetStirFan.DelayTime = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.DelayTime")
                    m_objSys_StirFan.m_structSetStirFan.Duration = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.Duration")
                    m_objSys_StirFan.m_structSetStirFan.StopContFlag = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StirFan_Struct.StopContFlag"), 1))
                    m_objSys_StirFan.m_structSetStirFan.Output = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.Output")
                Case Else
                    m_objSys_StirFan.m_structSetStirFan.DelayTime = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.DelayTime")
                    ' Duration is the only field that differs in Case Else. It is read from
                    ' display column 1 and converted with CShort, which rounds a fraction to even,
                    ' so 2.5 becomes 2.
                    m_objSys_StirFan.m_structSetStirFan.Duration = CShort(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StirFan_Struct.Duration"), 1))
                    m_objSys_StirFan.m_structSetStirFan.StopContFlag = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_StirFan_Struct.StopContFlag"), 1))
                    m_objSys_StirFan.m_structSetStirFan.Output = GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.Output")
            End Select

            'Update  4300 (Table(17))
            m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff"))
            ' High_Rad_Diff above is a difference and goes through DiffToTransmit, while the
            ' ignition time is stored as read.
            m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time")

            'Update  4400  (Table(18))
            m_objSys_CoolPad.CoolHumHyst = GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst")
            ' The flush time cell is turned into text and parsed by FromTimeToNum, so its text
            ' form must be one that helper accepts.
            m_objSys_CoolPad.CoolFlushTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time").ToString)
            ' CByte rounds fractions and raises an overflow outside 0 to 255, so the flush
            ' duration must fit in a byte.
            m_objSys_CoolPad.CoolFlushDuration = CByte(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration"))

            'Update 4500 (Table(19))
            If Me.m_intMemoryVersion >= 0 _
                AndAlso Me.m_intMemoryVersion <= 10 Then
                '' *** ENGLAND ***
                'Update m_structCurtainsSetup parameters and struct MEM_VER between 0 To 10 and above 10 
                m_objSys_VentAndCurtainLevels.Inlet2Calib = GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib")
                ' Power_Up_Calib is a selection taken from display column 1 and narrowed to a
                ' byte.
                m_objSys_VentAndCurtainLevels.PowerUpCalib = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib"), 1))
                'End PowerUp

            Else
                ' Any version outside 0 to 10, negative values included, takes this path and
                ' passes both grids to UpdateCurtainCalibrationStruct.
                UpdateCurtainCalibrationStruct(dg_table, dg_display)
            End If

            'Update  5100          
            If m_intMemoryVersion >= Memory_Version.VER17 Then
                ' Curtain minimum position and step settings are written only from VER17. They are
                ' independent of the attic branch below, which picks a different object for each
                ' version range.
                m_objSysSTD_Curtain.MinPosition = GetValueFromGridByName(dg_table, "m_structCurtain.MinPosition")
                m_objSysSTD_Curtain.StepsDelay = GetValueFromGridByName(dg_table, "m_structCurtain.StepsDelay")
                m_objSysSTD_Curtain.StepSizePercent = GetValueFromGridByName(dg_table, "m_structCurtain.StepSizePercent")
            End If
            'Update  5600 (Table(34))
            If (Me.m_intMemoryVersion >= 0) AndAlso
               (Me.m_intMemoryVersion <= 15) Then
                '*** ENGLAND ***
                ' 5400 (Table(21 STD))
                m_objSys_VentAndCurtainLevels.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp_STD"))
                ' The four branches write attic settings into different objects. Versions 0 to 15
                ' use m_objSys_VentAndCurtainLevels, VER16 to VER17 use the New object, VER18 to
                ' VER23 use TableVer5, and anything else uses TableVer7. Temperatures pass through
                ' TempToTransmit and times through FromTimeToNum.
                m_objSys_VentAndCurtainLevels.AtticMaxTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMaxTemp_STD"))
                m_objSys_VentAndCurtainLevels.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time_STD").ToString)
                m_objSys_VentAndCurtainLevels.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time_STD").ToString)
                ' This range maps the stop-fan position through m_listFans, while the later ranges
                ' map the same Attic_Stop_Fan_STD row through m_listTunnelFan. A position of 0
                ' stores the first key.
                m_objSys_VentAndCurtainLevels.AtticStopFanNew = m_listFans.Keys(CInt(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"), 1)))
                'End Attic
            ElseIf m_intMemoryVersion >= Memory_Version.VER16 AndAlso m_intMemoryVersion <= Memory_Version.VER17 Then
                ' 5400 (Table(21) & Table(41))
                m_objSys_VentAndCurtainLevelsNew.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))

                ' Attic_To_Level is converted to Short and then to Byte, so it must lie between 0
                ' and 255. For example, 300 passes CShort and then overflows in CByte. This branch
                ' does not store TempChoice or a stop fan.
                m_objSys_VentAndCurtainLevelsNew.AtticToLevel = CByte(CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level")))
                m_objSys_VentAndCurtainLevelsNew.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time").ToString)
                m_objSys_VentAndCurtainLevelsNew.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time").ToString)
                'New
                m_objSys_VentAndCurtainLevelsNew.AtticMaxTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                'End new

            ElseIf m_intMemoryVersion >= Memory_Version.VER18 AndAlso m_intMemoryVersion <= Memory_Version.VER23 Then
                ' 5400 (Table(21) & Table(41))
                m_objSys_VentAndCurtainLevelsTableVer5.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                ' The fields match the VER16 to VER17 branch, and this branch also stores
                ' TempChoice and the stop-fan key further down.
                m_objSys_VentAndCurtainLevelsTableVer5.AtticToLevel = CByte(CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level")))
                m_objSys_VentAndCurtainLevelsTableVer5.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time").ToString)
                m_objSys_VentAndCurtainLevelsTableVer5.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time").ToString)
                'New
                m_objSys_VentAndCurtainLevelsTableVer5.AtticMaxTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                'End new
                m_objSys_VentAndCurtainLevelsTableVer5.TempChoice = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Temp_Choice"), 1))
                'End New
                m_objSys_VentAndCurtainLevelsTableVer5.AtticStopFanNew = m_listTunnelFan.Keys(CInt(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"), 1)))
            Else
                ' 5400 (Table(21) & Table(43))
                m_objSys_VentAndCurtainLevelsTableVer7.AtticMinTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp"))
                ' Same fields, sources and conversions as the VER18 to VER23 branch, but stored on
                ' the TableVer7 object.
                m_objSys_VentAndCurtainLevelsTableVer7.AtticToLevel = CByte(CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level")))
                m_objSys_VentAndCurtainLevelsTableVer7.AtticFromTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time").ToString)
                m_objSys_VentAndCurtainLevelsTableVer7.AtticToTime = FromTimeToNum(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time").ToString)
                'New
                m_objSys_VentAndCurtainLevelsTableVer7.AtticMaxTemp = TempToTransmit(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic"))
                'End new
                m_objSys_VentAndCurtainLevelsTableVer7.TempChoice = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Temp_Choice"), 1))
                'End New
                m_objSys_VentAndCurtainLevelsTableVer7.AtticStopFanNew = m_listTunnelFan.Keys(CInt(dg_display(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan_STD"), 1)))
                'End New
            End If
            'Update  6000 (Table(36 STD))
            m_objSys_Light.m_structSysLight.Sunrise = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise")
            ' Light settings are written for every version and controller type. Signal and Sensor
            ' below are display selections, and the other fields come from the table grid.
            m_objSys_Light.m_structSysLight.Sunset = GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset")
            m_objSys_Light.m_structSysLight.SpikeDay = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay")
            m_objSys_Light.m_structSysLight.SpikeCycle = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle")
            m_objSys_Light.m_structSysLight.SpikeTime = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime")
            m_objSys_Light.m_structSysLight.SpikeAdd = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd")
            m_objSys_Light.m_structSysLight.Signal = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Signal"), 1))
            m_objSys_Light.m_structSysLight.SignalBefore = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalBefore")
            m_objSys_Light.m_structSysLight.SignalDuring = GetValueFromGridByName(dg_table, "Sys_Light_Struct.SignalDuring")
            m_objSys_Light.m_structSysLight.Sensor = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_Light_Struct.Sensor"), 1))

            'Update  6200
            If (Me.m_intMemoryVersion >= 0) AndAlso
               (Me.m_intMemoryVersion <= 15) Then
                'Update m_structWaterAndFeed parameters and struct MEM_VER between 0 To 15
                m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1))
                ' Versions 0 through 15 store FeedCycle and Quantity as display selections
                ' whatever the controller type. Other versions first branch on the controller
                ' type.
                m_objSys_WaterAndFeed.Quantity = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.Quantity"), 1))
            Else
                ' Only the two Rotem2200E breeder types use the breeder water-and-feed objects.
                ' Every other type stores the same FeedCycle and Quantity pair as the old-version
                ' path.
                Select Case m_enumPlatinumType
                    Case ControllerType.Rotem2200E_Breeder, ControllerType.Rotem2200E_Breeder_32_Heaters
                        ' From VER23 on, the _Bre_New object is filled. Below that, the older _Bre
                        ' object is filled instead.
                        If m_intMemoryVersion >= Memory_Version.VER23 Then
                            ' The target window and the line up and down times are time cells
                            ' parsed by FromTimeToNum, while TargetOffset is a difference.
                            m_objSys_WaterAndFeed_Bre_New.TargetFrom = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetFrom").ToString)
                            m_objSys_WaterAndFeed_Bre_New.TargetTo = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetTo").ToString)
                            m_objSys_WaterAndFeed_Bre_New.TargetOffset = DiffToTransmit(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetOffset"))
                            m_objSys_WaterAndFeed_Bre_New.LineDown1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown1").ToString)
                            m_objSys_WaterAndFeed_Bre_New.LineUp1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp1").ToString)
                            m_objSys_WaterAndFeed_Bre_New.LineDown2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown2").ToString)
                            m_objSys_WaterAndFeed_Bre_New.LineUp2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp2").ToString)
                            m_objSys_WaterAndFeed_Bre_New.WaterCycleOn = GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOn")
                            m_objSys_WaterAndFeed_Bre_New.WaterCycleOff = GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOff")
                            m_objSys_WaterAndFeed_Bre_New.FeederCycleOn = GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOn")
                            m_objSys_WaterAndFeed_Bre_New.FeederCycleOff = GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOff")
                            ' Auger cycle times are written only when advanced feed is off. When
                            ' it is on, the stored auger values are left unchanged.
                            If m_objProgramSetup.AdvanceFeed = False Then
                                m_objSys_WaterAndFeed_Bre_New.AugerCycleOn = GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOn")
                                m_objSys_WaterAndFeed_Bre_New.AugerCycleOff = GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOff")
                            End If
                            ' FeedCycle is read from the same Sys_WaterAndFeed_Struct row that the
                            ' non-breeder path uses, as a display selection.
                            m_objSys_WaterAndFeed_Bre_New.FeedCycle = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1))
                        Else
                            m_objSys_WaterAndFeed_Bre.TargetFrom = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetFrom").ToString)
                            m_objSys_WaterAndFeed_Bre.TargetTo = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetTo").ToString)
                            m_objSys_WaterAndFeed_Bre.TargetOffset = DiffToTransmit(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.TargetOffset"))
                            m_objSys_WaterAndFeed_Bre.LineDown1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown1").ToString)
                            m_objSys_WaterAndFeed_Bre.LineUp1 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp1").ToString)
                            m_objSys_WaterAndFeed_Bre.LineDown2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineDown2").ToString)
                            m_objSys_WaterAndFeed_Bre.LineUp2 = FromTimeToNum(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.LineUp2").ToString)
                            ' The older breeder object takes cycle values through CShort, which
                            ' rounds fractions to even and overflows outside the Short range.
                            ' Unlike the newer path, the auger cycles here are written regardless
                            ' of the advanced feed setting.
                            m_objSys_WaterAndFeed_Bre.WaterCycleOn = CShort(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOn"))
                            m_objSys_WaterAndFeed_Bre.WaterCycleOff = CShort(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.WaterCycleOff"))
                            m_objSys_WaterAndFeed_Bre.FeederCycleOn = CShort(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOn"))
                            m_objSys_WaterAndFeed_Bre.FeederCycleOff = CShort(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.FeederCycleOff"))
                            m_objSys_WaterAndFeed_Bre.AugerCycleOn = CShort(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOn"))
                            m_objSys_WaterAndFeed_Bre.AugerCycleOff = CShort(GetValueFromGridByName(dg_table, "WaterAndFeedBreeder.AugerCycleOff"))
                        End If
                    Case Else
                        m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle"), 1))
                        m_objSys_WaterAndFeed.Quantity = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.Quantity"), 1))
                End Select
            End If
            ' ===============

            'Update  8000  (Table(60)))
            Select Case m_enumPlatinumType
                ' The layer types listed here, plus Rotem2200E_Breeder_32_Heaters, have an empty
                ' case, so this method never writes their emergency settings.
                Case ControllerType.Rotem2200E_Layer, ControllerType.Rotem2200E_Layer_6_Fans, ControllerType.Rotem2200E_Layer_262_144_Color_LCD, ControllerType.Rotem2200E_Breeder_32_Heaters, ControllerType.Rotem2216E_Layer, ControllerType.Rotem2216E_Layer_6_Fans, ControllerType.Rotem2216E_Layer_262_144_Color_LCD
                Case Else
                    'Update m_structEmergency Dialog Emergency_Settings SetEmergency_Setup.vb
                    ' *** ENGLAND ***
                    'Update   m_structEmergency Dialog Emergency_Settings  parameters and struct MEM_VER above 10 
                    m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff"))
                    ' Back_High_Diff and Backup_Low_Diff are differences. The day 1 and day 50 on
                    ' and off times and Fans_Delay are stored as read.
                    m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff"))
                    m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On")
                    m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off")
                    m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On")
                    m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off")
                    m_objSys_EmergencySet.m_structEmergency.Fans_Delay = GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay")
            End Select
            ' ===============
            'Update SetAdvancedAlarm.vb :
            m_objSys_Alarm_Setting.AlarmMode = CByte(dg_display(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced"), 1))

            'Update  9500 (Table46))
            m_objSys_STDFoggers.m_floatBand = GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst")

            'Update  9900 (Table(51))
            m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Off = DiffToTransmit(GetValueFromGridByName(dg_table, "Sys_SpeedFan_struct.MV_Off"))
            ' MV_Off is a difference and MV_Day is stored as read. Both are written for every
            ' version and controller type.
            m_objSys_STDVar_Speed.m_objSetVarSpeedFan.MV_Day = GetValueFromGridByName(dg_table, "Sys_SpeedFan_struct.MV_Day")

            'Update  10700 (Table(55))
            If (PlatinumType <> ControllerType.Rotem2200E_Layer) Then
                ' Water-on-demand settings are skipped when PlatinumType is Rotem2200E_Layer and
                ' for versions below VER11.
                If Me.m_intMemoryVersion >= Memory_Version.VER11 Then
                    ' The stored pressure is converted to view units and compared with the cell.
                    ' Only a changed cell is converted back and stored, so an unedited value keeps
                    ' its exact stored form instead of making a round trip from stored to view and
                    ' back.
                    If GetValueFromGridByName(dg_table, "m_structSysWaterOnDemand.FlushPressure") <> Me.PressureToView(m_objSysWaterOnDemand.Flush_Pressure) Then m_objSysWaterOnDemand.Flush_Pressure = Me.PressureToTransmit(GetValueFromGridByName(dg_table, "m_structSysWaterOnDemand.FlushPressure"))
                    ' The display value is a position in m_listWOD. The key at that position is
                    ' stored (-1 for none).
                    m_objSysWaterOnDemand.Device_Id = m_listWOD.Keys(CInt(dg_display(GetRowNumFromGridByName(dg_table, "m_structSysWaterOnDemand.DeviceId"), 1)))
                End If
            End If

        End With

    End Sub

End Class
