''' <summary>
''' The 4.06 codes this library's tables use.
''' Analog_Outputs: the speed and inlet outputs come first (AnalogOutput lists NONE to
''' VENT_SPEED), the variable stir fans start at 9 (AnalogOutput treats 9 to 12 as stir fans).
''' HK_AnalogOutoput adds VARIABLE_HEAT_1 to VARIABLE_STIR_FAN_4; StirFanLevels looks for the
''' fan outputs FAN_VENT_28_AO to JET_AO.
''' Relays: the 4.05's codes (COOL1 110 to FAIL_SAFE 178, LIGHT1 148, WATER_LINE1 165), which the
''' 4.06's own tables and cControl_406 name by number (Sys_Light 148-151, Sys_NippleFlushing 164 +
''' line, EmergencySetting_PCI's fans 65-109, the main screen's groups) and the 4.08 and 4.09, which
''' run these tables, install. The names only the 4.06 has share a code where their users need it:
''' TRICKL is STIRFAN1 (StirFanLevels counts fan modes from TRICKL, which Ralsator's click writes at
''' the fan's code less 95), STIRFAN1 to VARIABLE_STIR_FAN_4 the 15 codes 95-109 (HK_StirFan's 15
''' FanModes, the last four the variable stir fans), Watering_Fan the last of them (TUN_FAN1 to
''' Watering_Fan the fans, 65-109), IND_LIGHT12 and AIR_HEADER_2 LIGHT4 (LightForFeedDays' four
''' masks, HK_Light's NofRelays light relays), END_FEED DRINK_LINE_DN (LIGHT1 to END_FEED the timed
''' outputs); NATURAL to CIRC_PAD the stages TempTimerSettings offers. The shared names stand in
''' the order in which Mono's ToString gives each code the device's own name (Relay Layout's).
''' AnalogSensorsCodes: the combo lists of AnalogSensors, in card order, None to Temperature25.
''' </summary>
Public Module modConsts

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
        TRICKL = STIRFAN1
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
        VARIABLE_STIR_FAN_1
        VARIABLE_STIR_FAN_2
        VARIABLE_STIR_FAN_3
        Watering_Fan
        VARIABLE_STIR_FAN_4 = Watering_Fan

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

        LIGHT1
        LIGHT2
        LIGHT3
        LIGHT4
        IND_LIGHT12 = LIGHT4
        AIR_HEADER_2 = LIGHT4

        AUGER1
        AUGER2
        AUGER3
        AUGER4

        FEEDER_WIN_OP
        FEEDER_WIN_CL

        FEED_LINE_UP
        FEED_LINE_DN

        DRINK_LINE_UP
        END_FEED
        DRINK_LINE_DN = END_FEED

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

        AS_RELAY_1
        AS_RELAY_40 = AS_RELAY_1 + 39
        AS_RELAY_80 = AS_RELAY_40 + 40

        ATTIC
        OUTSIDE
        _3RD_BROOD
        _2ND_BROOD
        _1ST_BROOD
        FULL_HOUSE
        NATURAL
        TUNNEL
        SET_TEMPERATURE
        CIRC_TIMER_ON_OFF
        VENT_FLAP
        CIRC_PAD

        FAN_ON_ZERO
        TANK
        ON2
        HEATER6
        LP
        EXTRACTION_OP
    End Enum

    ''' <summary>
    ''' The light relays HK_Light lists, LIGHT1 to AIR_HEADER_2.
    ''' </summary>
    Public Const NofRelays As Integer = Relays.AIR_HEADER_2 - Relays.LIGHT1 + 1

    Public Enum Analog_Outputs
        NONE = 0
        VARIABLE_SPEED_1
        VARIABLE_SPEED_2
        VARIABLE_SPEED_3
        VARIABLE_SPEED_4
        VARIABLE_INLET_1
        VENT_SPEED
        VARIABLE_HEAT_1
        VARIABLE_STIR_FAN_1 = 9
        VARIABLE_STIR_FAN_2
        VARIABLE_STIR_FAN_3
        VARIABLE_STIR_FAN_4
        VARIABLE_STIR_FAN7_BATCH
        FAN_VENT_28_AO
        JET_AO
        ' The light dimmer outputs of FarmNet's cControl_406, in its order.
        LIGHT_UP
        LIGHT_DOWN
        LIGHT_BREEDING
        Lignt5
        ' cControl_408 pairs these with the same four lights.
        Light_1 = LIGHT_UP
        Light_2 = LIGHT_DOWN
        Light_3 = LIGHT_BREEDING
        Light_4 = Lignt5
    End Enum

    ''' <summary>
    ''' The hot keys FarmNet's cControl_406 names, the numbers of Ralsator's HotKeys.
    ''' </summary>
    Public Enum HotKeysValues
        Light = Ralsator.modConsts.HotKeys.HK_Light
        Analog_Output = Ralsator.modConsts.HotKeys.HK_AnalogOutput
        StirFans = Ralsator.modConsts.HotKeys.HK_StirFan
    End Enum

    ''' <summary>
    ''' The main screen items FarmNet's cControl_406 updates: each is the DalnoMex key its value is
    ''' shown under. The relay counts from LightStoryRelays on have no DalnoMex key yet; their
    ''' numbers lie above every key, so UpdateItemValueByKey finds no item for them.
    ''' </summary>
    Public Enum MainScreenParameters
        TargetPressure = MainScreenParametersKeys.Target_Pressure
        TunnelTemp = MainScreenParametersKeys.Tunnel_Temperature
        StaticPressure = MainScreenParametersKeys.Static_Pressure
        CircuitBreaker = MainScreenParametersKeys.Circuit_Breaker_Temp
        humidity1 = MainScreenParametersKeys.Humidity_1
        humidity2 = MainScreenParametersKeys.Humidity_2
        humidity_avg = MainScreenParametersKeys.Inside_Humidity
        humidity_out = MainScreenParametersKeys.Outside_Humidity
        CurtainState = MainScreenParametersKeys.Curtain_1_Position
        Curtain2State = MainScreenParametersKeys.Curtain_2_Position
        Curtain3State = MainScreenParametersKeys.Curtain_3_Position
        Curtain4State = MainScreenParametersKeys.Curtain_4_Position
        Curtain5State = MainScreenParametersKeys.Curtain_5_Position
        Curtain6State = MainScreenParametersKeys.Curtain_6_Position
        Curtain7State = MainScreenParametersKeys.Curtain_7_Position
        Curtain8State = MainScreenParametersKeys.Curtain_8_Position
        LightStoryRelays = MainScreenParametersKeys.LightStoryRelays
        LightSideRelays = MainScreenParametersKeys.LightSideRelays
        LightTunnelRelays = MainScreenParametersKeys.LightTunnelRelays
        FanStoryRelays = MainScreenParametersKeys.FanStoryRelays
        FanSideRelays = MainScreenParametersKeys.FanSideRelays
        FanTunnelRelays = MainScreenParametersKeys.FanTunnelRelays
        OpenerStoryRelays = MainScreenParametersKeys.OpenerStoryRelays
        OpenerSideRelays = MainScreenParametersKeys.OpenerSideRelays
        OpenerTunnelRelays = MainScreenParametersKeys.OpenerTunnelRelays
        Boiler1Relays = MainScreenParametersKeys.Boiler1Relays
        Boiler2Relays = MainScreenParametersKeys.Boiler2Relays
        Boiler3Relays = MainScreenParametersKeys.Boiler3Relays
        Boiler4Relays = MainScreenParametersKeys.Boiler4Relays
        FoggingPumpRelays1 = MainScreenParametersKeys.FoggingPumpRelays1
        FoggingPumpRelays2 = MainScreenParametersKeys.FoggingPumpRelays2
        FoggingPumpRelays3 = MainScreenParametersKeys.FoggingPumpRelays3
        CoolingPad1Relays = MainScreenParametersKeys.CoolingPad1Relays
        CoolingPad2Relays = MainScreenParametersKeys.CoolingPad2Relays
        CoolingPadPadFanRelays = MainScreenParametersKeys.CoolingPadPadFanRelays
        CoolingPadSideFansRelays = MainScreenParametersKeys.CoolingPadSideFansRelays
    End Enum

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
        CO2
        Light
        CircuitBreaker
        VentPosition1
        VentPosition2
        Power
        Temperature19
        Temperature20
        Temperature21
        Temperature22
        Temperature23
        Temperature24
        Temperature25
    End Enum

End Module
