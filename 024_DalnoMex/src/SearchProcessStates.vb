''' <summary>
''' Search states 0 to 15, in which DONE is 13 and CheckController (14) and DoneLoadAllControllers
''' (15) come after it.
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
    CheckController
    DoneLoadAllControllers
    ''' <summary>
    ''' Of two similarly named aliases, LOAD_CONTROLLERS_CONFIGURATION is 3
    ''' (SET_NEXT_CONTROLER_TO_LOAD) while LoadControllerData is 10 (LOAD_CONTROLLER_CONFIGURATION).
    ''' DONE_SEARCH_PROCESS equals DONE (13), not DoneLoadAllControllers (15).
    ''' </summary>
    AskForPassword = ASK_PASSWORD_FROM_USER
    DONE_SEARCH_PROCESS = DONE
    FinishWithControllerFailure = LOAD_CONTROLLER_FAILED
    LOAD_FAILED = LOAD_CONTROLLER_FAILED
    FinishWithControllerSucceded = LOAD_CONTROLLER_SUCCEDD
    LOAD_SUCCEDED = LOAD_CONTROLLER_SUCCEDD
    GetControllerSignature = READ_SIGNATURE
    GetControllerVersion = GET_VERSION
    GetNextController = SET_NEXT_CONTROLER_TO_LOAD
    InitController = INITIALIZE_CONTROLLER
    LOAD_CONTROLLERS_CONFIGURATION = SET_NEXT_CONTROLER_TO_LOAD
    LoadControllerData = LOAD_CONTROLLER_CONFIGURATION
    PingProcess = PING_CONTROLLERS_PROCESS
End Enum
