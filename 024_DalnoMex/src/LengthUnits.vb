''' <summary>
''' Byte unit selector in which every metric name is 0 and every imperial name is 1, while PSI is 2
''' and PSI_INCH is 3.
''' </summary>
Public Enum LengthUnits As Byte
    METERIC = 0
    NON_METRIC
    PSI
    PSI_INCH
    CM = METERIC
    M = METERIC
    Meter = METERIC
    MM = METERIC
    AMERICAN_UNITS = NON_METRIC
    English = NON_METRIC
    F = NON_METRIC
    Feet = NON_METRIC
    FT = NON_METRIC
    Imperial = NON_METRIC
    Inch = NON_METRIC
End Enum
