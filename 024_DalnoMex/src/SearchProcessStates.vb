''' <summary>
''' Values 0 to 13 follow declaration order, so inserting a member renumbers every later state.
''' </summary>
Public Enum SearchProcessStates As Integer
    IDLE = 0
    START
    PING_CONTROLLERS_PROCESS
    SET_NEXT_CONTROLER_TO_LOAD
    GET_VERSION
    READ_SIGNATURE
    READ_SYSTEM_PROPERTY
    INITIALIZE_CONTROLLER
    CHECK_PASSWORD
    ASK_PASSWORD_FROM_USER
    LOAD_CONTROLLER_CONFIGURATION
    LOAD_CONTROLLER_SUCCEDD
    LOAD_CONTROLLER_FAILED
    DONE
End Enum
