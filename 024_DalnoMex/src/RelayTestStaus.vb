''' <summary>
''' Seven relay-test states numbered 0 to 6; all the later names are aliases.
''' </summary>
Public Enum RelayTestStaus As Integer
    IDLE = 0
    FINISH
    READ_OK
    READ_FAILED
    READ_TABLE
    READ_ERROR
    Cancel
    ''' <summary>
    ''' The aliases map many names onto the seven values: InProcces equals IDLE (0), Off equals
    ''' Cancel (6) while Is_Off equals FINISH (1), and WaitForReply, Retry and Show all equal
    ''' READ_TABLE (4).
    ''' </summary>
    Idel = IDLE
    InProcces = IDLE
    WaitForReply = READ_TABLE
    timerRelayTestTick_in_process = READ_TABLE
    relay_test_idle = IDLE
    Is_Off = FINISH
    Off = Cancel
    No_Relay_Test = FINISH
    Success = READ_OK
    Lable_Updated = READ_OK
    Show = READ_TABLE
    timerRelayTestTick_finished = READ_OK
    ReadingRelaysTestDataFailed = READ_FAILED
    NoData = READ_FAILED
    Failure = READ_FAILED
    ErrorReadingRelaysTestDataFailed = READ_ERROR
    CommunicationFailure = READ_ERROR
    Retry = READ_TABLE
    Read = READ_TABLE
    Wiat_To_Do_Get_Table = READ_TABLE
    LoadedAndNotTransmitted = READ_TABLE
End Enum
