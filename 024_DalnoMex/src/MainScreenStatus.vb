''' <summary>
''' Main screen states numbered in declaration order from IDLE (0) to One_House (15), with no
''' aliases.
''' </summary>
Public Enum MainScreenStatus As Integer
    IDLE = 0
    RUNNING
    DONE_OK
    DONE_FAILED
    TRY_RECONNECT_CONTROLLERS
    RECONNECTING
    FREEZE
    START_READ_ALARMS
    READING_ALARMS
    READ_ALARMS_DONE
    NETWORK_FAILURE
    COMMUNICATION_FAILURE
    SEARCH_CONTROLLERS
    REQUEST_TO_DISCONNECT
    REQUEST_TO_DISCONNECT_BY_USER
    One_House
End Enum
