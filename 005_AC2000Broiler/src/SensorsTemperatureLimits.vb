''' <summary>
''' Numbers come from order: ST_LIMIT_MINUS_10_TO_40 is 0 and ST_LIMIT_0_TO_50 is 1.
''' </summary>
Public Enum SensorsTemperatureLimits
    ''' <summary>
    ''' Range of -10 to 40
    ''' </summary>
    ST_LIMIT_MINUS_10_TO_40
    ''' <summary>
    ''' Range of 0 to 50
    ''' </summary>
    ST_LIMIT_0_TO_50
    ''' <summary>
    ''' The limit flag set (non-zero): the full 0 to 50 range; the tables narrow their ranges only at 0.
    ''' </summary>
    ENABLED = ST_LIMIT_0_TO_50
End Enum
