''' <summary>
''' Two field-only forms of the global settings. GlobalSetting_Struct keeps separate high and low
''' range bytes for the sexed case and for female and male in the mixed case. GlobalSetting_StructXA
''' keeps a single Range byte. Both end with Short BeginTime and EndTime.
''' </summary>
Public Structure GlobalSetting_Struct
    Public SexedOrMixed As Byte
    Public UniformityRange As Byte
    Public CurveSelect As Byte
    Public HiRangeForSexed As Byte
    Public LowRangeForSexed As Byte
    Public FemaleHiRangeForMixed As Byte
    Public FemaleLowRangeForMixed As Byte
    Public MaleHiRangeForMixed As Byte
    Public MaleLowRangeForMixed As Byte
    Public BeginTime As Short
    Public EndTime As Short
End Structure

Public Structure GlobalSetting_StructXA
    Public SexedOrMixed As Byte
    Public UniformityRange As Byte
    Public CurveSelect As Byte
    Public Range As Byte
    Public BeginTime As Short
    Public EndTime As Short
End Structure
