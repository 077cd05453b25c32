''' <summary>
''' Logger ids fall in two blocks: application loggers 0 to 6 and communication loggers starting at
''' 7.
''' </summary>
Public Enum Loggers_Type As Integer
    APPLICATION_MODULS = 0
    LogEfficiency
    LogCollect
    LogControllerMng
    LogNetwork
    LogSearch
    LogMainScreen

    COMMUNICATION_MODULS = 7
    LogTrasWithControlllerRcv
    LogTrasWithControlllerTrns
    LogModemSync
End Enum
