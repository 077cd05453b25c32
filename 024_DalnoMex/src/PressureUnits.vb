''' <summary>
''' Byte pressure unit codes: the main units are 0 to 4, NONE is 5 and further units are 6 to 21,
''' and every later name aliases one of these.
''' </summary>
Public Enum PressureUnits As Byte
    MILIBAR = 0
    INWC
    PASCAL
    CMWC
    MMWC
    ''' <summary>
    ''' NONE is 5 rather than 0, so a zeroed value reads as MILIBAR.
    ''' </summary>
    [NONE]
    _1mmH2O
    _50PA
    ATM
    Atmp
    Cmh2o_High
    IDEX_400
    ''' <summary>
    ''' IWC has its own value, 12, separate from INWC (1), which inchWC, InchWg and INH2O alias.
    ''' </summary>
    IWC
    MmHG
    PERCENT
    PRESSURE
    PressureBar
    PressureInHg
    PressureKgCm2
    PressurepKa
    PressurePSI
    Velvono_400
    ''' <summary>
    ''' These are aliases only; for example, hPa and mBar_HPa are 0, Pa is 2, BAR is 16 and PSI is
    ''' 20.
    ''' </summary>
    mbar = MILIBAR
    MilliBar = MILIBAR
    mBar_HPa = MILIBAR
    hPa = MILIBAR
    _HPA = MILIBAR
    InchH2O = INWC
    InchOfWater = INWC
    inchWC = INWC
    InchWg = INWC
    INH2O = INWC
    INWATER = INWC
    ' The 4.05 Setup's pressure list (InWCol To MmHG) starts at the controller's unit 0.
    InWCol = MILIBAR
    in_WG = INWC
    Pa = PASCAL
    Cmh2o = CMWC
    Cmwg = CMWC
    MMH2O = MMWC
    _mmH2O = MMWC
    MMWATER = MMWC
    MmWg = MMWC
    NA = NONE
    No_Pressure = NONE
    NotSupported = NONE
    notAnActivePort = NONE
    PSI = PressurePSI
    Kpa = PressurepKa
    BAR = PressureBar
    kg_cm2 = PressureKgCm2
    kg_sqCm = PressureKgCm2
    inchHG = PressureInHg
End Enum
