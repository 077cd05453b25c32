''' <summary>
''' Stored as a Short. CM_ByDay is 0 and the default, and CM_NONE, the last member, is 5.
''' </summary>
Public Enum LevelControl As Short
    CM_ByDay = 0
    CM_ByDayCurve
    CM_ByTime
    CM_SoftMin
    CM_ByWeight
    CM_NONE
    Air
    ByWeight_Future
    Flow
    Level
    MIN_MAX_WEIGHT
    Scale
    TimeAndDayCurve
    BY_DAY_TIME = CM_ByDay
    DayCurve = CM_ByDayCurve
    Time = CM_ByTime
    TimeCurve = CM_ByTime
    SOFT = CM_SoftMin
    SoftMin = CM_SoftMin
    ByWeight = CM_ByWeight
    BY_WEIGHT_BIN = CM_ByWeight
    WeightCurve = CM_ByWeight
End Enum
