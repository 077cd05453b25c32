' Declares Public system-setting structures, one per region, with each region labelled by a cls
' file name. In every structure the Byte fields come first, then Short, then Single. Every
' structure except Sys_MinVent_Struct has an even number of Byte fields, and a Dummy or dum Byte
' completes that count where the named Bytes are odd.
#Region "clsCoolPad.vb"
Public Structure Sys_CoolPad_Struct
    Public Cool_Flush_Duration As Byte
    Public Cool_Min_Level As Byte
    Public Cool_Flush_Time As Short
    Public Cool_Temp_Hyst As Single
    Public Cool_Hum_Hyst As Single
    Public Cool_PadDiff As Single
End Structure


#End Region

#Region "clsEmergencySetting.vb"

''' <summary>
''' Fans_Delay plus Dummy make two Bytes ahead of the four MV Shorts and the two Single diff values.
''' </summary>
Public Structure Sys_EmergencySet_Struct
    Public Fans_Delay As Byte
    Public Dummy As Byte
    Public MV_Day_1_On As Short
    Public MV_Day_1_Off As Short
    Public MV_Day_50_On As Short
    Public MV_Day_50_Off As Short
    Public Backup_Low_Diff As Single
    Public Back_High_Diff As Single
End Structure

#End Region

#Region "clsFeederAndDrinkers.vb"

Public Structure Sys_FeedersAndDrinkers_Struct
    Public feed_of_line As Byte
    Public feeder_time As Byte
    Public drinker_time As Byte
    Public feed_line_time As Byte
    Public adjust_time As Short
End Structure

#End Region

#Region "clsFoggers.vb"

Public Structure Sys_Foggers_Struct
    Public FoggMinLevel As Byte
    Public FoggMaxLevel As Byte
    Public Foog_Temp_Hyst As Single
    Public Foog_Hum_Hyst As Single
End Structure

#End Region

#Region "clsHumidity.vb"

Public Structure Sys_Humidity_struct
    Public Humidity_Hyst As Byte
    Public Humidity_Below_heat As Byte
End Structure

#End Region

#Region "clsLight.vb"

''' <summary>
''' Three named Bytes plus Dummy make four Bytes before the three Increase Shorts.
''' </summary>
Public Structure Sys_Light_Struct
    Public Sunrise As Byte
    Public Sunset As Byte
    Public Increase_Addition As Byte
    Public Dummy As Byte
    Public Increase_Day As Short
    Public Increase_Cycle As Short
    Public Increase_Time As Short
End Structure
#End Region

#Region "clsMinMaxLevel.vb"

''' <summary>
''' dum pairs with Temp_Choice, so Soft_Diff follows two Bytes.
''' </summary>
Public Structure Sys_MinMaxLevel_Struct
    Public Temp_Choice As Byte
    Public dum As Byte
    Public Soft_Diff As Single
End Structure

#End Region

#Region "clsMinVent.vb"

''' <summary>
''' The only structure here with a single Byte and no Dummy.
''' </summary>
Public Structure Sys_MinVent_Struct
    Public Curtain As Byte
End Structure

#End Region

#Region "clsRadiantHeaters.vb"

Public Structure Sys_RadiantHeaters_Struct
    Public Ignition_Rad_Time As Byte
    Public Dummy As Byte
    Public Rad_Diff As Single
    Public High_Rad_Diff As Single
End Structure

#End Region

#Region "clsStirFan.vb"

Public Structure Sys_StirFan_Struct
    Public StirFlag As Byte
    Public Dummy As Byte
    Public Stir_Dev As Short
    Public stir_Duration As Short
End Structure

#End Region

#Region "clsTempCurve.vb"

''' <summary>
''' Three named Bytes plus Dummy, then six Singles from Offset to Non_Brood_diff.
''' </summary>
Public Structure Sys_TempCurve_Struct
    Public Min_Tun_Fan_On As Byte
    Public Min_Heater As Byte
    Public Temp_Comp_Percent As Byte
    Public Dummy As Byte
    Public Offset As Single
    Public Reminder As Single
    Public Target_Hyst As Single
    Public Heater_Hyst As Single
    Public Fast_Cool_respond As Single
    Public Non_Brood_diff As Single
End Structure

#End Region

#Region "clsVentLevelsCalibration.vb"

''' <summary>
''' Three named Bytes plus Dummy, then four Shorts from High_Level_Delay to Tunnel_Exit_Delay, then
''' two Singles.
''' </summary>
Public Structure Sys_VentLevels_Struct
    Public Max_levels As Byte
    Public First_Tunnel_Level As Byte
    Public Max_Fan_To_Tunnel As Byte
    Public Dummy As Byte
    Public High_Level_Delay As Short
    Public Low_Level_Delay As Short
    Public Cycle_Time_Sec As Short
    Public Tunnel_Exit_Delay As Short
    Public Diff_To_Exit_Tunnel As Single
    Public T_Out_To_Exit_Tunnel As Single
End Structure

#End Region
