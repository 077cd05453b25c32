Public Module modConsts

    ''' <summary>
    ''' Each field holds a byte for one card on this bus. The array stays Nothing until init is
    ''' called.
    ''' </summary>
    Public Structure L_BUS
        Dim RAIC11() As Byte ' Analog Input card '02 C 3 01 00 02 00 01 01 10 01 00 21 2D 23 AB
        Dim RAOC8 As Byte  ' LED Board             '02 C 2 01 00 02 00 01 01 08 00 00 93 21 1A AB
        Dim RDIC8 As Byte  ' Digital Inputs Board  '
        Dim RLCC4 As Byte  ' Light and Control Card'
        Dim RALC2 As Byte ' Alarm Card board
        Dim RPS As Byte     ' Power Sense board '02 C 2 0A 00 0D 00 01 02 00 00 00 22 07 BA AB
        Dim BUS As Byte    ' 1=int CAN , 2=Ext CAN
        Public Sub init()
            ' This gives two entries, index 0 and 1.
            ReDim RAIC11(0 To 1)
        End Sub
    End Structure

    ''' <summary>
    ''' Relays_Cards stays Nothing until init sizes it.
    ''' </summary>
    Public Class I_BUS
        Public Relays_Cards() As Byte    '3x1000,1x002'04 C 0B 03 00 0D 00 08 02 00 01 00 00 00 00 00 02 00 01 00 00 00 00 EB E5 00 92 CA 00 9F C6 AB
        Public Extension_Card As Byte '05 C 2 07 00 0D 00 01 01 08 00 00 85 19 1A AB
        Public Sub init()
            ' Sixteen entries, 0 to 15, the same as SWITCHED_CARDS.
            ReDim Relays_Cards(0 To 15)

        End Sub
    End Class

    ''' <summary>
    ''' Adds two emergency bytes and uses the init it inherits, so Relays_Cards is sized the same
    ''' way.
    ''' </summary>
    Public Class I_BUS_JUNYOR
        Inherits I_BUS

        Public Emergency_1 As Byte                '0D C 2 07 00 0D 00 01 01 08 00 00 85 19 1A AB
        Public Emergency_2 As Byte                '0D C 2 07 00 0D 00 01 01 08 00 00 85 19 1A AB
    End Class

    Public Structure PCI
        Dim LBus As L_BUS
        ''' <summary>
        ''' Typed as Object so it can hold either I_BUS or I_BUS_JUNYOR. The init call is late
        ''' bound.
        ''' </summary>
        Dim IBus As Object

        Public Sub init(ByVal PCIVersion As DalnoMex.TableVersion)
            LBus.init()
            IBus = New I_BUS
            ' Versions from Ver300 upward, and the 4.03 (CURRENT), 4.08 (V6) and 4.09 (V3) setup layouts whose
            ' ReceiveOnce reads the two emergency bytes, get the extended class.
            If PCIVersion >= DalnoMex.TableVersion.Ver300 OrElse PCIVersion = DalnoMex.TableVersion.CURRENT OrElse PCIVersion = DalnoMex.TableVersion.V6 OrElse PCIVersion = DalnoMex.TableVersion.V3 Then
                IBus = New I_BUS_JUNYOR
            End If
            ' Runs after the class is chosen, so the instance that is kept is the one that gets
            ' its array.
            IBus.init()
        End Sub
    End Structure

    Public Structure Relay_Card_Info
        Dim type As DalnoMex.SWITCHED_CARD_TYPE
        Dim status() As CARD_STATUS
        Dim relay_card_conected() As Boolean
        ''' <summary>
        ''' count is a single Integer and card_location is an Integer array. Both arrays stay
        ''' Nothing until sized.
        ''' </summary>
        Dim count, card_location() As Integer
    End Structure

    Public Enum CARD_POSITION_IN_SLOT
        ''' <summary>
        ''' 0 means no card. Slots run from 1 to 7.
        ''' </summary>
        Card_Not_Exist = 0
        First_Slot = 1
        Seconf_Slot = 2
        Third_Slot = 3
        Fourth_Slot = 4
        Fifth_Slot = 5
        Sixth_Slot = 6
        Seventh_slot = 7
        ' The names 4.03's PCI_Info uses: the pressure card sits in slot 8, the sound alarm
        ' switch after it.
        EMPTY_SLOT = Card_Not_Exist
        SLOT_8 = 8
        SLOT_SOUND_ALARM_SWITCH = 9
    End Enum

    Public Enum CARDS_NAMES
        Analog_Input_1
        Analog_Input_2
        Digital_Input
        Analog_Output
        Scale
        Pressure
        Alarm
        Extention
        AnalogInput = Analog_Input_1
        ' The relay extension card on the I-bus, as 4.03 asks for it.
        Relay_Card = Extention
        RelayExtetention = Extention
        cRelayExtension = Extention
    End Enum
    Public Enum CARD_STATUS
        NOT_EXIST = 0
        EXIST = 1
        ' The names 4.03's PCI_Info and RelayLayout_PCI use.
        CARD_NOT_EXISTS = NOT_EXIST
        NOT_CONNECTED = NOT_EXIST
        CARD_EXISTS = EXIST
    End Enum

    Public Const MAX_DAY As Int16 = 80
    Public Const STDCODES As Int16 = 255
    Public Const NOF_ANALOG_OUT As Byte = 8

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
        VARIABLE_STIR_FAN_1
        VARIABLE_STIR_FAN_2
        VARIABLE_STIR_FAN_3
        VARIABLE_STIR_FAN_4
        HEAT_DIMMER_1
        HEAT_DIMMER_2
        HEAT_DIMMER_3
        RETURN_VENT_1
        RETURN_VENT_2
        ' Outputs FarmNet's 2.23 controller asks for that this table gives no code for.
        HEATER_PERCENTAGE_VENT
        EZ_TUNNEL_STAGE_A_A_O
        Lamp_1_stepper_motor
        Lamp_1_relay_2
        Lamp_2_relay_3
        ' 4.03's names: its vent and curtain controller outputs (no code for them here) and
        ' its light dimmers.
        Vent_Controller_AO
        Curtains_Controller_AO
        ' 4.06's feed motor belt and drinkers sump motor outputs (no code for them here).
        FEED_MOTOR_BELT
        DRINKERS_SUMP_MOTOR
        EMPTY = NONE
        light1 = LIGHT_DIMMER_1
        light2 = LIGHT_DIMMER_2
        light3 = LIGHT_DIMMER_3
        light4 = LIGHT_DIMMER_4
        ' 4.05's names of the four light dimmers.
        Light_A = LIGHT_DIMMER_1
        Light_B = LIGHT_DIMMER_2
        Light_S = LIGHT_DIMMER_3
        Light_D = LIGHT_DIMMER_4
    End Enum

    Public Enum Installed_Scales
        NONE
        SCALE_1
        SCALE_2
        FEED_BIN_1
        FEED_BIN_2
        FEED_BIN_3
        FEED_BIN_4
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
        HumidityIn
        HumidityOut
        CO2
        Light
        CircuitBreaker
        VentPosition1
        VentPosition2
        Power
        NumberOfSensors
    End Enum

    Public Enum DigitalSensorsCodes
        None
        WaterMeter1
        WaterMeter2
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
        NOF_DIGITAL_SENSORS
    End Enum

    ''' <summary>
    ''' The values are implicit 0 and 1, then 6 and 7. Emergency_Card_2 follows Emergency_Card_1 at
    ''' 7.
    ''' </summary>
    Public Enum EMERGENCY_CARD_POSITION_AND_EXISTING
        None_Exist
        Both_exist
        Emergency_Card_1 = 6
        Emergency_Card_2
    End Enum

    Public Const TOTAL_HISTORY As Int16 = 44
    Public Const HISTORY_SIZE As Int16 = 10000
    Public Const EVENTS_TYPE As Int16 = 50
    Public Const EVENT_SIZE As Int16 = 999
    Public Const ALARM_SIZE As Int16 = 250

    Public Enum HISTORY_TABLES
        TemperatureHistory
        HumidityHistory
        MortalityHistory
        HeatersHistory
        RadiantHeatersHistory
        WaterHistory
        FeedHistory
        ScalesHistory
        AlarmsHistory
        EventsHistory

        HistoryView
        ''' <summary>
        ''' Stays last so that its value, 11, counts the tables before it.
        ''' </summary>
        NOF_TABLES
    End Enum

    ' HISTORY_VIEW_ITEMS stands in enmHistoryViewItems.vb with the attic items and LEVEL; this copy stays out.
#If False Then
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

        OUTSIDE_MIN
        OUTSIDE_AVG
        OUTSIDE_MAX

        HUMIDITY_IN_MIN
        HUMIDITY_IN_AVG
        HUMIDITY_IN_MAX

        HUMIDITY_OUT_MIN
        HUMIDITY_OUT_AVG
        HUMIDITY_OUT_MAX

        WATER_CON
        FEED_CON

        ''' <summary>
        ''' Evaluates to 44, the number of items before it. Adding an item shifts this value and
        ''' every value after the insertion.
        ''' </summary>
        BROWSER_ITEMS
    End Enum
#End If

    ''' <summary>
    ''' Same names as SiloStatus but with values 0 and 1 instead of 4 and 5. The two enums cannot be
    ''' cast into each other without mapping.
    ''' </summary>
    Public Enum SiloStatusHk
        Filling
        Emptying
    End Enum
    Public Enum SiloStatus
        Filling = 4
        Emptying
    End Enum


    Public Enum LevelControl
        CM_ByDay
        CM_ByTime
        CM_SoftMin
        CM_NONE
        ''' <summary>
        ''' The level control that has set points (Sys_SoftMinMaxLevel), as DalnoMex.LevelControl names it.
        ''' </summary>
        BY_DAY_TIME = CM_ByDay
    End Enum

    ''' <summary>
    ''' Hot key numbers, as the 2.23 controller numbers its hot keys (0 temperature and humidity,
    ''' 3 scales, 4 light, 5 analog outputs) and the 4.03 one adds its own (6 water and feed,
    ''' 7 air status); feed bin and stir fan come after them.
    ''' </summary>
    Public Enum HotKeys
        HK_TempAndHumidity = 0
        HK_Scales = 3
        HK_Light = 4
        HK_AnalogOutput = 5
        HK_WatreAndFeed = 6
        HK_AirStatus = 7
        HK_FeedBin = 8
        HK_StirFan = 9
    End Enum

    Public Const SWITCHED_CARDS As Int16 = 16
    Public Const NOF_RELAYS As Int16 = 81

    ''' <summary>
    ''' Members are numbered implicitly: HEAT1 is 1, RADIANT1LOW is 17, TUN_FAN1 is 65. Inserting a
    ''' member shifts every later value except AS_RELAY_80, which is fixed at 220.
    ''' </summary>
    Public Enum Relays As Int16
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
        AS_RELAY_1
        AS_RELAY_80 = 220

        ''' <summary>
        ''' Relays FarmNet's 2.23 controller asks for that this table gives no code for. They
        ''' follow every code a byte can hold (256 up), so none of them is found in a relay layout.
        ''' Each range the controller walks (Start To End) keeps its order and count.
        ''' </summary>
        FAN_1_HI = 256
        FAN_1_LO
        FAN_2_HI
        FAN_2_LO
        FAN_3_HI
        FAN_3_LO
        FAN_DIRECTIONAL_Start
        FAN_DIRECTIONAL_End
        GENERIC_1
        GENERIC_16 = GENERIC_1 + 15
        MIN_VENT_ZONE_3
        ''' <summary>
        ''' Codes below it count as temperature related: every layout code is.
        ''' </summary>
        MIXING_DAMPER
        Fan_1_inlet_1
        CO2
        Venti_1_off_change_over
        Primer_terminal_2
        Cooling_1
        Cooling_10 = Cooling_1 + 9
        Solenoid_3
        Neutralization_terminal_2
        Board_3_input_1
        Board_3_input_8 = Board_3_input_1 + 7
        Board_7_output_5
        Board_7_output_8 = Board_7_output_5 + 3
        Lamp_1_relay_1
        Lamp_1_relay_2
        Lamp_2_relay_1
        Lamp_2_relay_2
        Lamp_3_relay_1
        Lamp_3_relay_2
        Lamp_3_relay_4 = Lamp_3_relay_1 + 3

    End Enum

    Public Enum SWITCH_STATUS
        SWITCH_OFF = 0
        SWITCH_ON = 1
        SWITCH_AUTO_OFF = 2
        SWITCH_AUTO_ON = 3
        SWITCH_NOT_EXIST = 4
    End Enum

    Public Const TOTAL_AS_RELAY As Int16 = 40
    Public Const TOTAL_AS_RELAY_80 As Int16 = 80
    Public Const TOTAL_RELAY_DEVICES As Int16 = 170
    Public Const TOTAL_RELAY_DEVICES_80 As Int16 = 210
    Public Const TOTAL_TUNNEL_FANS As Int16 = 20
    Public Const TOTAL_EXH_FANS As Int16 = 10
    Public Const TOTAL_LIGHT As Int16 = 4
    Public Const TOTAL_LIGHT_DIMMER As Int16 = 4
    Public Const TOTAL_VAR_FANS As Int16 = 4
    Public Const TOTAL_VAR_STIR_FAN As Int16 = 2
    Public Const TOTAL_STIR_FAN As Int16 = 15
    Public Const TOTAL_FEED_LINE As Int16 = 4
    Public Const TEMP_SETTING As Int16 = 136
    Public Const TEMP_INPUT As Int16 = 144
    Public Const CURVE_SIZE As Int16 = 30

    Public Const TOTAL_WATER As Int16 = 2
    Public Const TOTAL_FEED As Int16 = 2
    Public Const TOTAL_AUGER As Int16 = 2
    Public Const ALARM_TYPE As Int16 = 124
    Public Const MAX_SCREEN_ROW As Int16 = 67
    Public Const MAX_ANALOG_OUT As Int16 = 7

    Public Const NATURAL As Int16 = 252
    Public Const TUNNEL As Int16 = 253
    Public Const SET_TEMPERATURE As Int16 = 254

    ''' <summary>
    ''' Each Ver301 value is one higher than the matching constant above it.
    ''' </summary>
    Public Const NATURAL_Ver301 As Int16 = 253
    Public Const TUNNEL_Ver301 As Int16 = 254
    Public Const SET_TEMPERATURE_Ver301 As Int16 = 255

    ''' <summary>
    ''' Consecutive codes from 247 to 251.
    ''' </summary>
    Public Const OUTSIDE As Int16 = 247
    Public Const BROOD_3RD As Int16 = 248
    Public Const BROOD_2ND As Int16 = 249
    Public Const BROOD_1ST As Int16 = 250
    Public Const FULL_HOUSE As Int16 = 251

    Public Const TOTAL_EXT_SYS As Int16 = 4

    ''' <summary>
    ''' Indexed by position from 0 to 5. An index outside that range throws.
    ''' </summary>
    Public RelayCardTypeNames As String() = New String() {"Does Not Exist", "Normaly Open Relay", _
                                                          "Normaly Close Relay", "Vent Board/Curtain Relay", _
                                                          "Emergency Relay", "Current Sense"}

End Module
