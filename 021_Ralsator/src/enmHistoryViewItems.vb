''' <summary>
''' HISTORY_VIEW_ITEMS numbers items from GROWTH_DAY = 0. Each MIN/AVG/MAX triple takes three
''' consecutive values (TEMP_1 is 6 to 8), and BROWSER_ITEMS, at 48, equals the count of items
''' before it.
''' </summary>
Public Enum HISTORY_VIEW_ITEMS
    GROWTH_DAY
    HISTORY_TIME
    TARGET_TEMP
    HOUSE_TEMP_MIN
    HOUSE_TEMP_AVG
    HOUSE_TEMP_MAX
    TEMP_1_MIN
    TEMP_1_AVG
    TEMP_1_MAX
    TEMP_2_MIN
    TEMP_2_AVG
    TEMP_2_MAX
    TEMP_3_MIN
    TEMP_3_AVG
    TEMP_3_MAX
    TEMP_4_MIN
    TEMP_4_AVG
    TEMP_4_MAX
    TEMP_5_MIN
    TEMP_5_AVG
    TEMP_5_MAX
    TEMP_6_MIN
    TEMP_6_AVG
    TEMP_6_MAX
    TEMP_7_MIN
    TEMP_7_AVG
    TEMP_7_MAX
    TEMP_8_MIN
    TEMP_8_AVG
    TEMP_8_MAX
    TEMP_9_MIN
    TEMP_9_AVG
    TEMP_9_MAX
    ATTIC_MIN
    ATTIC_AVG
    ATTIC_MAX
    OUTSIDE_MIN
    OUTSIDE_AVG
    OUTSIDE_MAX
    HUMIDITY_IN_MIN
    HUMIDITY_IN_AVG
    HUMIDITY_IN_MAX
    HUMIDITY_OUT_MIN
    HUMIDITY_OUT_AVG
    HUMIDITY_OUT_MAX
    WATER_CON
    FEED_CON
    LEVEL
    BROWSER_ITEMS
End Enum

''' <summary>
''' Group values are explicit and not in declaration order: TEMPERATURE is 2, and the others are 0
''' or 10 to 15.
''' </summary>
Public Enum HISTORY_VIEW_ITEMS_GROUP
    NUMBER = 0
    DAY = 10
    TIME = 11
    TEMPERATURE = 2
    HUMIDITY = 12
    WATER = 13
    FEED = 14
    LEVEL = 15
End Enum
