' Moves the system-parameter settings in m_objSystemParameters to or from the conv_buf buffer,
' with data_direction choosing which way every value travels. CopyDataVer7 walks the settings
' group by group in a fixed order, from the temperature curve through pressure, curtains, light
' and emergency to AlarmMode. It hands each value, together with the one array_pos cursor, to
' ElementConverterA. One call list serves both directions, so reading and writing use the same
' layout. Two groups of fields take part only when Table_Version is 11 or higher.
Imports DalnoMex
Imports SolnoLio

Partial Public Class SystemParameters
    Inherits cPlatinumTable

    ''' <summary>
    ''' The buffer layout is defined by call order alone, because array_pos is the only position
    ''' passed to ElementConverterA. Inserting, removing or reordering a call therefore moves every
    ''' later field to a different place in conv_buf, in both directions at once.
    ''' </summary>
    Private Sub CopyDataVer7(ByVal data_direction As DataDirection)
        ' The cursor starts at 1 and is never reset inside the method. The same variable goes to
        ' every ElementConverterA call in turn, so each field's position depends on all the calls
        ' before it.
        Dim array_pos As Integer = 1

        ' Temperature-curve group. Temp_Comp_Percent is followed by a reserved slot before Offset.
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Min_Heater, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Temp_Comp_Percent, data_direction, array_pos)
        ' Scratch target for reserved slots in the layout, reused for every one of them. Whatever
        ' it receives is never stored in m_objSystemParameters, so these slots only keep later
        ' fields aligned.
        Dim dummy_byte As Byte
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Offset, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Reminder, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Target_Hyst, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Heater_Hyst, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Fast_Cool_respond, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Non_Brood_diff, data_direction, array_pos)

        ' Radiant-heat group. It has a reserved slot between Ignition_Rad_Time and Rad_Diff.
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.Ignition_Rad_Time, data_direction, array_pos)
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.Rad_Diff, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.High_Rad_Diff, data_direction, array_pos)

        ' Ventilation-level group. A reserved slot separates Max_Fan_To_Tunnel from the delay and
        ' tunnel-exit values.
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Max_levels, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.First_Tunnel_Level, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel, data_direction, array_pos)
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.High_Level_Delay, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Low_Level_Delay, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Cycle_Time_Sec, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel, data_direction, array_pos)

        ' Stir-fan group. StirFlag has a reserved slot after it, so Stir_Dev does not directly
        ' follow it.
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.StirFlag, data_direction, array_pos)
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.Stir_Dev, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.stir_Duration, data_direction, array_pos)

        ' Pressure fields run from here through Pressure_Hi_Temp. Their order must match the
        ' buffer even where blank lines split them into subgroups.
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.SideVent, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Motor, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.TR_Start_Fan, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.STD_MinTunLevel, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Wind_Gust, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Tunnel_press, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.TransitionTunnel, data_direction, array_pos)


        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.EmergecyOpen, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Min_Level_Low_Press, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Tunnel_Low_Press, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Press_Produce_Time, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.AtticAdvanceOpen, data_direction, array_pos)

        ' SecondPressureFan and the reserved slot after it take part only for tables of version 11
        ' and later. For an older table, PressEmergencyDelay and every later field sit earlier in
        ' the buffer. SecondPressureFan also keeps whatever value it already held.
        If Table_Version >= 11 Then
            ElementConverterA(conv_buf, m_objSystemParameters.Pressure.SecondPressureFan, data_direction, array_pos)
            ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        End If
        ' This field is transferred for every version, so its position depends on the version
        ' check just above.
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.PressEmergencyDelay, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Pressure_Low_Temp, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Pressure_Hi_Temp, data_direction, array_pos)

        ' Cooling-pad group, six consecutive fields with no reserved slots.
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Flush_Duration, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Min_Level, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Flush_Time, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_PadDiff, data_direction, array_pos)

        ' Fogger group, followed directly by the two humidity fields.
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.FoggMinLevel, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.FoggMaxLevel, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.Foog_Temp_Hyst, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.Foog_Hum_Hyst, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Humidity.Humidity_Hyst, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Humidity.Humidity_Below_heat, data_direction, array_pos)

        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.Temp_Choice, data_direction, array_pos)
        ' Unlike the dummy_byte slots, this position is bound to a member of Min_Max_Level. Its
        ' value therefore travels with the rest of the object.
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.dum, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.Soft_Diff, data_direction, array_pos)

        ' Curtain group, the longest block. A reserved slot after Power_Up_Calib splits it before
        ' the day-based fields.
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Step_Size, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Curtain_Step, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Stage_Delay, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.CurtRelayLock, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Attic_To_Level, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Level, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Calib, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Attic_Stop_Fan, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Power_Up_Calib, data_direction, array_pos)

        ' Reserved slot inside the curtain group. Removing it would shift Attic_To_Day and
        ' everything after it.
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Attic_To_Day, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Day, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.TR_Curt_Stop_Fan, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Curt_Stop_Fan, data_direction, array_pos)

        ' Tables of version 11 and later also carry AtticFromTime and AtticToTime here. Older
        ' tables go straight from Curt_Stop_Fan to TemperatureToDisableAttic and leave both time
        ' fields untouched.
        If Table_Version >= 11 Then
            ElementConverterA(conv_buf, m_objSystemParameters.Curtains.AtticFromTime, data_direction, array_pos)
            ElementConverterA(conv_buf, m_objSystemParameters.Curtains.AtticToTime, data_direction, array_pos)
        End If
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.TemperatureToDisableAttic, data_direction, array_pos)

        ' Light group. A reserved slot sits between Increase_Addition and Increase_Day.
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Sunrise, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Sunset, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Addition, data_direction, array_pos)
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Day, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Cycle, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Time, data_direction, array_pos)

        ' ActiveSilo belongs to m_objSystemParameters itself rather than to a sub-group. It takes
        ' the slot just before another reserved one.
        ElementConverterA(conv_buf, m_objSystemParameters.ActiveSilo, data_direction, array_pos)
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)

        ' Emergency group. Fans_Delay is followed by a reserved slot, then the day-1 and day-50
        ' on/off pairs and the backup differentials.
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Fans_Delay, data_direction, array_pos)
        ElementConverterA(conv_buf, dummy_byte, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_1_On, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_1_Off, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_50_On, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_50_Off, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Backup_Low_Diff, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Back_High_Diff, data_direction, array_pos)

        ' AlarmMode and Min_Vent.Curtain close the layout. A field appended after them extends the
        ' buffer without moving any existing position.
        ElementConverterA(conv_buf, m_objSystemParameters.AlarmMode, data_direction, array_pos)
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Vent.Curtain, data_direction, array_pos)
    End Sub

End Class
