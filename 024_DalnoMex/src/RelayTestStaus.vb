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
    InProcces
    Is_Off
    Lable_Updated
    LoadedAndNotTransmitted
    NoData
    Off
    Read
    Retry
    Show
    timerRelayTestTick_in_process
    WaitForReply
    Wiat_To_Do_Get_Table
    Idel = IDLE
    relay_test_idle = IDLE
    No_Relay_Test = IDLE
    timerRelayTestTick_finished = FINISH
    Success = READ_OK
    ReadingRelaysTestDataFailed = READ_FAILED
    ErrorReadingRelaysTestDataFailed = READ_FAILED
    Failure = READ_FAILED
    CommunicationFailure = READ_ERROR
End Enum
