Public Enum Alarm_Status As Byte
    ''' <summary>
    ''' RESET and _ON are 1 and 2 here, but AlarmState uses 2 for RESET and 1 for ACTIVE.
    ''' </summary>
    OFF = 0
    RESET = 1
    _ON = 2
End Enum
Public Enum AlarmState As Short
    OFF = 0
    ACTIVE = 1
    RESET = 2
    WAITING = 3
    IMMIDIATE = 4
    MSG_ONLY = 5
End Enum
