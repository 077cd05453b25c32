''' <summary>
''' Same names and values 0 to 5 as the first six RelayCardType members.
''' </summary>
Public Enum SWITCHED_CARD_TYPE As Byte
    NOT_AVIALBLE = 0
    NORMALY_OPEN
    NORMALY_CLOSE
    WINTCH
    EMERGENCY
    CURRENT_SENSE
End Enum
