''' <summary>
''' Holds the constants, enumerations and one delegate type that the controller tables share as
''' codes; the module keeps no state and has no methods. Several enums give more than one name to a
''' value, so a test by value matches under any of those names, but Enum.ToString on that value may
''' return any of them. Other enums mix explicit and implicit values, so each implicit member takes
''' the value before it plus one. Inserting or reordering a member therefore renumbers everything
''' after it, up to the next explicit value.
''' </summary>
Public Module modConsts
    Public Const MAX_LEVEL As Integer = 30
    Public Const NOF_CURTAIN_DEVICES As Integer = 8
    ''' <summary>
    ''' Both heater totals match Relays, which names HEAT1 to HEAT16 and sixteen radiant groups of
    ''' low, high and ignition codes.
    ''' </summary>
    Public Const TOTAL_HEATERS As Integer = 16
    Public Const TOTAL_RADIANT_HEATERS As Integer = 16
    Public Const CONTROLLER_DAILY_DB_SIZE As Integer = 128

    Public Enum LevelControl
        CM_ByDay = 0
        CM_ByDayCurve = 1
        CM_ByTime = 2
        CM_SoftMin = 3
        CM_ByWeight = 4
        CM_NONE = 5
        ' The names FarmNet's controller classes test LevelControl against.
        by_weight = CM_ByWeight
        cByWeight = CM_ByWeight
        Soft = CM_SoftMin
        ''' <summary>
        ''' by_CO2 and cByVentilation both take 3, like Soft and CM_SoftMin, so a Case on any one of
        ''' these names matches all four.
        ''' </summary>
        by_CO2 = CM_SoftMin
        cByVentilation = CM_SoftMin
    End Enum

    ''' <summary>
    ''' Values do not follow declaration order: TEMPERATURE is 2 while TIME counts on from DAY to
    ''' 11, and WATER and FEED count on from HUMIDITY to 13 and 14.
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS_GROUP
        NUMBER = 0
        DAY = 10
        TIME
        TEMPERATURE = 2
        HUMIDITY = 12
        WATER
        FEED
    End Enum

    ''' <summary>
    ''' The values run consecutively from 0, and TEMP_n_MIN is 3 + 3n, so TEMP_1_MIN is 6 and
    ''' TEMP_9_MAX is 32. Each sensor keeps min, avg and max in that order, except CO2, where MAX
    ''' (46) comes before AVG (47).
    ''' </summary>
    Public Enum HISTORY_VIEW_ITEMS
        GROWTH_DAY = 0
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
    Public Enum DigitalSensorsCodes
        None = 0
        WaterMeter1 = 1
        WaterMeter2
        WaterMeter3
        WaterMeter4
        CoolPadWaterMeter
        FoggerWaterMeter
        FeedCount1
        FeedCount2
        Auger1
        Auger2
        AuxAlarm1
        AuxAlarm2
        AuxAlarm3
        AuxAlarm4
        LowWaterPressure
        ''' <summary>
        ''' NOF_DIGITAL_SENSORS is 16 and counts None, so the named inputs themselves run from 1 to
        ''' 15.
        ''' </summary>
        NOF_DIGITAL_SENSORS
        ' The last input, as DigitalSensors lists them.
        IN15 = LowWaterPressure
    End Enum

    ''' <summary>
    ''' The 4.03 analog input codes, 0 to 26, in the order AnalogSensors lists them in its combos.
    ''' </summary>
    Public Enum AnalogSensorsCodes
        NONE
        DO_N0
        DO_N1
        DO_N2
        DO_N3
        CO2
        NH3
        Passive_1
        Passive_2
        Passive_3
        CurrentInput_0
        CurrentInput_1
        CurrentInput_2
        CurrentInput_3
        CurrentInput_4
        CurrentInput_5
        CurrentInput_6
        CurrentInput_7
        CurrentInput_8
        CurrentInput_9
        CurrentInput_10
        CurrentInput_11
        CurrentInput_12
        CurrentInput_13
        ''' <summary>
        ''' The pressure codes are 24, 25 and 26. No Pressure_2 exists, so Pressure_3 follows
        ''' Pressure_1 directly.
        ''' </summary>
        Pressure_0
        Pressure_1
        Pressure_3
    End Enum

    ''' <summary>
    ''' The hot key light table's upper bound: four lights, 0 to 3.
    ''' </summary>
    ''' <summary>
    ''' The scale mode in which the scale hot key shows bird scales (female and male rows).
    ''' </summary>
    Public Const BirdScaleAndFeed As Byte = DalnoMex.ScaleMode.SEXED

    ''' <summary>
    ''' A relay's three-bit test status as RelaysTest reads it, in the order of the 2.23 codes
    ''' (off, on, auto off, auto on, then manual open).
    ''' </summary>
    Public Enum SWITCH_STATUS
        OPEN = 0
        CLOSE = 1
        AUTO_OPEN = 2
        MANUAL_CLOSE_OPEN = 3
        ''' <summary>
        ''' A three-bit field holds 0 to 7, but only 0 to 4 have names, so a read of 5, 6 or 7
        ''' matches no member.
        ''' </summary>
        MANUAL_OPEN = 4
    End Enum

    Public Enum Lights403
        ''' <summary>
        ''' Used as a Visual Basic array bound, Dim a(MaxLights3) gives four elements, 0 to 3.
        ''' </summary>
        MaxLights3 = 3
    End Enum

    ''' <summary>
    ''' Codes run consecutively from NONE at 0 up to ATTIC. HEATn is n, and radiant heater n takes
    ''' three codes: low at 14 + 3n, high one above it and ignition two above it. So RADIANT1LOW is
    ''' 17, RADIANT16IGNITION is 64 and TUN_FAN1 starts at 65.
    ''' </summary>
    Public Enum Relays As Short
        NONE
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
        LIGHT1
        LIGHT2
        LIGHT3
        LIGHT4
        AUGER1
        AUGER2
        FEEDER_WIN_OP
        FEEDER_WIN_CL
        FEED_LINE_UP
        FEED_LINE_DN
        DRINK_LINE_UP
        DRINK_LINE_DN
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
        VENT_SPEED
        ATTIC_OP
        ATTIC_CL
        FAIL_SAFE
        ''' <summary>
        ''' AS_RELAY_1 is 175, and its block of eighty codes ends at AS_RELAY_80, 254. An unnamed
        ''' relay k in the block is AS_RELAY_1 + k - 1, so relay 40 is 214.
        ''' </summary>
        AS_RELAY_1
        AS_RELAY_40 = AS_RELAY_1 + 39
        AS_RELAY_80 = AS_RELAY_1 + 79
        ''' <summary>
        ''' ATTIC restarts the numbering at 255, directly after AS_RELAY_80, so the two ranges
        ''' neither overlap nor leave a gap. From OUTSIDE at 256 onward, codes no longer fit in a
        ''' byte, which the Short base type allows.
        ''' </summary>
        ATTIC = 255
        OUTSIDE
        _3RD_BROOD
        _2ND_BROOD
        _1ST_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL
        SET_TEMPERATURE
        ' The by-weight min/max relays: no 4.03 table names their codes.
        ByWaight_Min1 = SET_TEMPERATURE + 1
        ByWaight_Max1
        ByWaight_Min2
        ByWaight_Max2
        ByWaight_Min3
        ByWaight_Max3
    End Enum

    ''' <summary>
    ''' The command the empty table hands BirdInventory to send under: 117, as FarmNet's 2.23
    ''' controller gives it for the same table.
    ''' </summary>
    Public Enum Commands
        BirdInventoryData = 117
    End Enum

    ''' <summary>
    ''' The delegate takes and returns Object, so one delegate type serves any conversion. The
    ''' caller casts the result back, and value types are boxed in both directions.
    ''' </summary>
    Public Delegate Function ValueConvertor(ValToConvert As Object) As Object

End Module
