' Copies the values in column 1 of two grids into the fields of m_objSystemParameters and into
' m_objFeedQuantityUpdate, converting each value on the way. Most numbers come from dg_table,
' while selector-style rows come from dg_display. Temperature differences pass through
' DiffToTransmit, feed weights through WeightToTransmit and one time value through FromTimeToNum.
' All other values use plain VB casts.
Imports SolnoLio
Imports DalnoMex.Utilities

Partial Public Class SystemParameters
    Inherits cPlatinumTable
    ''' <summary>
    ''' Rows are read by fixed index, so inserting or moving a grid row shifts every later mapping.
    ''' Rows such as 3, 14 and 20 are never read. Any CByte or CShort on a non-numeric or
    ''' out-of-range cell throws, which leaves the fields before it already updated.
    ''' </summary>
    Private Sub UpdateStructVer5S(ByVal dg_table As DalnoMex.datagridTable, ByVal dg_display As DalnoMex.datagridDisplay)
        With dg_table
            m_objSystemParameters.Temp_Curve.Offset = DiffToTransmit(.Item(1, 1))
            m_objSystemParameters.Temp_Curve.Reminder = DiffToTransmit(.Item(2, 1))
            m_objSystemParameters.Pressure.Wind_Gust = CByte(.Item(4, 1))
            ' Rows 5, 6, 7 and 12 are taken from dg_display rather than dg_table.
            m_objSystemParameters.Pressure.Tunnel_press = CByte(dg_display.Item(5, 1))
            m_objSystemParameters.Pressure.TransitionTunnel = CByte(dg_display.Item(6, 1))
            m_objSystemParameters.Pressure.SideVent = CByte(dg_display.Item(7, 1))
            m_objSystemParameters.Pressure.PressEmergencyDelay = CShort(.Item(8, 1))
            m_objSystemParameters.Pressure.EmergecyOpen = CByte(.Item(9, 1))
            m_objSystemParameters.Pressure.STD_MinTunLevel = CByte(.Item(10, 1))
            m_objSystemParameters.Pressure.TR_Start_Fan = CByte(.Item(11, 1))
            m_objSystemParameters.Pressure.Motor = CByte(dg_display.Item(12, 1))
            m_objSystemParameters.Pressure.Press_Produce_Time = CByte(.Item(13, 1))
            'ver3.1
            m_objSystemParameters.Min_Vent.Curtain = CByte(dg_display.Item(15, 1))
            ' Rows 15 to 19 are packed into one byte with weights 1, 2, 4, 8 and 16. For example,
            ' the cells 1, 0, 1, 0 and 1 give 1+0+4+0+16 = 21. Each flag only lands in its own bit
            ' when every cell holds 0 or 1. A larger value overlaps other bits, and a sum above
            ' 255 overflows on assignment.
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display.Item(16, 1)) * 2 'Fans group 1 HYST 
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display.Item(17, 1)) * 4 'Fans group 2 HYST 
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display.Item(18, 1)) * 8 'Fans group 3 HYST 
            m_objSystemParameters.Min_Vent.Curtain += CByte(dg_display.Item(19, 1)) * 16 'Fans group 4 HYST 
            m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On = CByte(.Item(21, 1))
            m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay =  CShort(.Item(22, 1)) 
            ' Like Offset and Reminder, this difference is sent through DiffToTransmit rather than
            ' a direct cast.
            m_objSystemParameters.Temp_Curve.Non_Brood_diff = DiffToTransmit(.Item(23, 1))
            m_objSystemParameters.Stir_Fan.Stir_Dev = CShort(.Item(25, 1))
            m_objSystemParameters.Stir_Fan.stir_Duration = CShort(.Item(26, 1))
            m_objSystemParameters.Stir_Fan.StirFlag = CByte(dg_display.Item(27, 1))
            m_objSystemParameters.Rad_Heat.High_Rad_Diff = DiffToTransmit(.Item(29, 1))
            m_objSystemParameters.Rad_Heat.Ignition_Rad_Time = CByte(.Item(30, 1))
            m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst = DiffToTransmit(.Item(32, 1))
            'Added ver 2.22 - cool Hum Hyst 
            m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst = CSng(.Item(33, 1))
            ' Flush time is converted from its grid form by FromTimeToNum instead of a numeric
            ' cast.
            m_objSystemParameters.Cool_Pad.Cool_Flush_Time = FromTimeToNum(.Item(34, 1))
            m_objSystemParameters.Cool_Pad.Cool_Flush_Duration = CByte(.Item(35, 1))
            m_objSystemParameters.Curtains.Step_Size = CByte(.Item(37, 1))
            m_objSystemParameters.Curtains.Curtain_Step = CByte(.Item(38, 1))
            m_objSystemParameters.Curtains.Stage_Delay = CByte(.Item(39, 1))
            m_objSystemParameters.Curtains.TR_Curt_Stop_Fan = CShort(.Item(40, 1))
            m_objSystemParameters.Curtains.Curt_Stop_Fan = CShort(.Item(41, 1))
            m_objSystemParameters.Curtains.CurtRelayLock = CByte(dg_display.Item(42, 1))
            m_objSystemParameters.Humidity.Humidity_Hyst = CByte(.Item(44, 1))
            m_objSystemParameters.Light.Sunrise = CByte(.Item(46, 1))
            m_objSystemParameters.Light.Sunset = CByte(.Item(47, 1))
            m_objSystemParameters.Light.Increase_Day = CShort(.Item(48, 1))
            m_objSystemParameters.Light.Increase_Cycle = CShort(.Item(49, 1))
            m_objSystemParameters.Light.Increase_Time = CShort(.Item(50, 1))
            m_objSystemParameters.Light.Increase_Addition = CByte(.Item(51, 1))
            'Added Ver 2.21 - Silo Update ,Version 5 S 
            m_objFeedQuantityUpdate(0) = WeightToTransmit(.Item(53, 1))
            m_objFeedQuantityUpdate(1) = WeightToTransmit(.Item(54, 1))
            ' ActiveSilo is read from the display grid, next to the quantities it accompanies.
            m_objSystemParameters.ActiveSilo = CByte(dg_display.Item(55, 1))
            m_objSystemParameters.Emergency.Back_High_Diff = DiffToTransmit (.Item(57, 1))
            m_objSystemParameters.Emergency.Backup_Low_Diff = DiffToTransmit (.Item(58, 1))
            ' The on and off values for day 1 and day 50 are stored as Short, so values beyond the
            ' Byte range are allowed.
            m_objSystemParameters.Emergency.MV_Day_1_On = CShort(.Item(59, 1))
            m_objSystemParameters.Emergency.MV_Day_1_Off = CShort(.Item(60, 1))
            m_objSystemParameters.Emergency.MV_Day_50_On = CShort(.Item(61, 1))
            m_objSystemParameters.Emergency.MV_Day_50_Off = CShort(.Item(62, 1))
            m_objSystemParameters.Emergency.Fans_Delay = CByte(.Item(63, 1))
            ' AlarmMode is the last row read and, like the other selectors, comes from dg_display.
            m_objSystemParameters.AlarmMode = CByte(dg_display.Item(65, 1))
        End With
    End Sub
End Class
