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
End Enum
