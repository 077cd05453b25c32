''' <summary>
''' Preference sections: All is -1, the COMM_ parts are 0 to 4, and the GENERAL_ parts are 5 to 11.
''' </summary>
Public Enum Preferences_Parts As Integer
    All = -1
    COMM_ALL = 0
    COMM_COMMON
    COMM_LOCAL
    COMM_MODEM
    COMM_INTERNET

    GENERAL_ALL = 5
    GENERAL_ALL_SYSTEM
    GENERAL_MAINSCREEN
    GENERAL_HISTORY
    GENERAL_COMMUNICATOR
    GENERAL_SEARCH
    GENERAL_DEBUG
    ''' <summary>
    ''' These are aliases only; for example, common_communication_params is 1 and
    ''' MainScreenParameters is 7, and no alias is given for COMM_LOCAL.
    ''' </summary>
    clear_all = All
    Communication_Settings = COMM_ALL
    common_communication_params = COMM_COMMON
    modem_communication_params = COMM_MODEM
    internet_communication_params = COMM_INTERNET
    General_Settings = GENERAL_ALL
    MainScreenParameters = GENERAL_MAINSCREEN
End Enum
