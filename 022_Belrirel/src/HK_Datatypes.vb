''' <summary>
''' Shared data types: integer enums that name light dimmers, history columns, scale devices and
''' vent kinds, plus many flat structures of Byte, Int16, UInt16 and Single fields for settings and
''' readings. Every structure here holds only fields, with no methods or constructors, so each is
''' copied by value on assignment and starts with all fields zero. Where Byte fields come before
''' wider ones, their count is even, with a Dummy member filling the gap where needed. A conversion
''' delegate over Object and a table factory interface complete the set.
''' </summary>
Public Enum LightDimmer As Integer
    ''' <summary>
    ''' Numbering starts at 5, so LightDimmer1 through LightDimmer4 cast to 5 through 8. Each
    ''' AnalogOutput name below shares one of these values, for example AnalogOutput9 equals 8, so a
    ''' comparison can't tell the two names for one value apart.
    ''' </summary>
    LightDimmer1 = 5
    LightDimmer2 = 6
    LightDimmer3 = 7
    LightDimmer4 = 8
    ''' <summary>
    ''' The names FarmNet's main screen uses for the dimmers of light relays 1 and 2 and on.
    ''' </summary>
    AnalogOutput6 = LightDimmer1
    AnalogOutput7 = LightDimmer2
    AnalogOutput8 = LightDimmer3
    AnalogOutput9 = LightDimmer4
End Enum

'Original PC caption: Feed History
Public Enum HISTORY_VIEW_ITEMS_GROUP As Integer
    ''' <summary>
    ''' Values leave gaps and are not in listing order: NUMBER is 0, TEMPERATURE 2, DAY and TIME 10
    ''' and 11, HUMIDITY through CO2 12 to 16, so casting 1 or any of 3 to 9 gives an unnamed value.
    ''' </summary>
    NUMBER = 0
    DAY = 10
    TIME = 11
    ''' <summary>
    ''' Sorted by value, as Enum.GetValues returns them, TEMPERATURE comes second, right after
    ''' NUMBER, though it is listed fourth.
    ''' </summary>
    TEMPERATURE = 2
    HUMIDITY = 12
    WATER = 13
    FEED = 14
    WIND_SPEED = 15
    CO2 = 16
End Enum

'Serial communication BD_ID for virtual module
' BD_Temp_PC ,BD_Humidity_PC Sysleds from the above
Public Structure WeatherStation_Struct
    ''' <summary>
    ''' Eight Int16 readings come first and the two Byte fields last.
    ''' </summary>
    Dim temp As Int16 ' by from module
    Dim Humidity As Int16
    Dim Wind_Speed As Int16
    Dim Wind_Dir As Int16
    Dim Radiation As Int16
    Dim Pressure As Int16
    Dim Daily_Rain As Int16
    Dim Rain_Flow As Int16 ' by from clack \ day 'DD5  4.2.09
    Dim Rain As Byte
    Dim House_No As Byte
End Structure

''' <summary>
''' Same field names and types as WeatherStation_Struct in reverse order, House_No first and temp
''' last; the two are separate types, so moving data between them means copying field by field.
''' </summary>
Structure HK_WeatherStationScreen_Struct
    Dim House_No As Byte
    Dim Rain As Byte
    Dim Rain_Flow As Int16
    Dim Daily_Rain As Int16
    Dim Pressure As Int16
    Dim Radiation As Int16
    Dim Wind_Dir As Int16
    Dim Wind_Speed As Int16
    Dim Humidity As Int16
    Dim temp As Int16
End Structure

Public Structure WeekOfFlock_Struct
    Dim dd As Byte
    Dim MM As Byte
    ''' <summary>
    ''' Each date part is a single Byte, so yy holds only 0 to 255.
    ''' </summary>
    Dim yy As Byte
    Dim Day_Of_Week As Byte
End Structure

Structure HumidityTreatment_Struct
    Dim Day As Int16
    Dim Target As Int16
    Dim Duration As Int16
    ''' <summary>
    ''' On is a reserved word in Visual Basic, and the leading underscore lets this field use it
    ''' without brackets.
    ''' </summary>
    Dim _On As Int16
End Structure

Structure LightStatus_Struct
    Dim I_Old As Single
    Dim I_New As Single
    Dim I_Now As Single
End Structure

Structure MinMaxLevelByTime_Struct
    Dim From As Int16
    Dim min As Byte
    Dim max As Byte
End Structure

Structure MinMaxLevelDay_Struct
    Dim Day As Int16
    Dim cold_min As Byte
    Dim min As Byte
    Dim max As Byte
    Dim dummy As Byte
End Structure

