''' <summary>
''' Codes of the ScaleLayout table (52), one byte per scale, shown as PPE_Scale_Combo0 to 4. Codes
''' 3 and 4 are the feed bin scales (see ScaleCalibration and SystemParameters.feed_bin_define).
''' </summary>
Public Enum ScaleTypes As Byte
    FeedBin = 3
    FeedBinControl = 4
    Feed_Silo1 = FeedBin
    Feed_Silo2 = FeedBinControl
End Enum

''' <summary>
''' The level control modes MinMaxLevelWeight draws: by weight, or else by flex weight.
''' </summary>
Public Enum eBaseChartType
    STR_MIN_MAX_WEIGHT = LevelControl.CM_ByWeight
End Enum

''' <summary>
''' Values written to the hot-key flag (HotKeyFlag, table 121) before the hot-key block is read.
''' Every hot-key screen asks for the block with 1 (HotKeys, HK_AnalogStatus, HK_NaturalStatus);
''' the curve and curtain screens name the part they show.
''' </summary>
Public Enum HotKeyLayout As Byte
    Curve_Setup = 1
    Cycle = 1
End Enum

''' <summary>
''' Command numbers named after their menu table. The menu 1 tables take 30 to 40 in menu order
''' (Menu_1_5P NaturalConditions 36, Menu_1_10P ControlMode 39, Menu_1_9P SystemParameters 40), so
''' the natural curtain (1.6) and wind program (1.7) tables take the free 37 and 38.
''' </summary>
Public Enum TABLES As Short
    Menu_1_6P_curtains = 37
    Menu_1_7P_windProgram = 38
End Enum
