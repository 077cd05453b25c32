''' <summary>
''' Two separate alarm scales. Alarm_Status (Byte) has only the values OFF 0, RESET 1 and _ON 2, and
''' every other name aliases one of them; AlarmState (Short) runs 0–7 with two aliases. RESET is 1
''' in one enum and 2 in the other, so convert by name, not by casting the number.
''' </summary>
Public Enum Alarm_Status As Byte
    OFF = 0
    RESET = 1
    _ON = 2
    ALARM_STATUS_NO_ALARM = OFF
    AS_No_Alarms = OFF
    AS_No_Active_Alarms = OFF
    AS_No_Reset_Alarms = OFF
    NO_ERROR = OFF
    NoAlarm = OFF
    NONE_CTR_ALARM = OFF
    ALARM_IGNORE = OFF
    ALARM_STATUS_RESET = RESET
    SOLVED_ALARM = RESET
    NoneCriticalAlarm = RESET
    ALARM_LOW = RESET
    AS_Reset_Alarms = RESET
    Ignore = RESET
    ALARM_STATUS_ON = _ON
    ACTIVE_ALARM = _ON
    Critical_Alarm = _ON
    ALARM_HIGH = _ON
    AS_Active_Alarms = _ON
    [ON] = _ON
    [ERROR] = _ON
    Exists = _ON
    ALARM = _ON
    current_alarm = _ON
    NewAlarm = _ON
    UNACKNOWLEDGE_CTR_ALARM = _ON
End Enum
Public Enum AlarmState As Short
    OFF = 0
    ACTIVE = 1
    RESET = 2
    WAITING = 3
    IMMIDIATE = 4
    MSG_ONLY = 5
    AS_Active_alarms_bmsk
    AS_Inactive
    AS_Active = ACTIVE
    AS_Acknowledge = RESET
End Enum
