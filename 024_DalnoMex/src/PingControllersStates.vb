' PING CONTROLLERS PROCESS
''' <summary>
''' Values 0 to 6 follow declaration order. IDLE is 0 and the default.
''' </summary>
Public Enum PingControllersStates As Integer
    IDLE = 0
    START
    SET_NEXT_CONTROLER_PING_TARGET
    PING_CONTROLLER
    PING_CONTROLLER_OK
    PING_CONTROLLER_FAILED
    DONE
End Enum
