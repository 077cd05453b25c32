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

''' <summary>
''' GrowthDay's grid: a label column and a value column; rows day, flock number and new flock.
''' The *Col names are the same rows as the *Row names, as GrowthDay indexes the grid (row, col).
''' </summary>
Public Enum GrowthDayDgv
    HeaderCol = 0
    ValueCol = 1
    GridColumnCount = 2
    DayRow = 0
    FlockRow = 1
    FlockNewRow = 2
    GridRowCount = 3
    DayCol = DayRow
    FlockCol = FlockRow
    FlockNewCol = FlockNewRow
End Enum

''' <summary>
''' The new flock combo: choice 0 (PP_CONTROL_MODE14 / PP_Flock_Combo0) starts no new flock.
''' </summary>
Public Enum enumFlockNewCombo
    NothingSelected = 0
End Enum

''' <summary>
''' ScaleLayout's grid: the channel number column and the bin choice column.
''' </summary>
Public Enum IntruderScaleLayoutDgv
    HeaderCol = 0
    ValueCol = 1
    GridColumnCount = 2
End Enum

''' <summary>
''' The pig controller's hot key numbers, as cControl_PlatinumPigs asks them: its temperature and
''' humidity hot key is the 2.23/4.0x one (0).
''' </summary>
Public Enum eControllerHotKeys
    HK_TempAndHumid = Ralsator.modConsts.HotKeys.HK_TempAndHumidity
End Enum
