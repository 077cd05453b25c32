''' <summary>
''' Gathers a module-level constant and the numeric codes for scales, relays, treatment modes,
''' digital sensors and analog outputs. A member without an explicit value takes the previous value
''' plus one, starting at 0. Each code therefore depends on its place in the list, and inserting or
''' removing a member renumbers every later one.
''' </summary>
Public Module modConsts

    ''' <summary>
    ''' As a Public module member, it can be used without the module name.
    ''' </summary>
    Public Const TEMP_SETTING As Short = 136

#Region "Scales"

    ''' <summary>
    ''' NONE is 0, so the scales are 1 and 2 and FEED_BIN_n is n + 2. That gives FEED_BIN_4 = 6 and
    ''' FEED_SCALE = 7.
    ''' </summary>
    Public Enum Installed_Scales
        NONE
        SCALE_1
        SCALE_2
        FEED_BIN_1
        FEED_BIN_2
        FEED_BIN_3
        FEED_BIN_4
        FEED_SCALE
    End Enum
#End Region


#Region "Enum - Tunner limits"
    ''' <summary>
    ''' None is 0 and Level is 1.
    ''' </summary>
    Public Enum TreatmentBy
        None
        Level
    End Enum

#End Region

#Region "Loops"

    ''' <summary>
    ''' Counting from NONE = 0: HEAT1–16 are 1–16 and the sixteen radiant triples take 17–64.
    ''' TUN_FAN1 is then 65, EXH_FAN1 85, STIRFAN1 95, COOL1 110, EXT_SYS1 130 and WATER1 140. The
    ''' count continues up to VALVE at 188, which matches its trailing comment. The Short base type
    ''' holds the largest value, 278.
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

        EXT_SYS1    'Ext system reserved to create the internal connection. Do not use
        EXT_SYS2    'Relevant only in 2.15 and above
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
        LIGHT1
        LIGHT2
        LIGHT3
        LIGHT4
        AUGER1
        AUGER2
        AUGER3
        AUGER4
        FEEDER_WIN_OP     'these relays are controlling a two way (open and closing) box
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
        WATER_ON_DEMAND1
        WATER_ON_DEMAND2
        WATER_ON_DEMAND3
        WATER_ON_DEMAND4
        EGG_ROOM_HEAT
        EGG_ROOM_FAN1
        EGG_ROOM_FAN2
        EGG_ROOM_COOL
        HUMIDIFIER
        VALVE           '188
        ''' <summary>
        ''' AS_RELAY_n equals 188 + n: AS_RELAY_1 follows VALVE at 189, and the explicit 228 and 268
        ''' keep that spacing for 40 and 80. Only these three members of the range have names.
        ''' Inserting a member above VALVE would move AS_RELAY_1 but not the two fixed ones.
        ''' </summary>
        AS_RELAY_1      '189
        AS_RELAY_40 = 228
        AS_RELAY_80 = 268
        ''' <summary>
        ''' EGG_ROOM is fixed at 269, one past AS_RELAY_80. The members after it count on to TUNNEL
        ''' = 277, so the explicit SET_TEMPERATURE = 278 continues the sequence without a gap.
        ''' </summary>
        EGG_ROOM = 269
        ATTIC
        OUTSIDE

        _3RD_BROOD
        _2ND_BROOD
        _1ST_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL
        SET_TEMPERATURE = 278
    End Enum
#End Region

#Region "Digital sensors"
    ''' <summary>
    ''' None is 0, so WaterMeter1–4 are 1–4, FeedCount1–4 are 7–10, Auger1–4 are 11–14 and
    ''' AuxAlarm1–4 are 15–18.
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
        HopperSensor
        IntermediateSensor
        ''' <summary>
        ''' Its value, 22, equals the number of members declared before it, None included.
        ''' </summary>
        NOF_DIGITAL_SENSORS
    End Enum
#End Region
#Region "Analog output relays"

    ''' <summary>
    ''' The trailing numbers repeat the implicit values, so they stay correct only while the member
    ''' order is unchanged.
    ''' </summary>
    Public Enum Analog_Outputs
        NONE
        VARIABLE_SPEED_1 '1
        VARIABLE_SPEED_2 '2
        VARIABLE_SPEED_3 '3
        VARIABLE_SPEED_4 '4

        LIGHT_DIMMER_1 '5
        LIGHT_DIMMER_2 '6
        LIGHT_DIMMER_3 '7
        LIGHT_DIMMER_4 '8

        VARIABLE_STIR_FAN_1     ' 9
        VARIABLE_STIR_FAN_2     ' 10
        VARIABLE_STIR_FAN_3     ' 11
        VARIABLE_STIR_FAN_4     ' 12

        VARIABLE_HEAT_1      ' 13
        VARIABLE_HEAT_2      ' 14
        VARIABLE_HEAT_3      ' 15
        VARIABLE_HEAT_4      ' 16
        VARIABLE_HEAT_5      ' 17
        VARIABLE_HEAT_6      ' 18
        VARIABLE_HEAT_7      ' 19
        VARIABLE_HEAT_8      ' 20
        LOW_SPEED_PLUS_INTERMEDIATE_5_SPEED ' 21
        CU_INLET_MINIMUM     ' 22
        TUNNEL_MINIMUM       ' 23
        MAXIMUM_TEMP         ' 24

    End Enum

#End Region

End Module
