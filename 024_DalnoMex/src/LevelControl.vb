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
    MIN_MAX_WEIGHT
    BY_DAY_TIME = CM_ByDay
    ' The Platinum Pro's names (MinMaxLevel picks the table by them, MinMaxLevelDay its layout):
    ' by day (time and day), by day with the curve (level), soft (scale), by weight (flow).
    TimeAndDayCurve = CM_ByDay
    Level = CM_ByDayCurve
    Scale = CM_SoftMin
    Flow = CM_ByWeight
    DayCurve = CM_ByDayCurve
    Time = CM_ByDay
    TimeCurve = CM_ByTime
    SOFT = CM_SoftMin
    SoftMin = CM_SoftMin
    ByWeight = CM_ByWeight
    BY_WEIGHT_BIN = CM_ByWeight
    WeightCurve = CM_ByWeight
End Enum
