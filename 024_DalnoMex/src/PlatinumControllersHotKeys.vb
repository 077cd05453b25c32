''' <summary>
''' Hot key ids 0 to 15, with two aliases placed within the list.
''' </summary>
Public Enum PlatinumControllersHotKeys As Integer
    TemperatrueAndHumidity = 0
    CurveStatus
    CurtainsPosition
    ScalesAndFeed
    Scales = ScalesAndFeed
    ''' <summary>
    ''' This member follows the alias Scales (3), so its value is 4; in the same way, FeedScale
    ''' after ZoneInlet (10) is 11.
    ''' </summary>
    LightStatus
    AnalogOutputStatus
    WaterAndFeedStatus
    AirStatus
    FeedBin
    StirFan
    EggRoom
    ZoneInlet = EggRoom
    FeedScale
    Natural
    EggRoomPro
    EggCounter
    WaterMeter
End Enum
