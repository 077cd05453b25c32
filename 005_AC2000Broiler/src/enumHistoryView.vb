''' <summary>
''' Numbers the history view items in order from 0, with most readings given as min, avg and max
''' triples.
''' </summary>
Public Enum HISTORY_VIEW_ITEMS
    GROWTH_DAY
    HISTORY_TIME
    LEVEL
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
    TEMP_10_MIN
    TEMP_10_AVG
    TEMP_10_MAX
    TEMP_11_MIN
    TEMP_11_AVG
    TEMP_11_MAX
    TEMP_12_MIN
    TEMP_12_AVG
    TEMP_12_MAX
    TEMP_13_MIN
    TEMP_13_AVG
    TEMP_13_MAX
    OUTSIDE_MIN
    OUTSIDE_AVG
    OUTSIDE_MAX
    HUMIDITY_IN_MIN
    HUMIDITY_IN_AVG
    HUMIDITY_IN_MAX
    HUMIDITY_OUT_MIN
    HUMIDITY_OUT_AVG
    HUMIDITY_OUT_MAX
    WINDSPEED_AVG
    WINDSPEED_MAX
    WINDDIR_AVG
    WATER_CON
    FEED_CON
    CO2_MIN
    CO2_AVG
    CO2_MAX
    ''' <summary>
    ''' It follows items 0 to 62, so its value is 63, the count of the items above it.
    ''' </summary>
    BROWSER_ITEMS
End Enum

''' <summary>
''' The values are not sequential. Each member without a value takes the previous value plus one:
''' NUMBER 0, DAY 10, TIME 11, TEMPERATURE 2, HUMIDITY 12, WATER 13, FEED 14.
''' </summary>
Public Enum HISTORY_VIEW_ITEMS_GROUP
    NUMBER
    DAY = 10
    TIME
    TEMPERATURE = 2
    HUMIDITY = 12
    WATER
    FEED
End Enum
