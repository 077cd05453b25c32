' Walks a fixed list of system parameter fields, from the temperature curve through radiant heat,
' ventilation levels, stir fans, pressure, cooling pads, foggers, humidity, curtains, light and
' emergency settings to alarm mode and minimum ventilation. Each field is passed in turn to
' ElementConverterA with the shared conv_buf and the caller's data_direction. Because no call
' gives an offset, a field's place in conv_buf follows only from the order of the calls.
' Inserting, removing or reordering any call therefore moves every field that comes after it. The
' local dummy fills slots that have no matching field.
Option Explicit On
Imports DalnoMex.Utilities
Partial Public Class SystemParameters
    Inherits SolnoLio.cPlatinumTable
#Region "CopyDataVer6"
    ''' <summary>
    ''' The same call sequence is used whatever data_direction the caller passes, so there is one
    ''' list to keep in order rather than one per direction. Every call passes 1 as the last
    ''' argument.
    ''' </summary>
    Private Sub CopyDataVer6(ByVal data_direction As DalnoMex.DataDirection)
        ' Dummy is a local Byte, so it starts at zero and is thrown away when the method returns.
        ' Nothing stored into it by a padding slot is kept in m_objSystemParameters.
        Dim dummy As Byte
        '	Temperature curve
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Min_Heater, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Temp_Comp_Percent, data_direction, 1)
        ' This is a padding slot between Temp_Comp_Percent and Offset. Removing it would move
        ' Offset and every later field one position earlier.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Offset, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Reminder, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Target_Hyst, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Heater_Hyst, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Fast_Cool_respond, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Temp_Curve.Non_Brood_diff, data_direction, 1)
        '   Start Radiant
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.Ignition_Rad_Time, data_direction, 1)
        ' A padding slot keeps Rad_Diff and High_Rad_Diff in their positions after
        ' Ignition_Rad_Time.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.Rad_Diff, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Rad_Heat.High_Rad_Diff, data_direction, 1)
        '   Minimum level
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Max_levels, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.First_Tunnel_Level, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel, data_direction, 1)
        ' A padding slot sits between Max_Fan_To_Tunnel and High_Level_Delay.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.High_Level_Delay, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Low_Level_Delay, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Cycle_Time_Sec, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel, data_direction, 1)
        '   StirFan
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.StirFlag, data_direction, 1)
        ' A padding slot sits between StirFlag and Stir_Dev.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.Stir_Dev, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Stir_Fan.stir_Duration, data_direction, 1)
        ' Pressure
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.SideVent, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Motor, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.TR_Start_Fan, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.STD_MinTunLevel, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Wind_Gust, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Tunnel_press, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.TransitionTunnel, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.EmergecyOpen, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Min_Level_Low_Press, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Tunnel_Low_Press, data_direction, 1)
        '	Pressure produce time
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Press_Produce_Time, data_direction, 1)
        ' A padding slot sits between Press_Produce_Time and PressEmergencyDelay.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.PressEmergencyDelay, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Pressure_Low_Temp, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Pressure.Pressure_Hi_Temp, data_direction, 1)
        'Cool_Pad
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Flush_Duration, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Min_Level, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Flush_Time, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst, data_direction, 1)
        ' Fogger
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.FoggMinLevel, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.FoggMaxLevel, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.Foog_Temp_Hyst, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Foggers.Foog_Hum_Hyst, data_direction, 1)
        ' Humidity
        ElementConverterA(conv_buf, m_objSystemParameters.Humidity.Humidity_Hyst, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Humidity.Humidity_Below_heat, data_direction, 1)
        ' Min_Max
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.Temp_Choice, data_direction, 1)
        ' Unlike the local dummy, this slot is backed by a member of Min_Max_Level. Whatever it
        ' holds stays with the object rather than being discarded.
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.dum, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Max_Level.Soft_Diff, data_direction, 1)
        ' Curtains
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Step_Size, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Curtain_Step, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Stage_Delay, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.CurtRelayLock, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Attic_To_Level, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Level, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Calib, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Attic_Stop_Fan, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Attic_To_Day, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Inlet2_Day, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.TR_Curt_Stop_Fan, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.Curt_Stop_Fan, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Curtains.TemperatureToDisableAttic, data_direction, 1)
        ' Light
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Sunrise, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Sunset, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Addition, data_direction, 1)
        ' A padding slot sits between Increase_Addition and Increase_Day.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Day, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Cycle, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Light.Increase_Time, data_direction, 1)
        ' ActiveSilo is a direct member of m_objSystemParameters, not part of Light, but its slot
        ' comes right after Increase_Time. Moving the call to group it elsewhere would shift every
        ' field after it.
        ElementConverterA(conv_buf, m_objSystemParameters.ActiveSilo, data_direction, 1)

        ' 251 High Level Alarm
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Fans_Delay, data_direction, 1)
        ' A second emergency padding slot sits between Fans_Delay and MV_Day_1_On. The two dummy
        ' slots in this group are separate positions even though they reuse one variable.
        ElementConverterA(conv_buf, dummy, data_direction, 1)
        ' The minimum ventilation settings come as on/off pairs, first for day 1 and then for day
        ' 50, each On before its Off.
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_1_On, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_1_Off, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_50_On, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.MV_Day_50_Off, data_direction, 1)
        ' Backup_Low_Diff and Back_High_Diff close the emergency group. AlarmMode and
        ' Min_Vent.Curtain follow as the final two slots.
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Backup_Low_Diff, data_direction, 1)
        ElementConverterA(conv_buf, m_objSystemParameters.Emergency.Back_High_Diff, data_direction, 1)

        ' Alarms
        ElementConverterA(conv_buf, m_objSystemParameters.AlarmMode, data_direction, 1)

        ' MinVent
        ElementConverterA(conv_buf, m_objSystemParameters.Min_Vent.Curtain, data_direction, 1)
    End Sub
#End Region
End Class
