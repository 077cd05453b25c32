''' <summary>
''' Command numbers of the Smart controller's tables that its table classes take by name. The
''' other Smart tables write their numbers as literals (main screen 11, receive once 12, history
''' index 14, history 15, target humidity 19, alarm 20, test 22, minimum ventilation 24, settings
''' 26, system 27); these take free numbers of the same range.
''' </summary>
Public Enum Command As Short
    SmartCurveClassic = 16
    SmartCurveEdul = 17
    SmartContolGrowthDay = 21
    SmartCal = 23
    SmartCurveEvo = 25
End Enum
