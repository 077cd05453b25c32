''' <summary>
''' Relay card codes held in a byte: base types are 0 to 9, and a separate block starts at 104.
''' </summary>
Public Enum RelayCardType As Byte
    NOT_AVIALBLE = 0
    NORMALY_OPEN
    NORMALY_CLOSE
    WINTCH
    EMERGENCY
    CURRENT_SENSE
    ''' <summary>
    ''' CARD_CURRENT_SENSE and CARD_N_O_CURRENT share 5 with CURRENT_SENSE, and the explicit values
    ''' 5 to 8 keep the current-sensing variants together.
    ''' </summary>
    CARD_CURRENT_SENSE = 5
    CARD_N_O_CURRENT = 5
    CARD_N_C_CURRENT = 6
    CARD_W_CURRENT = 7
    CARD_EMERGENCY_CURRENT = 8
    ''' <summary>
    ''' END_OF_RELAY_CARD_TYPE is 9, one past the last base code, so a test below it covers 0 to 8
    ''' but not RSU or anything after it.
    ''' </summary>
    END_OF_RELAY_CARD_TYPE = 9

    RSU = 104
    CARD2_SCALE = 105
    ''' <summary>
    ''' These members continue after CARD2_SCALE, from BIPOLAR_TYPE1 (106) to WinchDriver (135).
    ''' </summary>
    BIPOLAR_TYPE1
    BIPOLAR_TYPE2
    CardBoxMROH
    CH_16
    Cooling
    DAMPER_CARD
    data_only_card
    data_only_relay_NC_card
    data_only_relay_NO_card
    data_relay_16_NC_card
    data_relay_16_NO_card
    Heating
    Humidity
    LATCHED
    MULTI_RELAY
    NoAlarmDesignedCard
    OLIFTING
    PressureTransducerValve2
    PressureTransducerValve3
    RELAY_CARD_I
    RELAY_CARD_II
    RELAY_CARD_III
    RTD_CARD
    Scale
    SLIDER
    Stage_Relay
    SWITCH_TYPE_R8
    VALVE_CARD
    VentCurtainCard
    WinchDriver
    ''' <summary>
    ''' Aliases: None, Unknown and No_Card are all 0, and Scale2 is 105, which is distinct from
    ''' Scale (129).
    ''' </summary>
    No_Card = NOT_AVIALBLE
    None = NOT_AVIALBLE
    Unknown = NOT_AVIALBLE
    NO_SwitchCard = NORMALY_OPEN
    NC_SwitchCard = NORMALY_CLOSE
    WinchRelay = WINTCH
    NC_EmergencyCard = EMERGENCY
    Config_Emergency = EMERGENCY
    CURRENT_SENSOR = CURRENT_SENSE
    WINTCH_CURRENT = CARD_W_CURRENT
    Scale2 = CARD2_SCALE
End Enum
