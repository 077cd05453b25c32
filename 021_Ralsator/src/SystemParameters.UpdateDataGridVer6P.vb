' Fills a two-column parameter grid for display: column 0 receives captions looked up through
' Language.Item, and column 1 receives values read from m_objSystemParameters, the feed inventory
' array and lookup lists. Rows are grouped into thirteen sections, and each section opens with a
' header row whose value cell is set to an empty string. The row index of each header is recorded
' in header_rows in order, so header_rows(n) is the row of the n-th section header. Section
' positions are fixed row numbers, so inserting a parameter means shifting every later row and
' every later header_rows entry together.
Option Explicit On
Imports DalnoMex
Imports SolnoLio

Partial Public Class SystemParameters
    Inherits cPlatinumTable
    '/ ///////////////////////////////////////////////////////////
    '        This class handles the system parameters correct display and set/get operations        /
    '            It also handles the array and screen updating                                       /
    '/ ///////////////////////////////////////////////////////////
#Region "Declarations"


#End Region

    ''' <summary>
    ''' Writes captions and values into dg_table row by row, using hard-coded indices 0 to 81. Every
    ''' row that carries a parameter gets its caption in column 0 and its value in column 1. Numeric
    ''' codes that select an option are turned into text, either through a Language.Item key built
    ''' from the code or by indexing a list. Afterwards header_rows lists the header rows 0, 9, 13,
    ''' 16, 19, 31, 41, 50, 56, 61, 68, 72 and 80.
    ''' </summary>
    Private Sub UpdateDataGridVer6P(ByRef dg_table As datagridTable)

        Dim i, k As Integer
        Dim Index() As Integer
        Dim Storage() As String
        Dim TableData As datagridTable

        k = 0 '' First Col index is 0
        '' Here we order the 5 basic columns of our table
        Index = New Integer() {0, 1, 2, 3, 4}
        Storage = New String() {"caption", "val", "name", "row", "format"}

        TableData = dg_table

        ' Shrinks header_rows to a single element before anything else runs, so header indices
        ' from an earlier call do not remain after this fill.
        ReDim header_rows(0)
        ' Seeds column 0 of every row from 0 to m_intTableTotalRows - 1 with a numbered caption,
        ' for example key "PP_Set_Points5" for row 5. Rows 0 to 81 are overwritten further down,
        ' so only rows past 81 keep these captions.
        For i = 0 To m_intTableTotalRows - 1
            TableData.Value(i, 0) = Language.Item("PP_Set_Points" & i)
        Next

        ' Header rows carry no value, so their value cell is cleared.
        TableData.Value(0, 1) = ""

        ' The Preserve keeps the element size as it is, and header_rows(0) then records row 0 as
        ' the first section header. Each later section grows the array by exactly one element
        ' before storing its header row.
        ReDim Preserve header_rows(0)
        header_rows(0) = 0
        '' Intolerant and tolerant temperatures
        '' UPDATED ON VARIABLE CHANGE !
        TableData.Value(0, 0) = Language.Item("Sys_Param_Temp_Curve_Header")
        TableData.Value(1, 0) = Language.Item("Sys_TempCurve_Struct.Offset")
        ' Values in this section go through DiffToView before display, except row 5, which writes
        ' Temp_Comp_Percent unconverted, and row 7, which shows a caption chosen by code.
        TableData.Value(1, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Offset)

        TableData.Value(2, 0) = Language.Item("Sys_TempCurve_Struct.Reminder")
        TableData.Value(2, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Reminder)

        TableData.Value(3, 0) = Language.Item("Sys_TempCurve_Struct.Target_Hyst")
        TableData.Value(3, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Target_Hyst)

        TableData.Value(4, 0) = Language.Item("Sys_TempCurve_Struct.Heater_Hyst")
        TableData.Value(4, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Heater_Hyst)

        TableData.Value(5, 0) = Language.Item("Sys_TempCurve_Struct.Temp_Comp_Percent")
        TableData.Value(5, 1) = m_objSystemParameters.Temp_Curve.Temp_Comp_Percent

        TableData.Value(6, 0) = Language.Item("Sys_TempCurve_Struct.Fast_Cool_respond")
        TableData.Value(6, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Fast_Cool_respond)

        TableData.Value(7, 0) = Language.Item("Sys_TempCurve_Struct.Min_Heater")
        ' Min_Heater is a code that is appended to a caption key, so a value of 2 displays the
        ' text stored under "PP_Min_Vent_Combo2". A code with no matching key shows whatever
        ' Language.Item returns for a missing key.
        TableData.Value(7, 1) = Language.Item("PP_Min_Vent_Combo" & CStr(m_objSystemParameters.Temp_Curve.Min_Heater))

        TableData.Value(8, 0) = Language.Item("Sys_TempCurve_Struct.Non_Brood_diff")
        TableData.Value(8, 1) = DiffToView(m_objSystemParameters.Temp_Curve.Non_Brood_diff)

        TableData.Value(9, 1) = ""

        ReDim Preserve header_rows(1)
        ' Radiant heater section starts at row 9, immediately after the eight temperature curve
        ' rows 1 to 8.
        header_rows(1) = 9
        '' Radiant heaters
        TableData.Value(9, 0) = Language.Item("Sys_Param_Radiant_Header")

        TableData.Value(10, 0) = Language.Item("Sys_RadiantHeaters_Struct.Rad_Diff")
        TableData.Value(10, 1) = DiffToView(m_objSystemParameters.Rad_Heat.Rad_Diff)

        TableData.Value(11, 0) = Language.Item("Sys_RadiantHeaters_Struct.High_Rad_Diff")
        TableData.Value(11, 1) = DiffToView(m_objSystemParameters.Rad_Heat.High_Rad_Diff)

        TableData.Value(12, 0) = Language.Item("Sys_RadiantHeaters_Struct.Ignition_Rad_Time")
        ' Ignition_Rad_Time is written as stored, with no unit conversion.
        TableData.Value(12, 1) = m_objSystemParameters.Rad_Heat.Ignition_Rad_Time

        TableData.Value(13, 1) = ""

        ReDim Preserve header_rows(2)
        ' Humidity section header at row 13. It holds only two parameters, rows 14 and 15.
        header_rows(2) = 13
        '' Added Humidity Menu To Toshiba HMI 18/12/06

        TableData.Value(13, 0) = Language.Item("Sys_Param_Humidity_Header")

        TableData.Value(14, 0) = Language.Item("Sys_Humidity_struct.Humidity_Hyst")
        TableData.Value(14, 1) = m_objSystemParameters.Humidity.Humidity_Hyst

        TableData.Value(15, 0) = Language.Item("Sys_Humidity_struct.Humidity_Below_heat")
        ' The & operator turns the numeric flag into text, so a value of 1 selects key
        ' "PP_Yes_No1". The same yes/no pattern is used on rows 21, 22 and 81.
        TableData.Value(15, 1) = Language.Item("PP_Yes_No" & m_objSystemParameters.Humidity.Humidity_Below_heat)

        TableData.Value(16, 1) = ""

        ReDim Preserve header_rows(3)
        ' Soft/hard level section header at row 16.
        header_rows(3) = 16
        '' soft/ hard level
        TableData.Value(16, 0) = Language.Item("Sys_Param_Soft_Level_Header")
        TableData.Value(17, 0) = Language.Item("Sys_MinMaxLevel_Struct.Soft_Diff")
        TableData.Value(17, 1) = DiffToView(m_objSystemParameters.Min_Max_Level.Soft_Diff)

        TableData.Value(18, 0) = Language.Item("Sys_MinMaxLevel_Struct.Temp_Choice")
        ' Temp_Choice is used directly as an index into m_listStrInOutAtticText. It must therefore
        ' lie between 0 and the list's last index for the lookup to succeed.
        TableData.Value(18, 1) = m_listStrInOutAtticText(m_objSystemParameters.Min_Max_Level.Temp_Choice)

        TableData.Value(19, 1) = ""

        ReDim Preserve header_rows(4)
        ' Pressure section header at row 19. It is followed by eleven parameter rows, 20 to 30,
        ' the largest section in the grid.
        header_rows(4) = 19
        '' pressure and TRC
        TableData.Value(19, 0) = Language.Item("Sys_Param_Pressuer_Header")
        TableData.Value(20, 0) = Language.Item("Sys_StaticPressure_Struct.Wind_Gust")
        TableData.Value(20, 1) = m_objSystemParameters.Pressure.Wind_Gust

        TableData.Value(21, 0) = Language.Item("Sys_StaticPressure_Struct.Tunnel_press")
        TableData.Value(21, 1) = Language.Item("PP_Yes_No" & m_objSystemParameters.Pressure.Tunnel_press)

        TableData.Value(22, 0) = Language.Item("Sys_StaticPressure_Struct.TransitionTunnel")
        TableData.Value(22, 1) = Language.Item("PP_Yes_No" & m_objSystemParameters.Pressure.TransitionTunnel)

        TableData.Value(23, 0) = Language.Item("Sys_StaticPressure_Struct.SideVent")
        ' SideVent selects its caption from a key family separate from the one Min_Heater uses on
        ' row 7, even though both build the key by concatenating the code.
        TableData.Value(23, 1) = Language.Item("PP_Min_Vent_Press_Combo" & m_objSystemParameters.Pressure.SideVent)
        TableData.Value(24, 0) = Language.Item("Sys_StaticPressure_Struct.Pressure_Low_Temp")
        ' The stored value is converted to Single and then passed to TempToView with False. Rows
        ' 130 and 201 use the same call pattern.
        TableData.Value(24, 1) = TempToView(CSng(m_objSystemParameters.Pressure.Pressure_Low_Temp), False)

        TableData.Value(25, 0) = Language.Item("Sys_StaticPressure_Struct.Pressure_Hi_Temp")
        TableData.Value(25, 1) = TempToView(CSng(m_objSystemParameters.Pressure.Pressure_Hi_Temp), False)

        TableData.Value(26, 0) = Language.Item("Sys_StaticPressure_Struct.PressEmergencyDelay")
        TableData.Value(26, 1) = m_objSystemParameters.Pressure.PressEmergencyDelay

        TableData.Value(27, 0) = Language.Item("Sys_StaticPressure_Struct.EmergecyOpen")
        TableData.Value(27, 1) = m_objSystemParameters.Pressure.EmergecyOpen


        TableData.Value(28, 0) = Language.Item("Sys_StaticPressure_Struct.Min_Level_Low_Press")
        TableData.Value(28, 1) = m_objSystemParameters.Pressure.Min_Level_Low_Press

        TableData.Value(29, 0) = Language.Item("Sys_StaticPressure_Struct.Tunnel_Low_Press")
        TableData.Value(29, 1) = m_objSystemParameters.Pressure.Tunnel_Low_Press
        TableData.Value(30, 0) = Language.Item("Sys_StaticPressure_Struct.Press_Produce_Time")
        TableData.Value(30, 1) = m_objSystemParameters.Pressure.Press_Produce_Time


        ReDim Preserve header_rows(5)
        ' In this section and the ones after it, header_rows is updated before the header cells
        ' are written. The result is the same as the earlier order, because both only touch row
        ' 31.
        header_rows(5) = 31
        TableData.Value(31, 1) = ""
        '' Vent Levels
        TableData.Value(31, 0) = Language.Item("Sys_Param_Vent_Level_Header")
        TableData.Value(32, 0) = Language.Item("Sys_VentLevels_Struct.Max_levels")
        TableData.Value(32, 1) = m_objSystemParameters.Vent_Level.Max_levels

        TableData.Value(33, 0) = Language.Item("Sys_VentLevels_Struct.First_Tunnel_Level")
        TableData.Value(33, 1) = m_objSystemParameters.Vent_Level.First_Tunnel_Level

        TableData.Value(34, 0) = Language.Item("Sys_VentLevels_Struct.Max_Fan_To_Tunnel")
        TableData.Value(34, 1) = m_objSystemParameters.Vent_Level.Max_Fan_To_Tunnel

        TableData.Value(35, 0) = Language.Item("Sys_VentLevels_Struct.Diff_To_Exit_Tunnel")
        ' Rows 35 and 36 are the only vent-level rows that go through DiffToView. Rows 32 to 34
        ' and 37 to 40 are written as stored.
        TableData.Value(35, 1) = DiffToView(m_objSystemParameters.Vent_Level.Diff_To_Exit_Tunnel)
        TableData.Value(36, 0) = Language.Item("Sys_VentLevels_Struct.T_Out_To_Exit_Tunnel")
        TableData.Value(36, 1) = DiffToView(m_objSystemParameters.Vent_Level.T_Out_To_Exit_Tunnel)

        TableData.Value(37, 0) = Language.Item("Sys_VentLevels_Struct.High_Level_Delay")
        TableData.Value(37, 1) = m_objSystemParameters.Vent_Level.High_Level_Delay

        TableData.Value(38, 0) = Language.Item("Sys_VentLevels_Struct.Low_Level_Delay")
        TableData.Value(38, 1) = m_objSystemParameters.Vent_Level.Low_Level_Delay
        TableData.Value(39, 0) = Language.Item("Sys_VentLevels_Struct.Cycle_Time_Sec")
        TableData.Value(39, 1) = m_objSystemParameters.Vent_Level.Cycle_Time_Sec
        TableData.Value(40, 0) = Language.Item("Sys_VentLevels_Struct.Tunnel_Exit_Delay")
        TableData.Value(40, 1) = m_objSystemParameters.Vent_Level.Tunnel_Exit_Delay

        ReDim Preserve header_rows(6)
        ' Curtains section header at row 41, directly after the last vent-level row, 40.
        header_rows(6) = 41
        TableData.Value(41, 1) = ""
        '' Curtains setups
        TableData.Value(41, 0) = Language.Item("Sys_Param_Curtains_Header")
        TableData.Value(42, 0) = Language.Item("Sys_CurtainsSetup_Struct.Curtain_Step")
        TableData.Value(42, 1) = m_objSystemParameters.Curtains.Curtain_Step

        TableData.Value(43, 0) = Language.Item("Sys_CurtainsSetup_Struct.TR_Curt_Stop_Fan")
        TableData.Value(43, 1) = m_objSystemParameters.Curtains.TR_Curt_Stop_Fan

        TableData.Value(44, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Day")
        TableData.Value(44, 1) = m_objSystemParameters.Curtains.Inlet2_Day

        TableData.Value(45, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Level")
        TableData.Value(45, 1) = m_objSystemParameters.Curtains.Inlet2_Level

        TableData.Value(46, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Day")
        TableData.Value(46, 1) = m_objSystemParameters.Curtains.Attic_To_Day

        TableData.Value(47, 0) = Language.Item("Sys_CurtainsSetup_Struct.Attic_To_Level")
        TableData.Value(47, 1) = m_objSystemParameters.Curtains.Attic_To_Level

        TableData.Value(48, 0) = Language.Item("Sys_CurtainsSetup_Struct.TemperatureToDisableAttic")
        ' Only the curtains row for TemperatureToDisableAttic is converted for display; the other
        ' seven curtain values appear as stored.
        TableData.Value(48, 1) = TempToView(CSng(m_objSystemParameters.Curtains.TemperatureToDisableAttic), False)

        TableData.Value(49, 0) = Language.Item("Sys_CurtainsSetup_Struct.Inlet2_Calib")
        TableData.Value(49, 1) = m_objSystemParameters.Curtains.Inlet2_Calib


        TableData.Value(50, 1) = ""
        ReDim Preserve header_rows(7)
        ' Cool pad section header at row 50.
        header_rows(7) = 50
        '' Cool pad setup
        TableData.Value(50, 0) = Language.Item("Sys_Param_Cool_Pad_Header")

        TableData.Value(51, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Temp_Hyst")
        TableData.Value(51, 1) = DiffToView(m_objSystemParameters.Cool_Pad.Cool_Temp_Hyst)

        TableData.Value(52, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Hum_Hyst")
        ' Formats the humidity hysteresis with exactly one decimal place, so 5 shows as "5.0" and
        ' 4.26 shows as "4.3". The decimal separator follows the current culture.
        TableData.Value(52, 1) = String.Format("{0:0.0}", m_objSystemParameters.Cool_Pad.Cool_Hum_Hyst)

        TableData.Value(53, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Flush_Time")
        ' Cool_Flush_Time is shown as the text returned by Utilities.FromNumToTime rather than as
        ' the raw number.
        TableData.Value(53, 1) = Utilities.FromNumToTime(m_objSystemParameters.Cool_Pad.Cool_Flush_Time)

        TableData.Value(54, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Flush_Duration")
        TableData.Value(54, 1) = m_objSystemParameters.Cool_Pad.Cool_Flush_Duration

        TableData.Value(55, 0) = Language.Item("Sys_CoolPad_Struct.Cool_Min_Level")
        TableData.Value(55, 1) = m_objSystemParameters.Cool_Pad.Cool_Min_Level

        ReDim Preserve header_rows(8)
        ' Foggers section header at row 56.
        header_rows(8) = 56
        TableData.Value(56, 1) = ""
        '' Foggers setups
        TableData.Value(56, 0) = Language.Item("Sys_Param_Foggers_Header")

        TableData.Value(57, 0) = Language.Item("Sys_Foggers_Struct.Foog_Temp_Hyst")
        TableData.Value(57, 1) = DiffToView(m_objSystemParameters.Foggers.Foog_Temp_Hyst)

        TableData.Value(58, 0) = Language.Item("Sys_Foggers_Struct.Foog_Hum_Hyst")
        ' Unlike row 52 for the cool pad, the fogger humidity hysteresis is written without a
        ' fixed-decimal format.
        TableData.Value(58, 1) = m_objSystemParameters.Foggers.Foog_Hum_Hyst

        TableData.Value(59, 0) = Language.Item("Sys_Foggers_Struct.FoggMinLevel")
        TableData.Value(59, 1) = m_objSystemParameters.Foggers.FoggMinLevel

        TableData.Value(60, 0) = Language.Item("Sys_Foggers_Struct.FoggMaxLevel")
        TableData.Value(60, 1) = m_objSystemParameters.Foggers.FoggMaxLevel

        TableData.Value(61, 1) = ""
        ReDim Preserve header_rows(9)
        ' Lights section header at row 61.
        header_rows(9) = 61
        ''Light Increase Struct
        TableData.Value(61, 0) = Language.Item("Sys_Param_Lights_Header")

        TableData.Value(62, 0) = Language.Item("Sys_Light_Struct.Sunrise")
        TableData.Value(62, 1) = m_objSystemParameters.Light.Sunrise

        TableData.Value(63, 0) = Language.Item("Sys_Light_Struct.Sunset")
        TableData.Value(63, 1) = m_objSystemParameters.Light.Sunset

        TableData.Value(64, 0) = Language.Item("Sys_Light_Struct.SpikeDay")
        ' The caption keys use "Spike" names while the values come from the Increase_ fields.
        ' Renaming either side does not change the other, so the pairing on rows 64 to 67 must be
        ' kept by hand.
        TableData.Value(64, 1) = m_objSystemParameters.Light.Increase_Day

        TableData.Value(65, 0) = Language.Item("Sys_Light_Struct.SpikeCycle")
        TableData.Value(65, 1) = m_objSystemParameters.Light.Increase_Cycle

        TableData.Value(66, 0) = Language.Item("Sys_Light_Struct.SpikeTime")
        TableData.Value(66, 1) = m_objSystemParameters.Light.Increase_Time

        TableData.Value(67, 0) = Language.Item("Sys_Light_Struct.SpikeAdd")
        TableData.Value(67, 1) = m_objSystemParameters.Light.Increase_Addition


        ReDim Preserve header_rows(10)
        ' Feed section header at row 68.
        header_rows(10) = 68
        TableData.Value(68, 1) = ""
        '' Feed
        TableData.Value(68, 0) = Language.Item("Sys_Param_Feed_Header")

        ' One caption template serves both bins. Its "#" is replaced with "1" here and with "2" on
        ' row 70. The value below takes element 0 of m_snlArrayFeedInventory, converts it with
        ' WeightToView using False, and rounds it to zero decimals with RoundNumber.
        TableData.Value(69, 0) = Language.Item("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", "1")
        '' In Kg per population
        TableData.Value(69, 1) = RoundNumber(WeightToView(m_snlArrayFeedInventory(0), False), 0)

        TableData.Value(70, 0) = Language.Item("Sys_FeedInv_Struct.Total_Feed_In_Bin").ToString.Replace("#", "2")
        ' Bin 2 reads element 1 of the inventory array, so that array needs at least two elements.
        TableData.Value(70, 1) = RoundNumber(WeightToView(m_snlArrayFeedInventory(1), False), 0)


        TableData.Value(71, 0) = Language.Item("Sys_FeedInv_Struct.Active_Silo")
        ' ActiveSilo indexes m_strListActiveFeeder directly, and must fall within that list's
        ' bounds.
        TableData.Value(71, 1) = m_strListActiveFeeder(m_objSystemParameters.ActiveSilo)

        ReDim Preserve header_rows(11)
        ' Emergency section header at row 72. It is followed by seven rows, 73 to 79.
        header_rows(11) = 72
        TableData.Value(72, 1) = ""
        '' Emergency Setup
        TableData.Value(72, 0) = Language.Item("Sys_Param_Emergency_Header")
        TableData.Value(73, 0) = Language.Item("Sys_EmergencySet_Struct.Back_High_Diff")
        ' The two backup differentials go through DiffToView. The day 1 and day 50 on/off values
        ' and Fans_Delay below are written as stored.
        TableData.Value(73, 1) = DiffToView(m_objSystemParameters.Emergency.Back_High_Diff)
        TableData.Value(74, 0) = Language.Item("Sys_EmergencySet_Struct.Backup_Low_Diff")
        TableData.Value(74, 1) = DiffToView(m_objSystemParameters.Emergency.Backup_Low_Diff)
        TableData.Value(75, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_1_On")
        TableData.Value(75, 1) = m_objSystemParameters.Emergency.MV_Day_1_On
        TableData.Value(76, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_1_Off")
        TableData.Value(76, 1) = m_objSystemParameters.Emergency.MV_Day_1_Off
        TableData.Value(77, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_50_On")
        TableData.Value(77, 1) = m_objSystemParameters.Emergency.MV_Day_50_On
        TableData.Value(78, 0) = Language.Item("Sys_EmergencySet_Struct.MV_Day_50_Off")
        TableData.Value(78, 1) = m_objSystemParameters.Emergency.MV_Day_50_Off
        TableData.Value(79, 0) = Language.Item("Sys_EmergencySet_Struct.Fans_Delay")
        TableData.Value(79, 1) = m_objSystemParameters.Emergency.Fans_Delay

        ReDim Preserve header_rows(12)
        ' Alarm section header at row 80, the last of the thirteen header_rows entries.
        header_rows(12) = 80
        TableData.Value(80, 1) = ""
        '' LCD Advanced Alarm Definition
        '' In im300 there is room to select in admin window amond two alarm setups !! (Advanced/Classic)
        TableData.Value(80, 0) = Language.Item("Sys_Param_Alarm_Header")
        TableData.Value(81, 0) = Language.Item("Sys_Alarm_Setting_Struct.Advanced")
        ' AlarmMode is converted with CStr and appended to the yes/no key. Row 81 is the highest
        ' row this method writes, so the table needs at least 82 rows.
        TableData.Value(81, 1) = Language.Item("PP_Yes_No" & CStr(m_objSystemParameters.AlarmMode))
    End Sub
End Class
