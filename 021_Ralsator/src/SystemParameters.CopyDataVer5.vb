' Maps the system parameter groups to and from the shared conversion buffer conv_buf, one field
' per ElementConverterA call. The same call list serves both directions, with data_direction
' choosing which way each value moves, so reading and writing always use one identical layout. The
' running position cnt is shared across every call, so a field's slot in conv_buf comes only from
' the order of the calls before it. Unnamed filler slots sit between some fields, and the sequence
' ends with the alarm mode and the minimum-vent curtain value.
Imports DalnoMex.VersionsData
Imports DalnoMex.Utilities

Imports DalnoMex
Imports ZalviNo
Imports SolnoLio
Partial Public Class SystemParameters
    Inherits cPlatinumTable


    ''' <summary>
    ''' Walks the whole parameter record in a fixed order; any inserted, removed or reordered call
    ''' shifts the slot of every field that follows, in both directions at once.
    ''' </summary>
    Private Sub CopyDataVer5(ByVal data_direction As DataDirection)
        ' Starts at 1, not 0, and the same variable goes to every call, so the first field,
        ' Min_Tun_Fan_On, takes the slot at 1 and each later field lands after its predecessor.
        Dim cnt As Integer = 1
        ' Never assigned here and reused for every gap; it only holds a slot in conv_buf so the
        ' fields after it keep their positions, and whatever it receives when reading is
        ' discarded.
        Dim filler As Byte

        '************  Set 1   ****************
        ' Tunnel Temp Curve
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Min_Heater, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Temp_Comp_Percent, data_direction, cnt)
        ' This gap separates Temp_Comp_Percent from Offset; dropping it would move Offset and the
        ' remaining Temp_Curve and Rad_Heat fields one slot earlier.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Offset, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Reminder, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Target_Hyst, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Heater_Hyst, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Fast_Cool_respond, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Non_Brood_diff, data_direction, cnt)

        ' Rad_Heat
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.Ignition_Rad_Time, data_direction, cnt)
        ' A second gap, after Ignition_Rad_Time, keeps Rad_Diff and High_Rad_Diff at their
        ' expected positions.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.Rad_Diff, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.High_Rad_Diff, data_direction, cnt)

        '************  Set 2   ****************
        ' Vent_Level
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Max_levels, data_direction, cnt)
        ' Vent_Level fields follow Rad_Heat directly with no gap, starting with Max_levels on the
        ' line above.
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.First_Tunnel_Level, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel, data_direction, cnt)
        ' Gap between Max_Fan_To_Tunnel and High_Level_Delay, the same placement pattern as in
        ' Temp_Curve.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.High_Level_Delay, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Low_Level_Delay, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Cycle_Time_Sec, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel, data_direction, cnt)

        ' Stir_Fan
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.StirFlag, data_direction, cnt)
        ' Gap right after StirFlag, so Stir_Dev and stir_Duration sit past it.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.Stir_Dev, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.stir_Duration, data_direction, cnt)

        '*************************************************
        '       I/o Pressure Fans
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.SideVent, data_direction, cnt)
        ' Pressure fields run as one unbroken block from SideVent, which is preceded by
        ' stir_Duration, up to Press_Produce_Time.
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Motor, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.TR_Start_Fan, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.STD_MinTunLevel, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Wind_Gust, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Tunnel_press, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.TransitionTunnel, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.EmergecyOpen, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Min_Level_Low_Press, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Tunnel_Low_Press, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Press_Produce_Time, data_direction, cnt)
        ' Only gap in the pressure block; PressEmergencyDelay and the two temperature limits come
        ' after it.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.PressEmergencyDelay, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Pressure_Low_Temp, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Pressure_Hi_Temp, data_direction, cnt)


        ' Cool_Pad
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Flush_Duration, data_direction, cnt)
        ' Cool_Pad follows Pressure_Hi_Temp with no gap, starting from Cool_Flush_Duration.
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Min_Level, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Flush_Time, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst, data_direction, cnt)

        ' Foggers
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.FoggMinLevel, data_direction, cnt)
        ' Foggers continue right after Cool_Hum_Hyst, with the minimum level ahead of the maximum.
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.FoggMaxLevel, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.Foog_Temp_Hyst, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.Foog_Hum_Hyst, data_direction, cnt)


        ' Humidity
        ElementConverterA(conv_buf, m_objSystemParameters.Humidity.Humidity_Hyst, data_direction, cnt)
        ' Only two humidity values are carried, placed right after Foog_Hum_Hyst.
        ElementConverterA(conv_buf, m_objSystemParameters.Humidity.Humidity_Below_heat, data_direction, cnt)

        '*************************************************

        ' Min_Max_Level
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.Temp_Choice, data_direction, cnt)
        ' Copied like any other member, so it holds its own slot between Temp_Choice and
        ' Soft_Diff.
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.dum, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.Soft_Diff, data_direction, cnt)

        ' Curtains

        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Step_Size, data_direction, cnt)
        ' Curtain settings start at Step_Size with no gap after Soft_Diff.
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Curtain_Step, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Stage_Delay, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.CurtRelayLock, data_direction, cnt)

        ' The three Inlet2 values are kept contiguous, following CurtRelayLock.
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Level, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Calib, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Day, data_direction, cnt)

        ' TR_Curt_Stop_Fan precedes Curt_Stop_Fan; swapping the two calls would exchange their
        ' values between the buffer and the record.
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.TR_Curt_Stop_Fan, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Curt_Stop_Fan, data_direction, cnt)



        ' Light
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Sunrise, data_direction, cnt)
        ' Sunset follows Sunrise, and the increase settings come after it.
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Sunset, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Addition, data_direction, cnt)
        ' Gap between Increase_Addition and Increase_Day.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Day, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Cycle, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Time, data_direction, cnt)

        ' ActiveSilo belongs directly to m_objSystemParameters rather than to a group, and it sits
        ' between the light settings and the emergency block.
        ElementConverterA(conv_buf, m_objSystemParameters.ActiveSilo, data_direction, cnt)
        ' Gap that follows ActiveSilo before the emergency fields begin.
        ElementConverterA(conv_buf, filler, data_direction, cnt)

        ' Emergency
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Fans_Delay, data_direction, cnt)
        ' Gap after Fans_Delay, ahead of the four MV day on/off values.
        ElementConverterA(conv_buf, filler, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_1_On, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_1_Off, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_50_On, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_50_Off, data_direction, cnt)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Backup_Low_Diff, data_direction, cnt)
        ' After Back_High_Diff only AlarmMode and Min_Vent.Curtain remain; adding a new call after
        ' the last one leaves every earlier position unchanged.
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Back_High_Diff, data_direction, cnt)


        ' Alarms
        ElementConverterA(conv_buf, m_objSystemParameters.AlarmMode, data_direction, cnt)

        ' Min_Vent
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Vent.Curtain, data_direction, cnt)

    End Sub

End Class
