''' <summary>
''' Values count from 0 in listed order, so inserting a member renumbers the later ones.
''' </summary>
Public Enum SpeedUnits As Byte
    KM_H
    MILE_H
    METER_SEC
    FEET_SEC
    FEET_MIN
End Enum

Public Enum TempUnits As Byte
    C
    F
End Enum

Public Enum WeightUnits As Byte
    KG
    LB
End Enum
