''' <summary>
''' CURRENT_SENSE, CARD_CURRENT_SENSE and CARD_N_O_CURRENT all equal 5.
''' </summary>
Public Enum RelayCardType As Byte
    NOT_AVIALBLE = 0
    NORMALY_OPEN
    NORMALY_CLOSE
    WINTCH
    EMERGENCY
    CURRENT_SENSE
    CARD_CURRENT_SENSE = 5
    CARD_N_O_CURRENT = 5
    CARD_N_C_CURRENT = 6
    CARD_W_CURRENT = 7
    CARD_EMERGENCY_CURRENT = 8
    END_OF_RELAY_CARD_TYPE = 9

    ''' <summary>
    ''' RSU and CARD2_SCALE lie above END_OF_RELAY_CARD_TYPE (9).
    ''' </summary>
    RSU = 104
    CARD2_SCALE = 105
End Enum
