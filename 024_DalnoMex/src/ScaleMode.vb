''' <summary>
''' SEXED is 0 and the default. [UN_KNOWN] is 4.
''' </summary>
Public Enum ScaleMode As Byte
    SEXED = 0
    [MIXED]
    FEMALE
    MALE
    [UN_KNOWN]
    adults
    AFC_Scale
    BirdScales
    BOTH
    EightScalesMixed
    EightScalesSexed
    FeedScales
    FEMALE_SERIES
    FemaleMixed
    FourScalesSexed
    Kgs
    MaleMixed
    OneScaleSexed
    QualityControl
    Scale2FemaleMale
    Scale_Count_Mode
    SCALE_MODE_TWO_SCALES
    UnscheduledScaleMode
    FEMALE_ONLY = FEMALE
    ScaleFemale = FEMALE
    TOTAL_FEMALE = FEMALE
    MALE_ONLY = MALE
    ScaleMale = MALE
    TOTAL_MALE = MALE
    FemaleMale = SEXED
    SEPERATE = SEXED
    [single] = MIXED
    ScaleAll = MIXED
    TOTAL_MF = MIXED
    NotInitialized = UN_KNOWN
    ScaleNone = UN_KNOWN
    None = UN_KNOWN
End Enum
