' Copies edited system-parameter grid values into the structure that is transmitted, picking a row
' layout by table version and ventilation mode. UpdateStruct is the entry point and calls exactly
' one private fill routine. Each fill routine reads column 1 of the value grid at fixed row
' numbers, but takes some fields from the display grid instead. Temperatures, differences and
' weights go through DiffToTransmit, TempToTransmit or WeightToTransmit before storage, while
' counts, levels and delays are narrowed with CByte or CShort. Silo feed quantities go to
' m_objFeedQuantityUpdate rather than into m_objSystemParameters.
Imports DalnoMex
Imports SolnoLio
Partial Public Class SystemParameters
    Inherits cPlatinumTable

    ''' <summary>
    ''' Dispatches on Table_Version first and then on m_enumVentMode. PRESSURE picks a P routine and
    ''' any other mode picks an S routine. A version below 5 matches no branch, so nothing is
    ''' written and the structure keeps its previous values. AbortTransmit is neither read nor set
    ''' here, so the caller gets back whatever it passed in.
    ''' </summary>
    Public Overrides Sub UpdateStruct(ByRef dg_table As datagridTable, ByRef dg_display As datagridDisplay, Optional ByRef AbortTransmit As Boolean = False)

        ' For example, Table_Version 5 with m_enumVentMode = PRESSURE ends in UpdateStructVer5P,
        ' and version 5 in any other mode ends in UpdateStructVer5S.
        If (MyBase.Table_Version = 5) Then
            If m_enumVentMode = VentMode.PRESSURE Then
                UpdateStructVer5P(dg_table, dg_display)
            Else
                UpdateStructVer5S(dg_table, dg_display)
            End If
        ElseIf (MyBase.Table_Version = 6) Then

            ' Version 6 has its own pressure layout with three extra curtain rows. Its
            ' non-pressure path falls back to the version 5 S routine, so a version 6 table in
            ' that mode is read at the version 5 S row positions.
            If m_enumVentMode = VentMode.PRESSURE Then
                ' The version 6 layout differs from version 5 only from row 46 onward, so the
                ' version 5 pressure routine cannot be reused here.
                UpdateStructVer6P(dg_table, dg_display)
            Else
                'Note that we reuse "S" UpdateStruct!
                UpdateStructVer5S(dg_table, dg_display)
            End If
        ElseIf MyBase.Table_Version >= 7 Then

            ' Every version from 7 up, for example 7 or 9, shares one pair of routines. A later
            ' version with a different layout would need its own ElseIf placed before this one,
            ' because this test would otherwise catch it first.
            If m_enumVentMode = VentMode.PRESSURE Then
                UpdateStructVer7P(dg_table, dg_display)
            Else
                UpdateStructVer7S(dg_table, dg_display)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills the structure for version 5 in pressure mode. Rows 9, 13, 16, 19, 31, 41, 47, 53, 58,
    ''' 65, 69 and 77 lie between the groups and are not read. Rows 7, 15, 18, 21, 22, 23, 68 and 78
    ''' are read from dg_display, and every other row from dg_table, so both grids must use the same
    ''' row numbering.
    ''' </summary>
    Private Sub UpdateStructVer5P(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Assignments run top to bottom with no rollback. If a cell fails to convert, for example
        ' CByte on 300 or on non-numeric text, the exception leaves the fields above it already
        ' updated and the rest unchanged.
        With dg_table

            'Temp Curv
            m_objSystemParameters.Temp_Curve.Offset = DiffToTransmit(CSng(.Item(1, 1)))                     'dg_Sys_Parameters(1, 1)
            ' Offset, Reminder, and both hysteresis values are temperature differences, so they go
            ' through DiffToTransmit rather than TempToTransmit.
            m_objSystemParameters.Temp_Curve.Reminder = DiffToTransmit(CSng(.Item(2, 1)))                   'dg_Sys_Parameters(2, 1)
            m_objSystemParameters.Temp_Curve.Target_Hyst = DiffToTransmit(CSng(.Item(3, 1)))                'dg_Sys_Parameters(3, 1)
            m_objSystemParameters.Temp_Curve.Heater_Hyst = DiffToTransmit(CSng(.Item(4, 1)))                'dg_Sys_Parameters(4, 1)
            ' This percentage is stored unconverted as a byte, so the cell must hold 0 to 255.
            ' CByte rounds halves to even, so 12.5 becomes 12 and 13.5 becomes 14.
            m_objSystemParameters.Temp_Curve.Temp_Comp_Percent = CByte(.Item(5, 1))                         'dg_Sys_Parameters(5, 1)
            m_objSystemParameters.Temp_Curve.Fast_Cool_respond = DiffToTransmit(CSng(.Item(6, 1)))          'dg_Sys_Parameters(6, 1)
            ' Taken from dg_display, not dg_table, so the displayed cell's content is what gets
            ' converted to a byte.
            m_objSystemParameters.Temp_Curve.Min_Heater = CByte(dg_display.Item(7, 1))                      'dg_Sys_Parameters(7, 1)
            m_objSystemParameters.Temp_Curve.Non_Brood_diff = DiffToTransmit(CSng(.Item(8, 1)))             'dg_Sys_Parameters(8, 1)

            'Rad Heat
            m_objSystemParameters.Rad_Heat.Rad_Diff = DiffToTransmit(CSng(.Item(10, 1)))                    'dg_Sys_Parameters(10, 1)
            m_objSystemParameters.Rad_Heat.High_Rad_Diff = DiffToTransmit(CSng(.Item(11, 1)))               'dg_Sys_Parameters(11, 1)
            ' The ignition time is a plain byte count with no transmit conversion.
            m_objSystemParameters.Rad_Heat.Ignition_Rad_Time = CByte(.Item(12, 1))                          'dg_Sys_Parameters(12, 1)

            'Humidity
            m_objSystemParameters.Humidity.Humidity_Hyst = CByte(.Item(14, 1))                              'dg_Sys_Parameters(14, 1)
            ' Read from dg_display, like row 7.
            m_objSystemParameters.Humidity.Humidity_Below_heat = CByte(dg_display.Item(15, 1))              'dg_Sys_Parameters(15, 1)

            'Min max Level
            m_objSystemParameters.Min_Max_Level.Soft_Diff = DiffToTransmit(CSng(.Item(17, 1)))              'dg_Sys_Parameters(17, 1)
            ' The temperature choice also comes from dg_display and is stored as a byte.
            m_objSystemParameters.Min_Max_Level.Temp_Choice = CByte(dg_display.Item(18, 1))                 'dg_Sys_Parameters(18, 1)

            'Pressure
            m_objSystemParameters.Pressure.Wind_Gust = CByte(.Item(20, 1))                                  'dg_Sys_Parameters(20, 1)
            ' Rows 21 through 23 all come from dg_display, while the surrounding pressure rows
            ' come from dg_table.
            m_objSystemParameters.Pressure.Tunnel_press = CByte(dg_display.Item(21, 1))                     'dg_Sys_Parameters(21, 1)
            m_objSystemParameters.Pressure.TransitionTunnel = CByte(dg_display.Item(22, 1))                 'dg_Sys_Parameters(22, 1)
            m_objSystemParameters.Pressure.SideVent = CByte(dg_display.Item(23, 1))                         'dg_Sys_Parameters(23, 1)
            ' These two are absolute temperatures and use TempToTransmit, whereas the hysteresis
            ' and offset rows use DiffToTransmit. Swapping the helpers would send a value through
            ' the wrong conversion.
            m_objSystemParameters.Pressure.Pressure_Low_Temp = TempToTransmit(CSng(.Item(24, 1)))           'dg_Sys_Parameters(24, 1)
            m_objSystemParameters.Pressure.Pressure_Hi_Temp = TempToTransmit(CSng(.Item(25, 1)))            'dg_Sys_Parameters(25, 1)
            ' Delays are narrowed with CShort, so a cell outside -32768 to 32767 throws an
            ' overflow exception.
            m_objSystemParameters.Pressure.PressEmergencyDelay = CShort(.Item(26, 1))                       'dg_Sys_Parameters(26, 1)
            m_objSystemParameters.Pressure.EmergecyOpen = CByte(.Item(27, 1))                               'dg_Sys_Parameters(27, 1)
            m_objSystemParameters.Pressure.Min_Level_Low_Press = CByte(.Item(28, 1))                        'dg_Sys_Parameters(28, 1)
            m_objSystemParameters.Pressure.Tunnel_Low_Press = CByte(.Item(29, 1))                           'dg_Sys_Parameters(29, 1)
            m_objSystemParameters.Pressure.Press_Produce_Time = CByte(.Item(30, 1))                         'dg_Sys_Parameters(30, 1)

            'Vent Level
            m_objSystemParameters.Vent_Level.Max_levels = CByte(.Item(32, 1))                               'dg_Sys_Parameters(32, 1)
            ' Tunnel level and fan limits are bytes, so each cell must lie between 0 and 255.
            m_objSystemParameters.Vent_Level.First_Tunnel_Level = CByte(.Item(33, 1))                       'dg_Sys_Parameters(33, 1)
            m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel = CByte(.Item(34, 1))                        'dg_Sys_Parameters(34, 1)
            ' Both tunnel-exit thresholds are differences, so they use DiffToTransmit even though
            ' row 36 concerns the outside temperature.
            m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel = DiffToTransmit(CSng(.Item(35, 1)))       'dg_Sys_Parameters(35, 1)
            m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel = DiffToTransmit(CSng(.Item(36, 1)))      'dg_Sys_Parameters(36, 1)
            ' The four timing rows 37 to 40 are shorts, unlike the byte level rows above them.
            m_objSystemParameters.Vent_Level.High_Level_Delay = CShort(.Item(37, 1))                        'dg_Sys_Parameters(37, 1)
            m_objSystemParameters.Vent_Level.Low_Level_Delay = CShort(.Item(38, 1))                         'dg_Sys_Parameters(38, 1)
            m_objSystemParameters.Vent_Level.Cycle_Time_Sec = CShort(.Item(39, 1))                          'dg_Sys_Parameters(39, 1)
            m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay = CShort(.Item(40, 1))                       'dg_Sys_Parameters(40, 1)

            'Curtains
            m_objSystemParameters.Curtains.Curtain_Step = CByte(.Item(42, 1))                               'dg_Sys_Parameters(42, 1)
            ' The curtain step and Inlet2 level are bytes, while the stop-fan time and Inlet2 day
            ' are shorts.
            m_objSystemParameters.Curtains.TR_Curt_Stop_Fan = CShort(.Item(43, 1))                          'dg_Sys_Parameters(43, 1)
            m_objSystemParameters.Curtains.Inlet2_Day = CShort(.Item(44, 1))                                'dg_Sys_Parameters(44, 1)
            m_objSystemParameters.Curtains.Inlet2_Level = CByte(.Item(45, 1))                               'dg_Sys_Parameters(45, 1)
            m_objSystemParameters.Curtains.Inlet2_Calib = CByte(.Item(46, 1))                               'dg_Sys_Parameters(46, 1)

            'Cool Pad
            m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst = DiffToTransmit(CSng(.Item(48, 1)))              'dg_Sys_Parameters(48, 1)
            ' Humidity hysteresis is stored as the cell's Single value with no transmit
            ' conversion, unlike the temperature hysteresis in row 48 just above it.
            m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst = CSng(.Item(49, 1))                               'dg_Sys_Parameters(49, 1)
            ' The flush time cell holds text, which Utilities.FromTimeToNum turns into the stored
            ' number, so CStr is used here instead of a numeric cast.
            m_objSystemParameters.Cool_Pad.Cool_Flush_Time = Utilities.FromTimeToNum(CStr(.Item(50, 1)))    'dg_Sys_Parameters(50, 1)
            m_objSystemParameters.Cool_Pad.Cool_Flush_Duration = CByte(.Item(51, 1))                        'dg_Sys_Parameters(51, 1)
            m_objSystemParameters.Cool_Pad.Cool_Min_Level = CByte(.Item(52, 1))                             'dg_Sys_Parameters(52, 1)

            'Foggers
            m_objSystemParameters.Foggers.Foog_Temp_Hyst = DiffToTransmit(CSng(.Item(54, 1)))               'dg_Sys_Parameters(54, 1)
            ' This is stored unconverted as a Single, like the cool pad humidity hysteresis.
            m_objSystemParameters.Foggers.Foog_Hum_Hyst = CSng(.Item(55, 1))                                'dg_Sys_Parameters(55, 1)
            ' The fogger minimum and maximum levels are separate bytes, and nothing here checks
            ' that the minimum stays below the maximum.
            m_objSystemParameters.Foggers.FoggMinLevel = CByte(.Item(56, 1))                                'dg_Sys_Parameters(56, 1)
            m_objSystemParameters.Foggers.FoggMaxLevel = CByte(.Item(57, 1))                                'dg_Sys_Parameters(57, 1)

            'Light
            m_objSystemParameters.Light.Sunrise = CByte(.Item(59, 1))                                       'dg_Sys_Parameters(59, 1)
            m_objSystemParameters.Light.Sunset = CByte(.Item(60, 1))                                        'dg_Sys_Parameters(60, 1)
            ' The light increase day, cycle and time are shorts, and the addition is a byte.
            m_objSystemParameters.Light.Increase_Day = CShort(.Item(61, 1))                                 'dg_Sys_Parameters(61, 1)
            m_objSystemParameters.Light.Increase_Cycle = CShort(.Item(62, 1))                               'dg_Sys_Parameters(62, 1)
            m_objSystemParameters.Light.Increase_Time = CShort(.Item(63, 1))                                'dg_Sys_Parameters(63, 1)
            m_objSystemParameters.Light.Increase_Addition = CByte(.Item(64, 1))                             'dg_Sys_Parameters(64, 1)

            'Silos
            m_objFeedQuantityUpdate(0) = WeightToTransmit(CSng(.Item(66, 1)))                               'dg_Sys_Parameters(66, 1)
            m_objFeedQuantityUpdate(1) = WeightToTransmit(CSng(.Item(67, 1)))                               'dg_Sys_Parameters(67, 1)
            ' The active silo is read from dg_display.
            m_objSystemParameters.ActiveSilo = CByte(dg_display.Item(68, 1))                                'dg_Sys_Parameters(68, 1)

            'Emergency
            m_objSystemParameters.Emergency.Back_High_Diff = DiffToTransmit(CSng(.Item(70, 1)))             'dg_Sys_Parameters(70, 1)
            ' Both backup thresholds are differences and use DiffToTransmit.
            m_objSystemParameters.Emergency.Backup_Low_Diff = DiffToTransmit(CSng(.Item(71, 1)))            'dg_Sys_Parameters(71, 1)
            ' The minimum-ventilation on and off times for day 1 and day 50 are shorts from
            ' consecutive rows 72 to 75.
            m_objSystemParameters.Emergency.MV_Day_1_On = CShort(.Item(72, 1))                              'dg_Sys_Parameters(72, 1)
            m_objSystemParameters.Emergency.MV_Day_1_Off = CShort(.Item(73, 1))                             'dg_Sys_Parameters(73, 1)
            m_objSystemParameters.Emergency.MV_Day_50_On = CShort(.Item(74, 1))                             'dg_Sys_Parameters(74, 1)
            m_objSystemParameters.Emergency.MV_Day_50_Off = CShort(.Item(75, 1))                            'dg_Sys_Parameters(75, 1)
            m_objSystemParameters.Emergency.Fans_Delay = CByte(.Item(76, 1))                                'dg_Sys_Parameters(76, 1)

            ' The alarm mode is the last field read here, taken from dg_display row 78.
            m_objSystemParameters.AlarmMode = CByte(dg_display.Item(78, 1))                                 'dg_Sys_Parameters(78, 1)

        End With
    End Sub

    ''' <summary>
    ''' Fills the structure for version 6 in pressure mode, with the same fields as version 5 plus
    ''' three attic fields in the Curtains group. Rows up to 45 match version 5. Inlet2_Calib moves
    ''' from row 46 to row 49, and every later row shifts by 3, so the first silo moves from 66 to
    ''' 69 and AlarmMode from 78 to 81.
    ''' </summary>
    Private Sub UpdateStructVer6P(ByVal dg_table As datagridTable, ByVal dg_display As datagridDisplay)
        ' Rows 9, 13, 16, 19, 31, 41, 50, 56, 61, 68, 72 and 80 are not read. Rows 7, 15, 18, 21,
        ' 22, 23, 71 and 81 come from dg_display.
        With dg_table

            'Temp Curv
            m_objSystemParameters.Temp_Curve.Offset = DiffToTransmit(CSng(.Item(1, 1)))                     'dg_Sys_Parameters(1, 1)
            m_objSystemParameters.Temp_Curve.Reminder = DiffToTransmit(CSng(.Item(2, 1)))                   'dg_Sys_Parameters(2, 1)
            m_objSystemParameters.Temp_Curve.Target_Hyst = DiffToTransmit(CSng(.Item(3, 1)))                'dg_Sys_Parameters(3, 1)
            m_objSystemParameters.Temp_Curve.Heater_Hyst = DiffToTransmit(CSng(.Item(4, 1)))                'dg_Sys_Parameters(4, 1)
            m_objSystemParameters.Temp_Curve.Temp_Comp_Percent = CByte(.Item(5, 1))                         'dg_Sys_Parameters(5, 1)
            m_objSystemParameters.Temp_Curve.Fast_Cool_respond = DiffToTransmit(CSng(.Item(6, 1)))          'dg_Sys_Parameters(6, 1)
            ' As in version 5, this row comes from dg_display.
            m_objSystemParameters.Temp_Curve.Min_Heater = CByte(dg_display.Item(7, 1))                      'dg_Sys_Parameters(7, 1)
            m_objSystemParameters.Temp_Curve.Non_Brood_diff = DiffToTransmit(CSng(.Item(8, 1)))             'dg_Sys_Parameters(8, 1)

            'Rad Heat
            m_objSystemParameters.Rad_Heat.Rad_Diff = DiffToTransmit(CSng(.Item(10, 1)))                    'dg_Sys_Parameters(10, 1)
            m_objSystemParameters.Rad_Heat.High_Rad_Diff = DiffToTransmit(CSng(.Item(11, 1)))               'dg_Sys_Parameters(11, 1)
            m_objSystemParameters.Rad_Heat.Ignition_Rad_Time = CByte(.Item(12, 1))                          'dg_Sys_Parameters(12, 1)

            'Humidity
            m_objSystemParameters.Humidity.Humidity_Hyst = CByte(.Item(14, 1))                              'dg_Sys_Parameters(14, 1)
            m_objSystemParameters.Humidity.Humidity_Below_heat = CByte(dg_display.Item(15, 1))              'dg_Sys_Parameters(15, 1)

            'Min max Level
            m_objSystemParameters.Min_Max_Level.Soft_Diff = DiffToTransmit(CSng(.Item(17, 1)))              'dg_Sys_Parameters(17, 1)
            m_objSystemParameters.Min_Max_Level.Temp_Choice = CByte(dg_display.Item(18, 1))                 'dg_Sys_Parameters(18, 1)

            'Pressure
            m_objSystemParameters.Pressure.Wind_Gust = CByte(.Item(20, 1))                                  'dg_Sys_Parameters(20, 1)
            m_objSystemParameters.Pressure.Tunnel_press = CByte(dg_display.Item(21, 1))                     'dg_Sys_Parameters(21, 1)
            m_objSystemParameters.Pressure.TransitionTunnel = CByte(dg_display.Item(22, 1))                 'dg_Sys_Parameters(22, 1)
            m_objSystemParameters.Pressure.SideVent = CByte(dg_display.Item(23, 1))                         'dg_Sys_Parameters(23, 1)
            ' The pressure temperatures keep rows 24 and 25 and still use TempToTransmit.
            m_objSystemParameters.Pressure.Pressure_Low_Temp = TempToTransmit(CSng(.Item(24, 1)))           'dg_Sys_Parameters(24, 1)
            m_objSystemParameters.Pressure.Pressure_Hi_Temp = TempToTransmit(CSng(.Item(25, 1)))            'dg_Sys_Parameters(25, 1)
            m_objSystemParameters.Pressure.PressEmergencyDelay = CShort(.Item(26, 1))                       'dg_Sys_Parameters(26, 1)
            m_objSystemParameters.Pressure.EmergecyOpen = CByte(.Item(27, 1))                               'dg_Sys_Parameters(27, 1)
            m_objSystemParameters.Pressure.Min_Level_Low_Press = CByte(.Item(28, 1))                        'dg_Sys_Parameters(28, 1)
            m_objSystemParameters.Pressure.Tunnel_Low_Press = CByte(.Item(29, 1))                           'dg_Sys_Parameters(29, 1)
            m_objSystemParameters.Pressure.Press_Produce_Time = CByte(.Item(30, 1))                         'dg_Sys_Parameters(30, 1)

            'Vent Level
            m_objSystemParameters.Vent_Level.Max_levels = CByte(.Item(32, 1))                               'dg_Sys_Parameters(32, 1)
            m_objSystemParameters.Vent_Level.First_Tunnel_Level = CByte(.Item(33, 1))                       'dg_Sys_Parameters(33, 1)
            m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel = CByte(.Item(34, 1))                        'dg_Sys_Parameters(34, 1)
            m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel = DiffToTransmit(CSng(.Item(35, 1)))       'dg_Sys_Parameters(35, 1)
            m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel = DiffToTransmit(CSng(.Item(36, 1)))      'dg_Sys_Parameters(36, 1)
            m_objSystemParameters.Vent_Level.High_Level_Delay = CShort(.Item(37, 1))                        'dg_Sys_Parameters(37, 1)
            m_objSystemParameters.Vent_Level.Low_Level_Delay = CShort(.Item(38, 1))                         'dg_Sys_Parameters(38, 1)
            m_objSystemParameters.Vent_Level.Cycle_Time_Sec = CShort(.Item(39, 1))                          'dg_Sys_Parameters(39, 1)
            m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay = CShort(.Item(40, 1))                       'dg_Sys_Parameters(40, 1)

            'Curtains
            m_objSystemParameters.Curtains.Curtain_Step = CByte(.Item(42, 1))                               'dg_Sys_Parameters(42, 1)
            m_objSystemParameters.Curtains.TR_Curt_Stop_Fan = CShort(.Item(43, 1))                          'dg_Sys_Parameters(43, 1)
            m_objSystemParameters.Curtains.Inlet2_Day = CShort(.Item(44, 1))                                'dg_Sys_Parameters(44, 1)
            m_objSystemParameters.Curtains.Inlet2_Level = CByte(.Item(45, 1))                               'dg_Sys_Parameters(45, 1)
            ' Attic day and attic level are both narrowed with CShort, unlike Inlet2_Level, which
            ' is a byte.
            m_objSystemParameters.Curtains.Attic_To_Day = CShort(.Item(46, 1))                              'dg_Sys_Parameters(46, 1)
            m_objSystemParameters.Curtains.Attic_To_Level = CShort(.Item(47, 1))                            'dg_Sys_Parameters(47, 1)
            ' The attic cut-off is an absolute temperature, so it uses TempToTransmit, like the
            ' pressure temperatures in rows 24 and 25.
            m_objSystemParameters.Curtains.TemperatureToDisableAttic = TempToTransmit(CSng(.Item(48, 1)))   'dg_Sys_Parameters(48, 1)
            ' Inlet2_Calib now follows the three attic rows, at row 49 instead of row 46.
            m_objSystemParameters.Curtains.Inlet2_Calib = CByte(.Item(49, 1))                               'dg_Sys_Parameters(49, 1)

            'Cool Pad
            m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst = DiffToTransmit(CSng(.Item(51, 1)))              'dg_Sys_Parameters(51, 1)
            ' This value is still stored as a plain Single with no transmit conversion.
            m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst = CSng(.Item(52, 1))                               'dg_Sys_Parameters(52, 1)
            ' The flush time is still parsed from text by Utilities.FromTimeToNum, now at row 53.
            m_objSystemParameters.Cool_Pad.Cool_Flush_Time = Utilities.FromTimeToNum(CStr(.Item(53, 1)))    'dg_Sys_Parameters(53, 1)
            m_objSystemParameters.Cool_Pad.Cool_Flush_Duration = CByte(.Item(54, 1))                        'dg_Sys_Parameters(54, 1)
            m_objSystemParameters.Cool_Pad.Cool_Min_Level = CByte(.Item(55, 1))                             'dg_Sys_Parameters(55, 1)

            'Foggers
            m_objSystemParameters.Foggers.Foog_Temp_Hyst = DiffToTransmit(CSng(.Item(57, 1)))               'dg_Sys_Parameters(57, 1)
            ' The fogger humidity hysteresis is unconverted, as in version 5.
            m_objSystemParameters.Foggers.Foog_Hum_Hyst = CSng(.Item(58, 1))                                'dg_Sys_Parameters(58, 1)
            m_objSystemParameters.Foggers.FoggMinLevel = CByte(.Item(59, 1))                                'dg_Sys_Parameters(59, 1)
            m_objSystemParameters.Foggers.FoggMaxLevel = CByte(.Item(60, 1))                                'dg_Sys_Parameters(60, 1)

            'Light
            m_objSystemParameters.Light.Sunrise = CByte(.Item(62, 1))                                       'dg_Sys_Parameters(62, 1)
            m_objSystemParameters.Light.Sunset = CByte(.Item(63, 1))                                        'dg_Sys_Parameters(63, 1)
            m_objSystemParameters.Light.Increase_Day = CShort(.Item(64, 1))                                 'dg_Sys_Parameters(64, 1)
            m_objSystemParameters.Light.Increase_Cycle = CShort(.Item(65, 1))                               'dg_Sys_Parameters(65, 1)
            m_objSystemParameters.Light.Increase_Time = CShort(.Item(66, 1))                                'dg_Sys_Parameters(66, 1)
            m_objSystemParameters.Light.Increase_Addition = CByte(.Item(67, 1))                             'dg_Sys_Parameters(67, 1)

            'Silos
            m_objFeedQuantityUpdate(0) = WeightToTransmit(CSng(.Item(69, 1)))                               'dg_Sys_Parameters(69, 1)
            m_objFeedQuantityUpdate(1) = WeightToTransmit(CSng(.Item(70, 1)))                               'dg_Sys_Parameters(70, 1)
            ' The active silo comes from dg_display row 71.
            m_objSystemParameters.ActiveSilo = CByte(dg_display.Item(71, 1))                                'dg_Sys_Parameters(71, 1)

            'Emergency
            m_objSystemParameters.Emergency.Back_High_Diff = DiffToTransmit(CSng(.Item(73, 1)))             'dg_Sys_Parameters(73, 1)
            m_objSystemParameters.Emergency.Backup_Low_Diff = DiffToTransmit(CSng(.Item(74, 1)))            'dg_Sys_Parameters(74, 1)
            m_objSystemParameters.Emergency.MV_Day_1_On = CShort(.Item(75, 1))                              'dg_Sys_Parameters(75, 1)
            m_objSystemParameters.Emergency.MV_Day_1_Off = CShort(.Item(76, 1))                             'dg_Sys_Parameters(76, 1)
            m_objSystemParameters.Emergency.MV_Day_50_On = CShort(.Item(77, 1))                             'dg_Sys_Parameters(77, 1)
            m_objSystemParameters.Emergency.MV_Day_50_Off = CShort(.Item(78, 1))                            'dg_Sys_Parameters(78, 1)
            m_objSystemParameters.Emergency.Fans_Delay = CByte(.Item(79, 1))                                'dg_Sys_Parameters(79, 1)

            ' The alarm mode is read last, from dg_display row 81.
            m_objSystemParameters.AlarmMode = CByte(dg_display.Item(81, 1))                                 'dg_Sys_Parameters(81, 1)

        End With
    End Sub

End Class
