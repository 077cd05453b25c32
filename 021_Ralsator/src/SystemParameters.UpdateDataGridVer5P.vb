' Fills a two-column parameter grid: column 0 gets localized labels, and column 1 gets values read
' from m_objSystemParameters, the feed inventory array and several lookup lists. Rows are grouped
' into sections, and each section opens with a row whose value cell is blank. That row's index is
' appended to the shared header_rows array, so other code can find section starts. Values pass
' through the unit helpers DiffToView, TempToView and WeightToView, or are turned into text by
' building a Language key from a stored number.
Imports DalnoMex
Imports SolnoLio

Partial Public Class SystemParameters
    Inherits cPlatinumTable

    ''' <summary>
    ''' Writes to fixed rows 0 through 78 in column 1, so dg_table must already hold at least that
    ''' many rows. The labels loop is bounded separately by m_intTableTotalRows.
    ''' </summary>
    Private Sub UpdateDataGridVer5P(ByRef dg_table As datagridTable)
        Dim c As Integer
        With dg_table
            ' Shrinks header_rows to a single slot, so section indexes from an earlier call do not
            ' carry over; the array ends with 13 entries.
            ReDim header_rows(0)
            ' The label key is not always the row index: keys 31 and 53 are skipped. Row 30 uses
            ' key 30, row 31 uses key 32, row 52 uses key 54 and row 53 uses key 55.
            For c = 0 To m_intTableTotalRows - 1
                If c < 31 Then
                    .Item(c, 0) = Language("PP_Set_Points" & c)
                Else
                    If c < 52 Then
                        ' Because + binds tighter than &, c + 1 is added before it is appended to
                        ' the key text, so row 40 gives "PP_Set_Points41".
                        .Item(c, 0) = Language("PP_Set_Points" & c + 1)
                    Else
                        If c = 52 Then
                            .Item(c, 0) = Language("PP_Set_Points54")
                        Else
                            .Item(c, 0) = Language("PP_Set_Points" & c + 2)
                        End If
                    End If
                End If
            Next
            'Temprat resume
            .Item(0, 1) = ""
            ' Preserve keeps the slot created above while section 0 is recorded as starting at row
            ' 0.
            ReDim Preserve header_rows(0)
            header_rows(0) = 0
            .Item(1, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Offset)
            .Item(2, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Reminder)
            .Item(3, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Target_Hyst)
            .Item(4, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Heater_Hyst)
            ' The compensation percentage is shown as stored, without the DiffToView conversion
            ' applied to its neighbours.
            .Item(5, 1) = m_objSystemParameters.Temp_Curve.Temp_Comp_Percent 'Compansation
            .Item(6, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Fast_Cool_respond)
            ' The stored number selects the caption, so a Min_Heater of 1 shows the text for key
            ' "PP_Min_Vent_Combo1".
            .Item(7, 1) = Language("PP_Min_Vent_Combo" & m_objSystemParameters.Temp_Curve.Min_Heater)
            .Item(8, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Non_Brood_diff)
            'Radiants
            .Item(9, 1) = ""
            ReDim Preserve header_rows(1)
            header_rows(1) = 9
            .Item(10, 1) = DiffToView(m_objSystemParameters.Rad_Heat.Rad_Diff)
            .Item(11, 1) = DiffToView(m_objSystemParameters.Rad_Heat.High_Rad_Diff)
            .Item(12, 1) = m_objSystemParameters.Rad_Heat.Ignition_Rad_Time
            'Humidity separation
            .Item(13, 1) = ""
            ReDim Preserve header_rows(2)
            header_rows(2) = 13
            .Item(14, 1) = m_objSystemParameters.Humidity.Humidity_Hyst
            ' Yes/no flags are shown by appending the stored value to "PP_Yes_No", so the value
            ' must match an existing key suffix.
            .Item(15, 1) = Language("PP_Yes_No" & m_objSystemParameters.Humidity.Humidity_Below_heat)
            'Fan percent
            .Item(16, 1) = ""
            ReDim Preserve header_rows(3)
            header_rows(3) = 16
            .Item(17, 1) = DiffToView(m_objSystemParameters.Min_Max_Level.Soft_Diff)
            ' Temp_Choice is used as an index into m_listStrInOutAtticText and must lie within
            ' that list.
            .Item(18, 1) = m_listStrInOutAtticText(m_objSystemParameters.Min_Max_Level.Temp_Choice)
            ' This blank row opens the pressure section, recorded as header index 4.
            .Item(19, 1) = ""
            ReDim Preserve header_rows(4)
            header_rows(4) = 19
            .Item(20, 1) = m_objSystemParameters.Pressure.Wind_Gust
            .Item(21, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.Tunnel_press)
            .Item(22, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.TransitionTunnel)
            .Item(23, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSystemParameters.Pressure.SideVent)
            .Item(24, 1) = TempToView(m_objSystemParameters.Pressure.Pressure_Low_Temp)
            .Item(25, 1) = TempToView(m_objSystemParameters.Pressure.Pressure_Hi_Temp)
            .Item(26, 1) = m_objSystemParameters.Pressure.PressEmergencyDelay
            .Item(27, 1) = m_objSystemParameters.Pressure.EmergecyOpen
            .Item(28, 1) = m_objSystemParameters.Pressure.Min_Level_Low_Press
            .Item(29, 1) = m_objSystemParameters.Pressure.Tunnel_Low_Press
            .Item(30, 1) = m_objSystemParameters.Pressure.Press_Produce_Time
            'PP_Vent_level
            ReDim Preserve header_rows(5)
            header_rows(5) = 31
            .Item(31, 1) = ""
            .Item(32, 1) = m_objSystemParameters.Vent_Level.Max_levels
            .Item(33, 1) = m_objSystemParameters.Vent_Level.First_Tunnel_Level
            .Item(34, 1) = m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel
            .Item(35, 1) = DiffToView(m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel)
            .Item(36, 1) = DiffToView(m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel)
            .Item(37, 1) = m_objSystemParameters.Vent_Level.High_Level_Delay
            .Item(38, 1) = m_objSystemParameters.Vent_Level.Low_Level_Delay
            .Item(39, 1) = m_objSystemParameters.Vent_Level.Cycle_Time_Sec
            .Item(40, 1) = m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay
            'inlets
            ReDim Preserve header_rows(6)
            header_rows(6) = 41
            .Item(41, 1) = ""
            .Item(42, 1) = m_objSystemParameters.Curtains.Curtain_Step
            .Item(43, 1) = m_objSystemParameters.Curtains.TR_Curt_Stop_Fan
            .Item(44, 1) = m_objSystemParameters.Curtains.Inlet2_Day
            .Item(45, 1) = m_objSystemParameters.Curtains.Inlet2_Level
            .Item(46, 1) = m_objSystemParameters.Curtains.Inlet2_Calib
            'Inlet cooling
            .Item(47, 1) = ""
            ReDim Preserve header_rows(7)
            header_rows(7) = 47
            .Item(48, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst)
            ' The humidity hysteresis is formatted with exactly one decimal, so 5 shows as 5.0 in
            ' the current culture's format.
            .Item(49, 1) = String.Format("{0:0.0}", m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst)
            ' The flush time is converted by Utilities.FromNumToTime rather than shown as a raw
            ' number.
            .Item(50, 1) = Utilities.FromNumToTime(m_objSystemParameters.Cool_Pad.Cool_Flush_Time)
            .Item(51, 1) = m_objSystemParameters.Cool_Pad.Cool_Flush_Duration
            .Item(52, 1) = m_objSystemParameters.Cool_Pad.Cool_Min_Level
            'Going to foggers
            ReDim Preserve header_rows(8)
            header_rows(8) = 53
            .Item(53, 1) = ""
            .Item(54, 1) = DiffToView(m_objSystemParameters.Foggers.Foog_Temp_Hyst)
            .Item(55, 1) = m_objSystemParameters.Foggers.Foog_Hum_Hyst
            .Item(56, 1) = m_objSystemParameters.Foggers.FoggMinLevel
            .Item(57, 1) = m_objSystemParameters.Foggers.FoggMaxLevel
            'Going to day
            .Item(58, 1) = ""
            ReDim Preserve header_rows(9)
            header_rows(9) = 58
            .Item(59, 1) = m_objSystemParameters.Light.Sunrise
            .Item(60, 1) = m_objSystemParameters.Light.Sunset
            .Item(61, 1) = m_objSystemParameters.Light.Increase_Day
            .Item(62, 1) = m_objSystemParameters.Light.Increase_Cycle
            .Item(63, 1) = m_objSystemParameters.Light.Increase_Time
            .Item(64, 1) = m_objSystemParameters.Light.Increase_Addition
            'Feed_Position
            ReDim Preserve header_rows(10)
            header_rows(10) = 65
            .Item(65, 1) = ""
            ' Both inventory entries are converted to display weight units and then rounded to
            ' whole numbers; only indexes 0 and 1 are read.
            .Item(66, 1) = RoundNumber(WeightToView(m_snlArrayFeedInventory(0)), 0)
            .Item(67, 1) = RoundNumber(WeightToView(m_snlArrayFeedInventory(1)), 0)
            ' ActiveSilo selects the display text from m_strListActiveFeeder and must be a valid
            ' index into it.
            .Item(68, 1) = m_strListActiveFeeder(m_objSystemParameters.ActiveSilo)
            'Emergency
            ReDim Preserve header_rows(11)
            header_rows(11) = 69
            .Item(69, 1) = ""
            .Item(70, 1) = DiffToView(m_objSystemParameters.Emergency.Back_High_Diff)
            .Item(71, 1) = DiffToView(m_objSystemParameters.Emergency.Backup_Low_Diff)
            .Item(72, 1) = m_objSystemParameters.Emergency.MV_Day_1_On
            .Item(73, 1) = m_objSystemParameters.Emergency.MV_Day_1_Off
            .Item(74, 1) = m_objSystemParameters.Emergency.MV_Day_50_On
            .Item(75, 1) = m_objSystemParameters.Emergency.MV_Day_50_Off
            .Item(76, 1) = m_objSystemParameters.Emergency.Fans_Delay
            'Alarm mode
            ReDim Preserve header_rows(12)
            ' The last section header sits at row 77, so header_rows ends with 13 entries covering
            ' indexes 0 through 12.
            header_rows(12) = 77
            .Item(77, 1) = ""
            .Item(78, 1) = Language("PP_Yes_No" & m_objSystemParameters.AlarmMode)
        End With

    End Sub

End Class
