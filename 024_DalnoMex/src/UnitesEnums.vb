''' <summary>
''' Unit choices for speed, temperature and weight, each backed by a Byte. Only the first members
''' take new values: SpeedUnits 0 to 5, TempUnits 0 and 1, WeightUnits 0 to 2. Every later name is
''' an alias sharing one of those values.
''' </summary>
Public Enum SpeedUnits As Byte
    KM_H
    MILE_H
    METER_SEC
    FEET_SEC
    FEET_MIN
    Beaufort
    KilometerPerHour = KM_H
    KMH = KM_H
    MilesPerHour = MILE_H
    MPH = MILE_H
    MetersPerSecond = METER_SEC
    MetersSec = METER_SEC
    MS = METER_SEC
    FeetPerSecond = FEET_SEC
    FTS = FEET_SEC
    FeetPerMinute = FEET_MIN
End Enum

Public Enum TempUnits As Byte
    C
    F
    Celsius = C
    Cel = C
    Celcius = C
    Fahrenhait = F
    fahrenheit = F
    FahrenheitF = F
End Enum

Public Enum WeightUnits As Byte
    KG
    LB
    Grams
    decagram = KG
    gr = KG
    Kilo = KG
    Kilogram = KG
    Kilograms = KG
    Metric = KG
    unitGram = KG
    Americana = LB
    ImperialPounds = LB
    in_lb = LB
    LBS = LB
    pound = LB
    PoundsForQuantity = LB
    wuLbs = LB
End Enum
