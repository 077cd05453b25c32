' Fills a two-column settings grid for the system parameters screen. Column 0 gets localized row
' labels, and column 1 gets the current values read from m_objSystemParameters and a few feed
' fields. Values are turned into display text in several ways: temperature differences through
' DiffToView, weights through WeightToView and RoundNumber, times through FromNumToTime, and coded
' values through Language keys built from the value. header_rows is rebuilt alongside the cells
' and records the grid row where each section starts; those rows get an empty value cell. Each row
' index is hard-coded, so adding or moving a parameter means shifting every later row and header
' index.
Partial Public Class SystemParameters

    Inherits SolnoLio.cPlatinumTable

    Private Sub UpdateDataGridVer5S(ByRef dg_table As DalnoMex.datagridTable)

        Dim intCounter As Integer

        With dg_table

            ' Clears any header indexes left from an earlier fill; each section below then grows
            ' the array by one with ReDim Preserve, so it ends with 13 entries.
            ReDim header_rows(0)

            For intCounter = 0 To m_intTableTotalRows - 1
                ' Labels come from keys built from the row index, so row 4 reads
                ' "PP_S_Set_Points4". Labels are written only below m_intTableTotalRows, while
                ' value cells are written for rows 0 through 65 regardless of that count.
                .Cell(intCounter, 0) = Language("PP_S_Set_Points" & intCounter)
            Next intCounter

            '0
            '1
            ReDim Preserve header_rows(0)
            ' header_rows(n) holds the grid row of section n's header. Here section 0 starts at
            ' row 0, and its value cell is left blank.
            header_rows(0) = 0
            .Cell(0, 1) = ""
            ' DiffToView converts a stored temperature difference into the displayed form.
            .Cell(1, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Offset)
            .Cell(2, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Reminder)
            '2
            ReDim Preserve header_rows(1)
            header_rows(1) = 3
            .Cell(3, 1) = ""
            .Cell(4, 1) = m_objSystemParameters.Pressure.Wind_Gust
            ' Coded values pick their text by appending the number to a key prefix, so a
            ' Tunnel_press of 1 looks up "PP_Yes_No1".
            .Cell(5, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.Tunnel_press)
            .Cell(6, 1) = Language("PP_Yes_No" & m_objSystemParameters.Pressure.TransitionTunnel)
            .Cell(7, 1) = Language("PP_Min_Vent_Press_Combo" & m_objSystemParameters.Pressure.SideVent)
            .Cell(8, 1) = m_objSystemParameters.Pressure.PressEmergencyDelay
            .Cell(9, 1) = m_objSystemParameters.Pressure.EmergecyOpen
            .Cell(10, 1) = m_objSystemParameters.Pressure.STD_MinTunLevel
            .Cell(11, 1) = m_objSystemParameters.Pressure.TR_Start_Fan
            .Cell(12, 1) = Language("PP_Slow_Fast" & m_objSystemParameters.Pressure.Motor)
            .Cell(13, 1) = m_objSystemParameters.Pressure.Press_Produce_Time
            '3
            ReDim Preserve header_rows(2)
            header_rows(2) = 14
            .Cell(14, 1) = ""
            ' Curtain is read as a bit mask, one row per bit for bits 0 to 4. Masking and dividing
            ' by the bit's value gives 0 or 1. For example, Curtain = 5 (binary 101) gives 1 on
            ' rows 15 and 17 and 0 on rows 16, 18 and 19. Bit 0 needs no division.
            .Cell(15, 1) = Language("PP_Yes_No" & (m_objSystemParameters.Min_Vent.Curtain And 1S))
            .Cell(16, 1) = Language("PP_Yes_No" & (m_objSystemParameters.Min_Vent.Curtain And 2S) / 2)
            .Cell(17, 1) = Language("PP_Yes_No" & (m_objSystemParameters.Min_Vent.Curtain And 4S) / 4)
            .Cell(18, 1) = Language("PP_Yes_No" & (m_objSystemParameters.Min_Vent.Curtain And 8S) / 8)
            .Cell(19, 1) = Language("PP_Yes_No" & (m_objSystemParameters.Min_Vent.Curtain And 16S) / 16)

            '4  
            ReDim Preserve header_rows(3)
            header_rows(3) = 20
            .Cell(20, 1) = ""
            .Cell(21, 1) = m_objSystemParameters.Temp_Curve.Min_Tun_Fan_On
            .Cell(22, 1) = m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay
            .Cell(23, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Non_Brood_diff)
            '5
            ReDim Preserve header_rows(4)
            header_rows(4) = 24
            .Cell(24, 1) = ""
            .Cell(25, 1) = m_objSystemParameters.Stir_Fan.Stir_Dev
            .Cell(26, 1) = m_objSystemParameters.Stir_Fan.stir_Duration
            .Cell(27, 1) = Language("PP_Stop_Cont" & m_objSystemParameters.Stir_Fan.StirFlag)

            '6  
            ReDim Preserve header_rows(5)
            header_rows(5) = 28
            .Cell(28, 1) = ""
            .Cell(29, 1) = DiffToView(m_objSystemParameters.Rad_Heat.High_Rad_Diff)
            .Cell(30, 1) = m_objSystemParameters.Rad_Heat.Ignition_Rad_Time
            '7

            ReDim Preserve header_rows(6)
            header_rows(6) = 31
            .Cell(31, 1) = ""
            .Cell(32, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst)
            .Cell(33, 1) = m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst
            ' The stored flush time goes through FromNumToTime to be shown as a time of day
            ' instead of a raw number.
            .Cell(34, 1) = DalnoMex.Utilities.FromNumToTime(m_objSystemParameters.Cool_Pad.Cool_Flush_Time)
            .Cell(35, 1) = m_objSystemParameters.Cool_Pad.Cool_Flush_Duration

            '8

            ReDim Preserve header_rows(7)
            header_rows(7) = 36
            .Cell(36, 1) = ""
            .Cell(37, 1) = m_objSystemParameters.Curtains.Step_Size
            .Cell(38, 1) = m_objSystemParameters.Curtains.Curtain_Step
            .Cell(39, 1) = m_objSystemParameters.Curtains.Stage_Delay
            .Cell(40, 1) = m_objSystemParameters.Curtains.TR_Curt_Stop_Fan
            .Cell(41, 1) = m_objSystemParameters.Curtains.Curt_Stop_Fan
            .Cell(42, 1) = Language("PP_Yes_No" & m_objSystemParameters.Curtains.CurtRelayLock)

            '9 
            ReDim Preserve header_rows(8)
            header_rows(8) = 43
            .Cell(43, 1) = ""
            .Cell(44, 1) = m_objSystemParameters.Humidity.Humidity_Hyst

            '10
            ReDim Preserve header_rows(9)
            header_rows(9) = 45
            .Cell(45, 1) = ""
            .Cell(46, 1) = m_objSystemParameters.Light.Sunrise
            .Cell(47, 1) = m_objSystemParameters.Light.Sunset
            .Cell(48, 1) = m_objSystemParameters.Light.Increase_Day
            .Cell(49, 1) = m_objSystemParameters.Light.Increase_Cycle
            .Cell(50, 1) = m_objSystemParameters.Light.Increase_Time
            .Cell(51, 1) = m_objSystemParameters.Light.Increase_Addition

            '11
            '12
            ReDim Preserve header_rows(10)
            header_rows(10) = 52
            .Cell(52, 1) = ""
            ' The first two inventory entries are converted with WeightToView, passing False, and
            ' rounded to whole numbers before display.
            .Cell(53, 1) = RoundNumber(WeightToView(m_snlArrayFeedInventory(0), False), 0)
            .Cell(54, 1) = RoundNumber(WeightToView(m_snlArrayFeedInventory(1), False), 0)
            ' ActiveSilo is used directly as an index into m_strListActiveFeeder, so its value
            ' must fall inside that list.
            .Cell(55, 1) = m_strListActiveFeeder(m_objSystemParameters.ActiveSilo)
            '13
            ReDim Preserve header_rows(11)
            header_rows(11) = 56
            .Cell(56, 1) = ""
            .Cell(57, 1) = DiffToView(m_objSystemParameters.Emergency.Back_High_Diff)
            .Cell(58, 1) = DiffToView(m_objSystemParameters.Emergency.Backup_Low_Diff)
            .Cell(59, 1) = m_objSystemParameters.Emergency.MV_Day_1_On
            .Cell(60, 1) = m_objSystemParameters.Emergency.MV_Day_1_Off
            .Cell(61, 1) = m_objSystemParameters.Emergency.MV_Day_50_On
            .Cell(62, 1) = m_objSystemParameters.Emergency.MV_Day_50_Off
            .Cell(63, 1) = m_objSystemParameters.Emergency.Fans_Delay

            '14
            ReDim Preserve header_rows(12)
            ' This is the last section header. The alarm mode on row 65 is the highest row this
            ' method writes.
            header_rows(12) = 64
            .Cell(64, 1) = ""
            .Cell(65, 1) = Language("PP_Yes_No" & m_objSystemParameters.AlarmMode)
        End With

    End Sub

End Class
