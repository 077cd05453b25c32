''' <summary>
''' The 4.08 codes. Relays: the 4.09 layout (004) without its VALVE, as cControl_408 counts them:
''' WATER_ON_DEMAND1-4 are 179-182, the egg room outputs and the humidifier 183-187, AS_RELAY_1 to
''' AS_RELAY_80 188-267 (GetRelayLanguageString), EGG_ROOM 268 to TUNNEL 276 as TempDefinition's
''' groups, and SET_TEMPERATURE 277 (TempTimerSettings).
''' AnalogSensorsCodes: the combo lists of AnalogSensors in card order, then ExhaustPressure, the
''' last code it names.
''' </summary>
Public Module modConsts

    ''' <summary>
    ''' Members without a value count on from the one before, starting at NONE 0, so inserting or
    ''' removing a name shifts every later code; the numbers in the summary and in IsOtherRelay
    ''' depend on this order.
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

        ''' <summary>
        ''' Three codes per radiant heater, LOW, HIGH and IGNITION, from 17 to 64: heater n's LOW is
        ''' 17 + 3(n - 1), so RADIANT5LOW is 29.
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
        ''' TUN_FAN1 to TUN_FAN20 are 65 to 84, and EXH_FAN1 to EXH_FAN10 are 85 to 94.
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

        ''' <summary>
        ''' Fifteen stir fans, 95 to 109, without the alias names such as TRICKL or
        ''' VARIABLE_STIR_FAN_4 that the 4.06 module lays over these codes.
        ''' </summary>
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

        ''' <summary>
        ''' CURT1_Op is 122, where EmergencySetting_PCI's IsOtherRelay begins.
        ''' </summary>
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
        ''' <summary>
        ''' LIGHT1 to LIGHT4 are 148 to 151, the four rows HK_Light's loop builds.
        ''' </summary>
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
        ''' <summary>
        ''' FAIL_SAFE is 178, the same code as in the 4.06 module; the 4.08's own outputs begin
        ''' after it.
        ''' </summary>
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
        AS_RELAY_1      '188
        ''' <summary>
        ''' AS_RELAY_40 is 188 + 39 = 227 and AS_RELAY_80 is 227 + 40 = 267; the codes between have
        ''' no names of their own.
        ''' </summary>
        AS_RELAY_40 = AS_RELAY_1 + 39
        AS_RELAY_80 = AS_RELAY_40 + 40
        ''' <summary>
        ''' Counting resumes after AS_RELAY_80, so EGG_ROOM is 268.
        ''' </summary>
        EGG_ROOM
        ATTIC
        OUTSIDE

        _3RD_BROOD
        _2ND_BROOD
        _1ST_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL
        SET_TEMPERATURE
    End Enum

    ''' <summary>
    ''' The members are unnumbered, so CO2 is 23 here against 22 in the 4.06 module: EggRoomHumidity
    ''' takes 22 and moves every later sensor up by one, and ExhaustPressure is 29.
    ''' </summary>
    Public Enum AnalogSensorsCodes
        None
        Temperature1
        Temperature2
        Temperature3
        Temperature4
        Temperature5
        Temperature6
        Temperature7
        Temperature8
        Temperature9
        Temperature10
        Temperature11
        Temperature12
        Temperature13
        Temperature14
        Temperature15
        Temperature16
        Temperature17
        Temperature18
        HumidityIn1
        HumidityIn2
        HumidityOut
        EggRoomHumidity
        CO2
        Light
        CircuitBreaker
        VentPosition1
        VentPosition2
        Power
        ExhaustPressure
    End Enum

End Module
