''' <summary>
''' Holds the 4.05 constants: relay function codes as stored in relay layouts, analog output codes,
''' history view columns, digital sensor codes, Setup rows and table command numbers, plus small
''' data structures. Most enum values are positional, so inserting a member shifts every code after
''' it.
''' </summary>
Public Module modConsts
    ''' <summary>
    ''' 4.05 has four feed bins (the main screen reads Feeder(0) to Feeder(3)).
    ''' </summary>
    Public Const Max_Number_of_Silo As Byte = 4

    ''' <summary>
    ''' Codes count up from NONE = 0: HEAT1 to HEAT16 are 1 to 16, and the radiant groups fill 17 to
    ''' 64. Tables in this project add offsets to these codes, so the order must not change.
    ''' </summary>
    Public Enum Relays As Short
        NONE = 0
        HEAT1
        HEAT2
        HEAT3
        HEAT4
        HEAT5
        HEAT6
        HEAT7
        HEAT8
        HEAT9
        HEAT10
        HEAT11
        HEAT12
        HEAT13
        HEAT14
        HEAT15
        HEAT16

        ''' <summary>
        ''' Each radiant heater takes three consecutive codes (low, high, ignition), so RADIANTn LOW
        ''' is 17 + 3 * (n - 1), and RADIANT16IGNITION is 64.
        ''' </summary>
        RADIANT1LOW
        RADIANT1HIGH
        RADIANT1IGNITION

        RADIANT2LOW
        RADIANT2HIGH
        RADIANT2IGNITION

        RADIANT3LOW
        RADIANT3HIGH
        RADIANT3IGNITION

        RADIANT4LOW
        RADIANT4HIGH
        RADIANT4IGNITION

        RADIANT5LOW
        RADIANT5HIGH
        RADIANT5IGNITION

        RADIANT6LOW
        RADIANT6HIGH
        RADIANT6IGNITION

        RADIANT7LOW
        RADIANT7HIGH
        RADIANT7IGNITION

        RADIANT8LOW
        RADIANT8HIGH
        RADIANT8IGNITION

        RADIANT9LOW
        RADIANT9HIGH
        RADIANT9IGNITION

        RADIANT10LOW
        RADIANT10HIGH
        RADIANT10IGNITION

        RADIANT11LOW
        RADIANT11HIGH
        RADIANT11IGNITION

        RADIANT12LOW
        RADIANT12HIGH
        RADIANT12IGNITION

        RADIANT13LOW
        RADIANT13HIGH
        RADIANT13IGNITION

        RADIANT14LOW
        RADIANT14HIGH
        RADIANT14IGNITION

        RADIANT15LOW
        RADIANT15HIGH
        RADIANT15IGNITION

        RADIANT16LOW
        RADIANT16HIGH
        RADIANT16IGNITION

        ''' <summary>
        ''' TUN_FAN1 = 65 follows RADIANT16IGNITION directly, which the second pressure and attic
        ''' stop fan lookups rely on. TUN_FAN20 is 84, and EXH_FAN1 to EXH_FAN10 are 85 to 94.
        ''' </summary>
        TUN_FAN1
        TUN_FAN2
        TUN_FAN3
        TUN_FAN4
        TUN_FAN5
        TUN_FAN6
        TUN_FAN7
        TUN_FAN8
        TUN_FAN9
        TUN_FAN10
        TUN_FAN11
        TUN_FAN12
        TUN_FAN13
        TUN_FAN14
        TUN_FAN15
        TUN_FAN16
        TUN_FAN17
        TUN_FAN18
        TUN_FAN19
        TUN_FAN20

        EXH_FAN1
        EXH_FAN2
        EXH_FAN3
        EXH_FAN4
        EXH_FAN5
        EXH_FAN6
        EXH_FAN7
        EXH_FAN8
        EXH_FAN9
        EXH_FAN10

        STIRFAN1
        STIRFAN2
        STIRFAN3
        STIRFAN4
        STIRFAN5
        STIRFAN6
        STIRFAN7
        STIRFAN8
        STIRFAN9
        STIRFAN10
        STIRFAN11
        STIRFAN12
        STIRFAN13
        STIRFAN14
        STIRFAN15

        COOL1
        COOL2
        COOL3
        COOL4

        COOL_PAD1
        COOL_PAD2
        COOL_PAD3
        COOL_PAD4

        FOGGER1
        FOGGER2
        FOGGER3
        FOGGER4

        CURT1_Op
        CURT1_Cl
        CURT2_Op
        CURT2_Cl
        CURT3_Op
        CURT3_CL
        CURT4_OP
        CURT4_CL

        EXT_SYS1
        EXT_SYS2
        EXT_SYS3
        EXT_SYS4

        TUNNEL_OP
        TUNNEL_CL

        INLET_OP
        INLET_CL
        INLET_OP_2
        INLET_CL_2

        WATER1
        WATER2
        WATER3
        WATER4

        FEED1
        FEED2
        FEED3
        FEED4

        ''' <summary>
        ''' LIGHT1 to LIGHT4 are 148 to 151, the codes Sys_Light lists.
        ''' </summary>
        LIGHT1
        LIGHT2
        LIGHT3
        LIGHT4

        AUGER1
        AUGER2
        AUGER3
        AUGER4

        FEEDER_WIN_OP
        FEEDER_WIN_CL

        FEED_LINE_UP
        FEED_LINE_DN

        DRINK_LINE_UP
        DRINK_LINE_DN

        ALARM
        WATER_MAIN
        WATER_BYPASS

        ''' <summary>
        ''' WATER_LINE1 to WATER_LINE10 are 165 to 174, which Sys_NippleFlushing searches as 164 +
        ''' line number.
        ''' </summary>
        WATER_LINE1
        WATER_LINE2
        WATER_LINE3
        WATER_LINE4
        WATER_LINE5
        WATER_LINE6
        WATER_LINE7
        WATER_LINE8
        WATER_LINE9
        WATER_LINE10
        VENT_SPEED

        ATTIC_OP
        ATTIC_CL

        FAIL_SAFE

        ''' <summary>
        ''' AS_RELAY_1 is 179, AS_RELAY_40 is 218 and AS_RELAY_80 is 258. The 80 codes are
        ''' contiguous, with relay n at AS_RELAY_1 + n - 1, although only three are named.
        ''' </summary>
        AS_RELAY_1
        AS_RELAY_40 = AS_RELAY_1 + 39
        AS_RELAY_80 = AS_RELAY_40 + 40

        ''' <summary>
        ''' ATTIC continues at 259 after AS_RELAY_80, and SET_TEMPERATURE is 267.
        ''' </summary>
        ATTIC
        OUTSIDE
        _3RD_BROOD
        _2ND_BROOD
        _1ST_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL
        SET_TEMPERATURE

        ''' <summary>
        ''' Stages TempTimerSettings gives no timer (FAN_ON_ZERO to TANK, ON2 to HEATER6, LP) and the
        ''' extraction header of LightForFeedDays. No relay of this layout has these codes; they
        ''' follow SET_TEMPERATURE so that no code above shifts.
        ''' </summary>
        FAN_ON_ZERO
        TANK
        ON2
        HEATER6
        LP
        EXTRACTION_OP

        ''' <summary>
        ''' The two fan-mode sub-program ranges cControl_405 shows on the main screen. No relay of
        ''' this layout has these codes, so the main screen shows them as not placed.
        ''' </summary>
        FANS_MODE_TEMP1_GNRL_CNL
        ''' <summary>
        ''' The four fan-mode codes are 274 to 277.
        ''' </summary>
        FANS_MODE_TEMP2_ALAM_CNL
        FANS_MODE3_GNRL_CNL
        FANS_MODE3_ALAM_CNL
    End Enum

    ''' <summary>
    ''' Analog output codes, as Controller_403_Tables.HK_AnalogOutoput lists them (0 to RETURN_VENT_2);
    ''' the four variable speed stir fans are 9 to 12 (AnalogOutput offers 11 and 12 in linear
    ''' mode), and 4.05 adds the valve and CO2 outputs after them.
    ''' </summary>
    Public Enum Analog_Outputs
        NONE = 0
        VARIABLE_SPEED_1
        VARIABLE_SPEED_2
        VARIABLE_SPEED_3
        VARIABLE_SPEED_4
        LIGHT_DIMMER_1
        LIGHT_DIMMER_2
        LIGHT_DIMMER_3
        LIGHT_DIMMER_4
        VARSTIRSPEED1
        VARSTIRSPEED2
        VARSTIRSPEED3
        VARSTIRSPEED4
        ''' <summary>
        ''' HEAT_DIMMER_1 to HEAT_DIMMER_3 are 13 to 15, and RETURN_VENT_1 and RETURN_VENT_2 are 16
        ''' and 17.
        ''' </summary>
        HEAT_DIMMER_1
        HEAT_DIMMER_2
        HEAT_DIMMER_3
        RETURN_VENT_1
        RETURN_VENT_2
        ''' <summary>
        ''' AO_VALVE is 18 and AO_CO2 is 19.
        ''' </summary>
        AO_VALVE
        AO_CO2
    End Enum

    ''' <summary>
    ''' Zero-based columns: GROWTH_DAY 0, HISTORY_TIME 1, TARGET_TEMP 2, house 3 to 5, and TEMP_1 to
    ''' TEMP_9 at 6 to 32 in min-avg-max triples.
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS
        GROWTH_DAY
        HISTORY_TIME
        TARGET_TEMP
        HOUSE_TEMP_MIN
        HOUSE_TEMP_AVG
        HOUSE_TEMP_MAX
        TEMP_1_MIN
        TEMP_1_AVG
        TEMP_1_MAX
        TEMP_2_MIN
        TEMP_2_AVG
        TEMP_2_MAX
        TEMP_3_MIN
        TEMP_3_AVG
        TEMP_3_MAX
        TEMP_4_MIN
        TEMP_4_AVG
        TEMP_4_MAX
        TEMP_5_MIN
        TEMP_5_AVG
        TEMP_5_MAX
        TEMP_6_MIN
        TEMP_6_AVG
        TEMP_6_MAX
        TEMP_7_MIN
        TEMP_7_AVG
        TEMP_7_MAX
        TEMP_8_MIN
        TEMP_8_AVG
        TEMP_8_MAX
        TEMP_9_MIN
        TEMP_9_AVG
        TEMP_9_MAX

        ''' <summary>
        ''' Attic is 33 to 35, outside 36 to 38, inside humidity 39 to 41 and outside humidity 42 to
        ''' 44.
        ''' </summary>
        ATTIC_MIN
        ATTIC_AVG
        ATTIC_MAX

        OUTSIDE_MIN
        OUTSIDE_AVG
        OUTSIDE_MAX

        HUMIDITY_IN_MIN
        HUMIDITY_IN_AVG
        HUMIDITY_IN_MAX
        HUMIDITY_OUT_MIN
        HUMIDITY_OUT_AVG
        HUMIDITY_OUT_MAX
        ''' <summary>
        ''' CO2 runs min, max, avg as 45, 46, 47, unlike the min-avg-max order above.
        ''' </summary>
        CO2_MIN
        CO2_MAX
        CO2_AVG
        WATER_CON
        FEED_CON
        LEVEL

        ''' <summary>
        ''' BROWSER_ITEMS is 51, the number of members before it.
        ''' </summary>
        BROWSER_ITEMS

    End Enum

    ''' <summary>
    ''' Values are explicit and not in declaration order. TIME follows DAY and so is 11, while
    ''' TEMPERATURE is 2.
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS_GROUP
        NUMBER = 0

        DAY = 10
        TIME
        TEMPERATURE = 2
        HUMIDITY = 12
        WATER = 13
        FEED = 14
    End Enum

    ''' <summary>
    ''' None is 0, water meters 1 to 6, feed counts 7 to 10, augers 11 to 14, auxiliary alarms 15 to
    ''' 18, and LowWaterPressure 19.
    ''' </summary>
    Public Enum DigitalSensorsCodes
        None
        WaterMeter1
        WaterMeter2
        WaterMeter3
        WaterMeter4
        CoolPadWaterMeter
        FoggerWaterMeter

        FeedCount1
        FeedCount2
        FeedCount3
        FeedCount4

        Auger1
        Auger2
        Auger3
        Auger4

        AuxAlarm1
        AuxAlarm2
        AuxAlarm3
        AuxAlarm4

        LowWaterPressure

        ''' <summary>
        ''' 20 is the number of codes, including None.
        ''' </summary>
        NOF_DIGITAL_SENSORS
    End Enum


    ''' <summary>
    ''' Rows of the Setup table, in the order Controller_403_Tables.Setup fills them.
    ''' </summary>
    Public Enum Setups
        ''' <summary>
        ''' Row indices 0 to 10 in declaration order.
        ''' </summary>
        vent_mode_pos
        Temp_Unit_pos
        Pressure_Unit_pos
        Capacity_unit_pos
        Length_Unit_pos
        Weight_Unit_pos
        Growing_Zone_pos
        c_minimumVentPosition
        c_Natural_pos
        c_Tunnel_pos
        History_Setup_pos
    End Enum

    ''' <summary>
    ''' Table command numbers the tables name (the stir fan table is command 162, as in 4.06).
    ''' </summary>
    Public Enum TableCommand
        Stir_Fan = 162
    End Enum

End Module

Friend Structure FeedBinSetting_Struct
    Dim Resume_Time As Byte
    Dim Dummy As Byte
    Dim Min_Fill As Single
    Dim Fill_Detection As Single
End Structure

Public Structure STD_Struct
    Dim Set_Temperature As Single
    Dim Tunnel_On As Single
    Dim Tunnel_Off As Single
    Dim Natural_On As Single
    Dim Natural_Off As Single
End Structure

Friend Structure TempDefinition_Struct
    Dim device As Short
    Dim sensors As Integer
End Structure