Structure NaturalCurtains_Struct
    ''' <summary>
    ''' Step is a reserved word in Visual Basic, which the underscore avoids; Dummy makes four
    ''' leading Bytes ahead of the Int16 and Single fields.
    ''' </summary>
    Dim _Step As Byte
    Dim Wind_Program As Byte
    Dim Wind_Step As Byte
    Dim Dummy As Byte
    Dim Delay As Int16
    Dim Wind_Dir_From As Int16
    Dim Wind_Dir_To As Int16
    Dim Wind_Delay As Int16
    Dim Open_Diff As Single
    Dim Close_diff As Single
End Structure

Structure RelayLayout_Struct
    Dim Func As Byte
    Dim Mode As Byte
End Structure

Structure Serial_Struct
    Dim Baud_Rate As Byte
    Dim Identity As Byte
End Structure

Structure ScaleHistory_Struct
    Dim C_V As Byte           'Action Code 
    Dim Unif As Byte          'Total Weight which was Average or Sum 
    Dim Count As Int16        'Number of Weights which were measured during a Day 
    Dim S_D As Int16          'Yyymmdd short number 
    Dim Weight As Single
End Structure

Structure ScaleCalibration_Struct
    Dim offset As Int16
    Dim Scale_Calibration As Single
End Structure

Structure ScaleTimes_Struct
    Dim Begin_time As Int16
    Dim End_time As Int16
End Structure



Structure Sys_FeedInv_Struct
    Dim Active_Silo As Byte             '1 = Silo 1, 2 = Silo 2, 3 = Half Half , 4 = Load Inventory
    Dim Dummy As Byte
End Structure


Structure SiloConst_Struct
    ''' <summary>
    ''' The field named zero is an ordinary UShort, 0 to 65535, and starts at 0 like every field of
    ''' a new structure.
    ''' </summary>
    Dim zero As UShort
End Structure

Structure Sys_Light_Struct
    Dim Sunrise As Byte
    Dim Sunset As Byte
End Structure

Public Structure Sys_MinMaxLevel_Struct
    Dim Temp_Choice As Byte
    Dim MM_Dummy As Byte
    Dim High_Level_Delay As Int16
    Dim Low_Level_Delay As Int16
    Dim Soft_Diff As Single
End Structure
Structure Sys_NaturalCurtain_Struct
    Dim Curtain As UInt16
End Structure
Structure Sys_Humidity_struct
    Dim Humidity_Hyst As Byte
    Dim Humidity_Below_heat As Byte
    Dim Out_T_Heater_Diff As Single
    Dim Stop_Heater_Diff As Single
End Structure
Structure Sys_CurtainLevel_Struct
    Dim Curtain_Step As Byte
    Dim Dummy As Byte
    Dim TR_CurtStopFan As Int16
End Structure
Structure Sys_TempCurve_Struct
    Dim Min_If_Heater As Byte
    Dim Temp_Comp_Precent As Byte
    Dim Offset As Single
    Dim Reminder As Single
    Dim Target_Hyst As Single
    Dim Heater_Hyst As Single
    Dim Fast_Cool_Respond As Single
    Dim High_Heater_Diff As Single
    Dim Non_Brood_Diff As Single

