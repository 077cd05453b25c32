''' <summary>
''' Values 0 to 10 follow declaration order. IDLE is 0 and the default.
''' </summary>
Public Enum ReconnectStates As Integer
    IDLE = 0
    IN_PROCESS
    PING
    GET_VERSION
    CHECK_PASSWORD
    ASK_PASSWORD_FROM_USER
    GET_RECEIVE_ONCE_DATA
    RELOAD_CONTROLLER_DATA
    RECONNECT_SUCCEED
    RECONNECT_FAILED
    DONE
End Enum
