Public Class modConsts
    ''' <summary>
    ''' Bins start at 3, so ScaleLayout treats any stored value above 2 as a selected bin.
    ''' </summary>
    Public Enum Installed_Scales_Pigs
        NONE = 0
        FEED_BIN_1 = 3
        FEED_BIN_2 = 4
        FEED_BIN_3 = 5
        FEED_BIN_4 = 6
    End Enum
Public Enum LevelControl
    CM_ByDay
    CM_ByDayCurve
    CM_ByTime
    CM_SoftMin
    CM_ByWeight
    CM_NONE
End Enum
End Class