End Structure
Structure Sys_VentLevels_Struct
    Dim Max_levels As Byte
    Dim First_Natural_Level As Byte
    Dim Last_Natural_Level As Byte
    Dim First_Tunnel_Level As Byte
    Dim Max_Fan_To_Tunnel As Byte
    Dim Dummy As Byte
    ''' <summary>
    ''' Dummy brings the five level Bytes to six ahead of Cycle_Time_Sec and the other wider fields.
    ''' </summary>
    Dim Cycle_Time_Sec As Int16
    Dim Tunnel_Exit_Delay As Int16
    Dim Diff_To_Exit_Tunnel As Single
    Dim T_Out_To_Exit_Tunnel As Single

End Structure


Structure Sys_CoolPad_Struct
    Dim Cool_Flush_Duration As Byte 'Minutes 
    Dim Cool_Min_Level As Byte      '%
    Dim Cool_Flush_Time As Int16    'Minutes
    Dim Cool_Temp_Hyst As Single    'Celsius
    Dim Cool_Hum_Hyst As Single     '%

End Structure
Public Structure Sys_Alarm_Setting_Struct
    Dim Advanced As Byte
    Dim Dummy As Byte
End Structure


Structure Sys_EmergencySet_Struct

    Dim Fans_Delay As Byte
    Dim Dummy As Byte
    Dim MV_Day_1_On As Int16
    Dim MV_Day_1_Off As Int16
    Dim MV_Day_50_On As Int16
    Dim MV_Day_50_Off As Int16
    Dim Backup_Low_Diff As Single
    Dim Back_High_Diff As Single

End Structure

Structure Sys_Foggers_Struct

    Dim FoggMinLevel As Byte
    Dim FoggMaxLevel As Byte
    Dim Foog_Temp_Hyst As Single
    Dim Foog_Hum_Hyst As Single


End Structure

Structure Sys_StaticPressure_Struct
    Dim Wind_Gust As Byte
    Dim Tunnel_Press As Byte
    Dim Transition_Tunnel As Byte
    Dim Emergency_Open As Byte

    ''' <summary>
    ''' This second group of four Bytes is completed by P_Dummy, making eight Bytes before the Int16
    ''' delay and the two Singles.
    ''' </summary>
    Dim Min_Level_Low_Press As Byte
    Dim Tunnel_Low_Press As Byte
    Dim Press_Produce_Time As Byte
    Dim P_Dummy As Byte

    Dim Press_Emergency_Delay As Int16 'Seconds

    Dim Pressure_Low_Temp As Single
    Dim Pressure_High_Temp As Single
End Structure
Structure Sys_RadiantHeaters_Struct

    Dim Ignition_Rad_Time As Byte
    Dim Dummy As Byte
    Dim Rad_Diff As Single
    Dim High_Rad_Diff As Single
End Structure

Structure TemperatureCurve_Struct
    Dim Day As Int16
    Dim Vent As Single
    Dim Heat As Single
    Dim Cool As Single
    Dim Lo_Alarm As Single
    Dim Hi_Alarm As Single
End Structure

Structure Setup_Struct
    ''' <summary>
    ''' Thirteen Byte fields and no wider field, so each setting is limited to 0 to 255 and no Dummy
    ''' is needed.
    ''' </summary>
    Dim Language As Byte
    Dim Measure As Byte
    Dim Pressure_Unit As Byte
    Dim Growth_Cisons As Byte
    Dim Power As Byte
    Dim Natural As Byte
    Dim Tunnel_Level As Byte ' used to be level_ventilation of static or tunnel
    Dim History_Res As Byte
    Dim Length_Unit As Byte
    Dim Capacity_Unit As Byte
    Dim Speed_Unit As Byte
    Dim Weight_Unit As Byte
    Dim Weather_Station As Byte

End Structure

'Calibrate  RQ 48833
'Sysleds at UseState are Rain, Humidity ,WindSpeed, Direction, Inside , Outside

Structure WeatherOut_Struct
    ''' <summary>
    ''' Unlike WeatherStation_Struct, which stores every reading as Int16, only Rain is an Int16
    ''' here and the other five readings are Singles.
    ''' </summary>
    Dim Rain As Int16
    Dim Humidity As Single
    Dim temp As Single
    Dim Wind_Speed As Single
    Dim Rain_Flow As Single
    Dim Wind_Direction As Single
End Structure

'Public for use in loading of History
Public Enum Sexed_Devices As Integer
    Scale_1 = 0
    Scale_2
    Average
End Enum

Public Enum Mixed_Devices As Integer
    Female_1 = 0
    Male_1
    Female_2
    Male_2
    Average
    ''' <summary>
    ''' The last block ScaleHistory's mixed read takes from Female_1 on: the four sex scales, then
    ''' their average (the fifth block); Female_3 ends its write.
    ''' </summary>
    Scale_4_Sex = Average
    ''' <summary>
    ''' Female_3 equals Male_2, which is 3, so a loop from Female_1 to Female_3 runs four steps, 0
    ''' to 3, and stops before Average at 4; a loop from Female_1 to Scale_4_Sex runs five.
    ''' </summary>
    Female_3 = Male_2
End Enum

Enum LevelVentType   ' 23.08.09
    ''' <summary>
    ''' Implicit numbering gives Natural 0, Tunnel 1 and Minimum 2; with no As clause the underlying
    ''' type is Integer.
    ''' </summary>
    Natural = 0
    Tunnel
    Minimum
End Enum

''' <summary>
''' Both parameter and result are Object, so the compiler checks nothing about the value's type, and
''' any checking falls to the convertor at run time.
''' </summary>
Public Delegate Function ValueConvertor(ByVal ValToConvert As Object) As Object

''' <summary>
''' Implementers receive the preferences as Object and return a SolnoLio.cTable; the interface
''' itself sets no rule for what that object holds.
''' </summary>
Public Interface IPlatinumTableFactory
    Function CreateTable(ByVal TablePreferncesSet As Object) As SolnoLio.cTable
End Interface
