' Copies the edited system-parameter grids back into the m_objSystemParameters structure and the
' m_objFeedQuantityUpdate array. UpdateStructVer7S looks up each row by its name in dg_table.
' Plain numbers are read from that table. Choice-type fields instead take column 1 of dg_display
' at the row number found, so both grids must list their rows in the same order. Values pass
' through the DiffToTransmit, TempToTransmit, WeightToTransmit or FromTimeToNum helpers, or
' through CByte/CShort, before they are stored. Some rows are read only when Table_Version is high
' enough, and UpdateVariables later passes the stored SideVent value to the caller's list.
Imports SolnoLio
Imports DalnoMex

Partial Public Class SystemParameters
    Inherits cPlatinumTable

#Region "Platinum2+"


    ''' <summary>
    ''' Overwrites the fields group by group in a fixed order. If any single row conversion throws,
    ''' the fields assigned before it keep their new values and the rest keep their old ones,
    ''' because nothing here catches the exception.
    ''' </summary>
    Private Sub UpdateStructVer7S(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        Dim iCounter As Integer = 0

        With dg_table
            ' Offset and Reminder are differential values, so they go through DiffToTransmit
            ' rather than being stored as typed.
            m_objSystemParameters.Temp_Curve.Offset = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Offset", 0, 0))
            m_objSystemParameters.Temp_Curve.Reminder = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Reminder", 0, 0))
            ' CByte throws OverflowException for a value outside 0 to 255, for example 300, so the
            ' grid must keep these entries within byte range.
            m_objSystemParameters.Pressure.Wind_Gust = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Wind_Gust", 0, 0))

            ' The row is located by name in dg_table, but the value comes from column 1 of
            ' dg_display at that row index. A mismatch in row order between the two grids would
            ' silently read the wrong setting.
            m_objSystemParameters.Pressure.Tunnel_press = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Tunnel_press", 0), 1))
            m_objSystemParameters.Pressure.TransitionTunnel = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.TransitionTunnel", 0), 1))
            m_objSystemParameters.Pressure.SideVent = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SideVent", 0), 1))
            ' PressEmergencyDelay is narrowed with CShort, so it accepts values up to 32767,
            ' unlike the CByte fields around it.
            m_objSystemParameters.Pressure.PressEmergencyDelay = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.PressEmergencyDelay", 0, 0))
            m_objSystemParameters.Pressure.EmergecyOpen = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.EmergecyOpen", 0, 0))
            m_objSystemParameters.Pressure.STD_MinTunLevel = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.STD_MinTunLevel", 0, 0))
            m_objSystemParameters.Pressure.TR_Start_Fan = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.TR_Start_Fan", 0, 0))
            m_objSystemParameters.Pressure.Motor = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.Motor", 0), 1))
            m_objSystemParameters.Pressure.Press_Produce_Time = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_StaticPressure_Struct.Press_Produce_Time", 0, 0))
            ' Tables older than version 11 have no SecondPressureFan row, so the field is left
            ' holding whatever value it already had.
            If Table_Version >= 11 Then
                m_objSystemParameters.Pressure.SecondPressureFan = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StaticPressure_Struct.SecondPressureFan", 0), 1))
            End If

            ' This plain assignment resets the mask before the additions below. Without it, bits
            ' from an earlier call would pile onto the new ones.
            m_objSystemParameters.Min_Vent.Curtain = dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain1", 0), 1)
            ' Each flag gets its own bit: Curtain1 is 1, Curtain2 is 2, Curtain3 is 4, Curtain4 is
            ' 8 and Tunnel is 16. Flags of 1,0,1,0,1 give 1 + 4 + 16 = 21.
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain2", 0), 1)) * 2
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain3", 0), 1)) * 4
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Curtain4", 0), 1)) * 8
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_MinVent_Struct.Tunnel", 0), 1)) * 16

            m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On = Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Min_Tun_Fan_On", 0, 0)
            m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_VentLevels_Struct.Tunnel_Exit_Delay", 0, 0)
            m_objSystemParameters.Temp_Curve.Non_Brood_diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_TempCurve_Struct.Non_Brood_diff", 0, 0))

            m_objSystemParameters.Stir_Fan.Stir_Dev = Utilities.GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.Stir_Dev", 0, 0)
            m_objSystemParameters.Stir_Fan.stir_Duration = Utilities.GetValueFromGridByName(dg_table, "Sys_StirFan_Struct.stir_Duration", 0, 0)
            m_objSystemParameters.Stir_Fan.StirFlag = dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_StirFan_Struct.StirFlag", 0), 1)

            ' The grid key Rad_Diff is stored in High_Rad_Diff. Renaming either side requires
            ' updating this line, because the lookup is by string.
            m_objSystemParameters.Rad_Heat.High_Rad_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Rad_Diff", 0, 0))
            m_objSystemParameters.Rad_Heat.Ignition_Rad_Time = Utilities.GetValueFromGridByName(dg_table, "Sys_RadiantHeaters_Struct.Ignition_Rad_Time", 0, 0)

            m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Temp_Hyst", 0, 0))
            m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Hum_Hyst", 0, 0)
            ' The flush time is entered as a time of day and converted to a number by
            ' FromTimeToNum before storage.
            m_objSystemParameters.Cool_Pad.Cool_Flush_Time = Utilities.FromTimeToNum(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Time", 0, 0))
            m_objSystemParameters.Cool_Pad.Cool_Flush_Duration = Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_Flush_Duration", 0, 0)
            m_objSystemParameters.Cool_Pad.Cool_PadDiff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CoolPad_Struct.Cool_PadDiff", 0, 0))

            m_objSystemParameters.Curtains.Step_Size = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Step_Size", 0, 0))
            m_objSystemParameters.Curtains.Curtain_Step = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curtain_Step", 0, 0))
            m_objSystemParameters.Curtains.Stage_Delay = CByte(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Stage_Delay", 0, 0))
            m_objSystemParameters.Curtains.TR_Curt_Stop_Fan = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan", 0, 0))
            m_objSystemParameters.Curtains.Curt_Stop_Fan = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Curt_Stop_Fan", 0, 0))
            m_objSystemParameters.Curtains.CurtRelayLock = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.CurtRelayLock", 0), 1))
            ' These attic rows exist only from table version 8 onward, so older tables leave the
            ' three attic fields unchanged.
            If Table_Version >= 8 Then
                m_objSystemParameters.Curtains.Attic_To_Day = CShort(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_To_Day", 0, 0))
                ' The display value is one higher than the stored value, so a display choice of 3
                ' is stored as 2.
                m_objSystemParameters.Curtains.Attic_Stop_Fan = CByte(dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.Attic_Stop_Fan", 0), 1)) - 1
                ' TemperatureToDisableAttic is an absolute temperature, so it uses TempToTransmit
                ' instead of the DiffToTransmit used for differentials.
                m_objSystemParameters.Curtains.TemperatureToDisableAttic = TempToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_CurtainsSetup_Struct.TemperatureToDisableAttic", 0, 0))
            End If

            m_objSystemParameters.Humidity.Humidity_Hyst = Utilities.GetValueFromGridByName(dg_table, "Sys_Humidity_struct.Humidity_Hyst", 0, 0)

            m_objSystemParameters.Light.Sunrise = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunrise", 0, 0)
            m_objSystemParameters.Light.Sunset = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.Sunset", 0, 0)
            ' The grid's Spike rows (SpikeDay, SpikeCycle, SpikeTime, SpikeAdd) fill the Increase_
            ' fields, so the string keys do not match the field names.
            m_objSystemParameters.Light.Increase_Day = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeDay", 0, 0)
            m_objSystemParameters.Light.Increase_Cycle = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeCycle", 0, 0)
            m_objSystemParameters.Light.Increase_Time = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeTime", 0, 0)
            m_objSystemParameters.Light.Increase_Addition = Utilities.GetValueFromGridByName(dg_table, "Sys_Light_Struct.SpikeAdd", 0, 0)

            ' Bin quantities go into m_objFeedQuantityUpdate rather than the parameter structure:
            ' bin 1 goes to index 0 and bin 2 goes to index 1, each converted by WeightToTransmit.
            m_objFeedQuantityUpdate(0) = WeightToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin1", 0, 0))
            m_objFeedQuantityUpdate(1) = WeightToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_FeedInv_Struct.Total_Feed_In_Bin2", 0, 0))

            ' Active_Silo is a choice field, so it comes from the display grid column like the
            ' other selection rows.
            m_objSystemParameters.ActiveSilo = dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_FeedInv_Struct.Active_Silo", 0), 1)

            m_objSystemParameters.Emergency.Back_High_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Back_High_Diff", 0, 0))
            m_objSystemParameters.Emergency.Backup_Low_Diff = DiffToTransmit(Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Backup_Low_Diff", 0, 0))
            m_objSystemParameters.Emergency.MV_Day_1_On = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_On", 0, 0)
            m_objSystemParameters.Emergency.MV_Day_1_Off = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_1_Off", 0, 0)
            m_objSystemParameters.Emergency.MV_Day_50_On = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_On", 0, 0)
            m_objSystemParameters.Emergency.MV_Day_50_Off = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.MV_Day_50_Off", 0, 0)
            m_objSystemParameters.Emergency.Fans_Delay = Utilities.GetValueFromGridByName(dg_table, "Sys_EmergencySet_Struct.Fans_Delay", 0, 0)
            ' AlarmMode is taken from the display value of the row keyed
            ' Sys_Alarm_Setting_Struct.Advanced.
            m_objSystemParameters.AlarmMode = dg_display(Utilities.GetRowNumFromGridByName(dg_table, "Sys_Alarm_Setting_Struct.Advanced", 0), 1)
        End With


    End Sub

#End Region
    ''' <summary>
    ''' Appends the current Pressure.SideVent to the caller's list without clearing it, so repeated
    ''' calls add one entry each time. The value is whatever UpdateStructVer7S last stored, or the
    ''' structure's prior value if that method has not run.
    ''' </summary>
    Public Overrides Sub UpdateVariables(ByRef VariablesList As List(Of Object))

        VariablesList.Add(m_objSystemParameters.Pressure.SideVent)

    End Sub


End Class
