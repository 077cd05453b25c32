''' <summary>
''' All is -1. The COMM parts take 0 to 4 and the GENERAL parts take 5 to 11.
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
End Enum
