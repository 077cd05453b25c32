''' <summary>
''' Values 0 to 5 follow declaration order. IDLE is 0 and the default.
''' </summary>
Public Enum RelayTestStaus As Integer
    IDLE = 0
    FINISH
    READ_OK
    READ_FAILED
    READ_TABLE
    READ_ERROR
    Cancel
    LoadedAndNotTransmitted
    Read
    Retry
    Show
    Idel = IDLE
    InProcces = IDLE
    WaitForReply = IDLE
    timerRelayTestTick_in_process = IDLE
    Wiat_To_Do_Get_Table = IDLE
    timerRelayTestTick_finished = FINISH
    Is_Off = FINISH
    Off = FINISH
    No_Relay_Test = FINISH
    relay_test_idle = FINISH
    Success = READ_OK
    Lable_Updated = READ_OK
    ReadingRelaysTestDataFailed = READ_FAILED
    NoData = READ_FAILED
    Failure = READ_FAILED
    ErrorReadingRelaysTestDataFailed = READ_ERROR
    CommunicationFailure = READ_ERROR
End Enum
