''' <summary>
''' Relay states 0 to 14, followed by aliases.
''' </summary>
Public Enum RelayStatus As Byte
    OFF = 0
    _ON
    AUTO_OFF
    AUTO_ON
    FAULT
    NOT_EXIST
    CLOSED_BY_ADAMS
    CLOSED_BY_COM
    MANUAL
    ManualAutoClosed
    Normal
    OFF_WITHOUT_ALARM
    OPENED_BY_ADAMS
    OPENED_BY_COM
    Test_And_Interlock
    ''' <summary>
    ''' OPENED and ManualOpen are 0 (OFF), while CLOSED and ManualClosed are 1 and AutoClosed is 3,
    ''' so a closed name shares its value with an on state.
    ''' </summary>
    OPENED = OFF
    ManualOpen = OFF
    [ON] = _ON
    ON_STATUS = _ON
    Manual_ON = _ON
    CLOSED = _ON
    ManualClosed = _ON
    AutoClosed = AUTO_ON
    AutoOpen = AUTO_OFF
End Enum
