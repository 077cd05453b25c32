Public Module modConsts
    ''' <summary>
    ''' Feeds the AS_RELAY_40 arithmetic. Above 101 the last AS relay would reach 247 and collide
    ''' with OUTSIDE.
    ''' </summary>
    Public Const TOTAL_AS_RELAY As Short = 40 'This is number of relay that AS can handle .

    Public Const TOTAL_AS_RELAY_80 As Short = 80
    ''' <summary>
    ''' 186 covers every Relays member from NONE through AS_RELAY_40 (values 0 to 185), so an array
    ''' of this length can be indexed by any of them.
    ''' </summary>
    Public Const TOTAL_RELAY_DEVICES As Short = 186   'Adding 40 Ass relay so originally it had 146 . but I want to have plenty of space
    Public Const TOTAL_RELAY_DEVICES_80 As Short = 203
    Public Const TOTAL_HEATERS As Short = 8          'Total heaters and constants for them .
    Public Const TOTAL_RAD_HEATERS As Short = 8
    Public Const TOTAL_HIGH_HEATERS As Short = 8
    Public Const TOTAL_A2D_CURTAINS As Short = 6
    Public Const TOTAL_TUNNEL_FANS As Short = 16       'Total devices constants.
    Public Const TOTAL_EXH_FANS As Short = 16
    Public Const TOTAL_STIR_FANS As Short = 16
    Public Const TOTAL_COOL_PAD As Short = 4
    Public Const TOTAL_FOGGERS As Short = 4
    Public Const TOTAL_CURTAINS As Short = 12
    Public Const TOTAL_EXT_SYS As Short = 4
    Public Const TOTAL_WATER As Short = 2
    Public Const TOTAL_FEED As Short = 2
    Public Const TOTAL_LIGHT As Short = 2
    Public Const TOTAL_AUGER As Short = 2
    Public Const TOTAL_VAR_FANS As Short = 4
    Public Const TOTAL_VAR_HEAT As Short = 8    'We have 4 boiler so add to fan 8 relay 
    ''' <summary>
    ''' 48 = 16 tunnel + 16 exhaust + 16 stir fans.
    ''' </summary>
    Public Const TOTAL_FANS As Short = 48
    '******* Analog output for 2 modules from AB modem ******
    Public Const TOTAL_ANALOG_OUTPUTS As Short = 26
    '*******Temp constants linear or not linear
    Public Const TEMP_SETTING As Short = 125
    Public Const TEMP_INPUT As Short = 140
    Public Const S_D_SIZE As Short = 100             '*********Constants for specfic uses*******

    Public Const CURVE_SIZE As Short = 30    'Curve size only for temperture. 

    Public Const MAX_SCREEN_ROW As Short = 77    'Max raw in screen for paint line.

    Public Const SWITCHED_CARDS As Short = 8   'This holds static value that caontrol number of relay modules.

    Public Const MAX_DAY As Short = 80   'Total day in growth curve db 80 days same day of week;

    Public Const ALARM_SIZE As Short = 250 'This is for quick searching when alarm happen not event .

    Public Const EVENT_SIZE As Short = 999

    Public Const TOTAL_HISTORY As Short = 60

    Public Const HISTORY_SIZE As Short = 10000

    Public Const ALARM_TYPE As Short = 122
    Public Const RELAY_LAYOUT As Short = 41

    Public Const MAX_ANALOG_INTPUT As Short = 2        'This is number of max ai module that can be and number of ar module we have simulitation of 

    Public Const MAX_DIGITAL_INTPUT As Short = 2

    Public Const Curtains As Short = TOTAL_CURTAINS

    ''' <summary>
    ''' Function codes of the analog outputs (AnalogOutput, PPE_Install_Analog_Out_Combo0 to 26):
    ''' 1 to 4 are the variable speeds (VARIABLE_SPEED), 5 to 8 the light dimmers (LightDimmer) and
    ''' the twelve curtains follow.
    ''' </summary>
    Public Enum Analogs As Byte
        CURT1 = 9
        CURT12 = CURT1 + TOTAL_CURTAINS - 1
    End Enum

    ''' <summary>
    ''' Sys_CurtainLevel.StagesForCalibration reads 0 while no stages are set for calibration.
    ''' </summary>
    Public Enum Hmi_Relays As Byte
        Not_Used = 0
    End Enum

    '**********************************************************'
    Public Enum LevelControl
        CM_ByDay                '0
        CM_ByTime               '1
        CM_SoftMin              '2
        CM_ByWeight             '3
        CM_ByFlexWeight         '4
        CM_NONE                 '5
    End Enum
    Public Enum VARIABLE_SPEED
        ''' <summary>
        ''' Numbering starts at 1, so the default value 0 matches no member.
        ''' </summary>
        VARIABLE_SPEED_1 = 1
        VARIABLE_SPEED_2 = 2
        VARIABLE_SPEED_3 = 3
        VARIABLE_SPEED_4 = 4
    End Enum
    ''' <summary>
    ''' Backed by Byte, so every value, up to SET_TEMPERATURE = 254, must stay within 0 to 255.
    ''' </summary>
    Public Enum Relays As Byte
        ''' <summary>
        ''' NONE is 0, the default value of a Relays variable.
        ''' </summary>
        NONE
        ''' <summary>
        ''' Low and high heater stages are interleaved: HEATn = 2n - 1 and HEAT_HIGHn = 2n, ending
        ''' at HEAT_HIGH8 = 16.
        ''' </summary>
        HEAT1
        HEAT_HIGH1
        HEAT2
        HEAT_HIGH2
        HEAT3
        HEAT_HIGH3
        HEAT4
        HEAT_HIGH4
        HEAT5
        HEAT_HIGH5
        HEAT6
        HEAT_HIGH6
        HEAT7
        HEAT_HIGH7
        HEAT8
        HEAT_HIGH8
        ''' <summary>
        ''' Three relays per radiant heater, in the order low, high, ignition, giving 17 to 40.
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
        ' TUNNEL or LATERAL FANS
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
        'EXH FANS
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
        EXH_FAN11
        EXH_FAN12
        EXH_FAN13
        EXH_FAN14
        EXH_FAN15
        EXH_FAN16

        'STIR FANS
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
        STIRFAN16

        'COOL PAD
        COOL_PAD1
        COOL_PAD2
        COOL_PAD3
        COOL_PAD4
        'FOGGERS
        FOGGER1
        FOGGER2
        FOGGER3
        FOGGER4
        'EXT SYSTEM
        EXT_SYS1
        EXT_SYS2
        EXT_SYS3
        EXT_SYS4

        ' CURTAINS
        CURT1_OP
        CURT1_Cl
        CURT2_OP
        CURT2_Cl
        CURT3_OP
        CURT3_CL
        CURT4_OP
        CURT4_CL
        CURT5_OP
        CURT5_Cl
        CURT6_OP
        CURT6_Cl
        CURT7_OP
        CURT7_CL
        CURT8_OP
        CURT8_CL
        CURT9_Op
        CURT9_Cl
        CURT10_OP
        CURT10_Cl
        CURT11_OP
        CURT11_CL
        CURT12_OP
        CURT12_CL
        ' WATER and Others
        WATER1
        WATER2
        FEED1
        FEED2
        LIGHT1
        LIGHT2
        AUGER1
        AUGER2
        ALARM
        WATER_MAIN
        WATER_BYPASS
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
        ' ASSIUMED RELAY
        AS_RELAY_1

        ''' <summary>
        ''' With AS_RELAY_1 = 146 this gives 146 + 40 - 1 = 185. Adding a member anywhere above
        ''' shifts every later value by one, and this and TOTAL_RELAY_DEVICES must move with it.
        ''' </summary>
        AS_RELAY_40 = AS_RELAY_1 + TOTAL_AS_RELAY - 1

        'Special cases
        OUTSIDE = 247
        ''' <summary>
        ''' OUTSIDE is fixed at 247, so these follow as 248 to 251. The relay block must end below
        ''' 247. Values 186 to 246 are unassigned.
        ''' </summary>
        ThirdBROOD
        SecendBROOD
        FirstBROOD
        FULL_HOUSE
        NATURAL_SET = 252
        TUNNEL_SET
        SET_TEMPERATURE
    End Enum
    Public Enum HISTORY_VIEW_ITEMS
        GROWTH_DAY
        HISTORY_TIME
        LEVEL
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
        TEMP_10_MIN
        TEMP_10_AVG
        TEMP_10_MAX
        TEMP_11_MIN
        TEMP_11_AVG
        TEMP_11_MAX
        TEMP_12_MIN
        TEMP_12_AVG
        TEMP_12_MAX
        TEMP_13_MIN
        TEMP_13_AVG
        TEMP_13_MAX
        OUTSIDE_MIN
        OUTSIDE_AVG
        OUTSIDE_MAX
        HUMIDITY_IN_MIN
        HUMIDITY_IN_AVG
        HUMIDITY_IN_MAX
        HUMIDITY_OUT_MIN
        HUMIDITY_OUT_AVG
        HUMIDITY_OUT_MAX
        WINDSPEED_AVG
        WINDSPEED_MAX
        WINDDIR_AVG
        WATER_CON
        FEED_CON
        CO2_MIN
        CO2_AVG
        CO2_MAX
        ''' <summary>
        ''' BROWSER_ITEMS equals 63, the number of columns before it, so it must stay last.
        ''' </summary>
        BROWSER_ITEMS
    End Enum

End Module
