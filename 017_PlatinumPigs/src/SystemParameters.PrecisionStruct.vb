' Copies the edited system parameters from a grid table into the controller's parameter objects,
' one field at a time. Each value is converted into the form that object stores. Most values are
' found by a "Struct.Field" key through GetValueFromGridByName. Temperature differences, absolute
' temperatures, feed weights and clock times go through conversion helpers, and counts, levels and
' delays are cast to Byte or Short. A few fields are read from column 1 of the display grid at the
' row that the key names. Any failure is logged with the controller and table command IDs and then
' rethrown.
Imports DalnoMex
Imports Controller_406_Tables

Partial Public Class SystemParameters
    Inherits Controller_406_Tables.SystemParameters

    ''' <summary>
    ''' dg_table gives both the named values and the row numbers, and dg_display gives the cells
    ''' read for the row-based fields. The assignments run in a fixed order with no rollback. If a
    ''' cast fails partway, for example CByte of 300 raising OverflowException or CSng of "abc"
    ''' raising InvalidCastException, every field before that line keeps its new value and every
    ''' field after it keeps its old one.
    ''' </summary>
    Public Overrides Sub UpdateStructPrecision(dg_table As datagridTable, dg_display As datagridDisplay)
        Dim i As Integer
        Try
            With dg_table
                ' CSng takes either a numeric cell or a numeric string. An empty string or
                ' non-numeric text throws here and stops the whole update before DiffToTransmit
                ' runs.
                m_objSys_Temp_Curve.m_structSysTempCurve.Offset = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset")))
                m_objSys_Temp_Curve.m_structSysTempCurve.Reminder = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder")))
                m_objSys_Temp_Curve.m_structSysTempCurve.Target_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Target_Hyst")))
                m_objSys_Temp_Curve.m_structSysTempCurve.Heater_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Heater_Hyst")))
                ' CByte rounds half to even and then checks the range 0–255. So 12.5 becomes 12,
                ' 13.5 becomes 14, and -1 or 256 throws OverflowException.
                m_objSys_Temp_Curve.m_structSysTempCurve.Temp_Comp_Percent = CByte(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Temp_Comp_Percent"))
                m_objSys_Temp_Curve.m_structSysTempCurve.Fast_Cool_respond = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Fast_Cool_respond")))
                ' This field is not read by value lookup. GetRowNumFromGridByName finds the row
                ' for the key, CInt turns it into an index, and the cell in column 1 of dg_display
                ' at that row is cast to Byte. The same pattern repeats wherever dg_display.Item
                ' appears below.
                m_objSys_Temp_Curve.m_structSysTempCurve.Min_Heater = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Heater")), 1))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Rad_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff")))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.High_Rad_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.High_Rad_Diff")))
                m_objSys_RadiantHeaters.m_structRadiantHeaters.Ignition_Rad_Time = CByte(GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time"))
                m_objSys_VariabletHeaters.m_structVariableHeaters.Low_Output_Temp_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.Low_Output_Temp_Diff")))
                m_objSys_VariabletHeaters.m_structVariableHeaters.High_Output_Temp_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_VariableHeaters_Struct.High_Output_Temp_Diff")))
                ' The humidity settings are assigned straight onto properties of the object, with
                ' no struct member in between.
                m_objSys_Humidity.HumidityHyst = CByte(GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst"))
                m_objSys_Humidity.HumidityBelowheat = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Below_heat")), 1))
                ' The field is named like an Integer, but it receives a Byte taken from the
                ' display grid row, so its value is limited to 0–255.
                m_objSys_CO2.m_intCO2Treatment = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_CO2Level_Struct.CO2TreatmentBelowHeat")), 1))
                m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Soft_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Soft_Diff")))
                m_objSys_SoftMinMaxLevel.m_StructMinMaxLevel.Temp_Choice = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_MinMaxLevel_Struct.Temp_Choice")), 1))
                m_objSys_StaticPressure.m_structSysPressure.Wind_Gust = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust"))
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_press = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press")), 1))
                m_objSys_StaticPressure.m_structSysPressure.TransitionTunnel = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel")), 1))
                m_objSys_StaticPressure.m_structSysPressure.SideVent = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent")), 1))
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Low_Temp = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Low_Temp")))
                m_objSys_StaticPressure.m_structSysPressure.Pressure_Hi_Temp = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Pressure_Hi_Temp")))
                ' CShort allows -32768 to 32767. A delay typed as 40000 throws OverflowException
                ' instead of wrapping around.
                m_objSys_StaticPressure.m_structSysPressure.PressEmergencyDelay = CShort(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay"))
                m_objSys_StaticPressure.m_structSysPressure.EmergecyOpen = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen"))
                m_objSys_StaticPressure.m_structSysPressure.Min_Level_Low_Press = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Min_Level_Low_Press"))
                m_objSys_StaticPressure.m_structSysPressure.Tunnel_Low_Press = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_Low_Press"))
                m_objSys_StaticPressure.m_structSysPressure.Press_Produce_Time = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time"))
                m_objSys_StaticPressure.m_structSysPressure.AtticAdvanceOpen = CByte(GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.AtticAdvanceOpen"))
                ' The level counts and tunnel settings are single bytes, while the delays and
                ' cycle time further down are Short. A level above 255 therefore fails here even
                ' though the same number would be accepted as a delay.
                m_objSys_VentilationLevels.m_structSysVentLevels.Max_levels = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_levels"))
                m_objSys_VentilationLevels.m_structSysVentLevels.First_Tunnel_Level = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.First_Tunnel_Level"))
                m_objSys_VentilationLevels.m_structSysVentLevels.Max_Fan_To_Tunnel = CByte(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Max_Fan_To_Tunnel"))
                ' The tunnel exit thresholds are treated as differences, so they go through
                ' DiffToTransmit, just like the hysteresis and offset values above.
                m_objSys_VentilationLevels.m_structSysVentLevels.Diff_To_Exit_Tunnel = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")))
                m_objSys_VentilationLevels.m_structSysVentLevels.T_Out_To_Exit_Tunnel = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")))
                m_objSys_VentilationLevels.m_structSysVentLevels.High_Level_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.High_Level_Delay"))
                m_objSys_VentilationLevels.m_structSysVentLevels.Low_Level_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Low_Level_Delay"))
                m_objSys_VentilationLevels.m_structSysVentLevels.Cycle_Time_Sec = CShort(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Cycle_Time_Sec"))
                m_objSys_VentilationLevels.m_structSysVentLevels.Tunnel_Exit_Delay = CShort(GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay"))

                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Curtain_Step = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.TR_Curt_Stop_Fan = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Day = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Day"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Level"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Power_Up_Calib = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Power_Up_Calib")), 1))
                ' AtticMinTemp and MaxTempForAttic are the only fields in this method converted
                ' with TempToTransmit. The other temperature-like settings here go through
                ' DiffToTransmit.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticMinTemp = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.AtticMinTemp")))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Attic_To_Level = CShort(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Level"))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.MaxTempForAttic = TempToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.MaxTempForAttic")))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.Inlet2_Calib = CByte(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Inlet2_Calib"))
                ' The cell is passed to FromTimeToNum as a string. The key spells the name as
                ' Attic_From_Time, but the field is AtticFromTime. Each key must match the grid's
                ' spelling, not the struct's.
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticFromTime = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_From_Time")))
                m_objSys_VentAndCurtainLevels.m_structSysCurtain.AtticToTime = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Time")))

                m_objSys_CoolPad.m_structCoolPad.Cool_Temp_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst")))
                ' Humidity hysteresis is stored as the raw Single with no DiffToTransmit step. The
                ' temperature hysteresis on the line above is converted.
                m_objSys_CoolPad.m_structCoolPad.Cool_Hum_Hyst = CSng(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst"))
                m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Time = FromTimeToNum(CStr(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time")))
                m_objSys_CoolPad.m_structCoolPad.Cool_Flush_Duration = CByte(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration"))
                m_objSys_CoolPad.m_structCoolPad.Cool_Min_Level = CByte(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Min_Level"))
                m_objSys_CoolPad.m_structCoolPad.Cool_PadDiff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff")))

                ' The key's spelling, including "Foog", must match the grid exactly, or the lookup
                ' for this field will not find it.
                m_objSys_Foggers.m_structFoggers.Foog_Temp_Hyst = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Temp_Hyst")))
                ' As with the cool pad, the fogger humidity hysteresis keeps the raw Single value.
                m_objSys_Foggers.m_structFoggers.Foog_Hum_Hyst = CSng(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.Foog_Hum_Hyst"))
                m_objSys_Foggers.m_structFoggers.FoggMinLevel = CByte(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMinLevel"))
                m_objSys_Foggers.m_structFoggers.FoggMaxLevel = CByte(GetValueFromGridByName(dg_table, "Sys_Foggers_Struct.FoggMaxLevel"))

                m_objSys_WaterAndFeed.FeedCycle = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_WaterAndFeed_Struct.FeedCycle")), 1))
                ' The four bin totals fill Quantity indices 0 to 3 in order. Total_Feed_In_Bin1
                ' goes to index 0 and Total_Feed_In_Bin4 goes to index 3. Each total passes
                ' through WeightToTransmit.
                m_objFeedQuantityUpdate.Quantity(0) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin1")))
                m_objFeedQuantityUpdate.Quantity(1) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin2")))
                m_objFeedQuantityUpdate.Quantity(2) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin3")))
                m_objFeedQuantityUpdate.Quantity(3) = WeightToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin4")))
                ' The display value is first cast to Byte and then to the DalnoMex.ActiveFeedBin
                ' enum. CType does not check that the number is a defined member of the enum, so
                ' any byte value is stored as it is.
                m_objActiveSilo.ActiveFeedBin = CType(CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_FeedInv_Struct.Active_Silo")), 1)), DalnoMex.ActiveFeedBin)

                m_objSys_EmergencySet.m_structEmergency.Back_High_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff")))
                m_objSys_EmergencySet.m_structEmergency.Backup_Low_Diff = DiffToTransmit(CSng(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff")))
                ' The four emergency day thresholds are stored as Short. Each one must fall
                ' between -32768 and 32767.
                m_objSys_EmergencySet.m_structEmergency.MV_Day_1_On = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On"))
                m_objSys_EmergencySet.m_structEmergency.MV_Day_1_Off = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off"))
                m_objSys_EmergencySet.m_structEmergency.MV_Day_50_On = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On"))
                m_objSys_EmergencySet.m_structEmergency.MV_Day_50_Off = CShort(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off"))
                m_objSys_EmergencySet.m_structEmergency.Fans_Delay = CByte(GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay"))
                ' AlarmMode is read from the display row found by the key
                ' "Sys_Alarm_Setting_Struct.Advanced", not by a key matching the field's own name.
                m_objSys_Alarm_Setting.AlarmMode = CByte(dg_display.Item(CInt(GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced")), 1))
            End With
        Catch ex As Exception
            ' The exception is written to the error file with the controller and table command IDs
            ' and is then rethrown, so the caller knows that part of the update was skipped.
            WriteErrorToFile("", "", m_intControllerID, m_intTableCommandID, ex.ToString)
            ' A bare Throw keeps the original stack trace of the failing cast or helper call.
            ' Writing Throw ex instead would reset that trace.
            Throw
        End Try
    End Sub

End Class
