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
    EightScalesMixed = 9
    EightScalesSexed
    FeedScales
    FourScalesSexed = 14
    Kgs
    OneScaleSexed = 17
    QualityControl
    Scale2FemaleMale
    Scale_Count_Mode
    SCALE_MODE_TWO_SCALES
    UnscheduledScaleMode
    FEMALE_ONLY = FEMALE
    ScaleFemale = FEMALE
    TOTAL_FEMALE = FEMALE
    MALE_ONLY = MALE
    TOTAL_MALE = MALE
    SEPERATE = SEXED
    [single] = MIXED
    ScaleAll = MIXED
    ' The Pro's Bird Curve (both weight columns in the sexed and the mixed mode, which its code
    ' treats alike) and Bird Scale Setting (a female's or a male's range rows alone). With
    ' TOTAL_MF, ScaleMale and FemaleMale where they stand, Mono names 0-4 as before.
    BOTH = SEXED
    FEMALE_SERIES = MIXED
    TOTAL_MF = MIXED
    FemaleMixed = FEMALE
    MaleMixed = MALE
    NotInitialized = UN_KNOWN
    ScaleNone = UN_KNOWN
    None = UN_KNOWN
    ScaleMale = MALE
    FemaleMale = SEXED
End Enum
