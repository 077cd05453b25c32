''' <summary>
''' FeedType_ codes are 0 to 4; CurrentIn, Serial and Weight follow as 5 to 7.
''' </summary>
Public Enum MIXING_FEED_TYPE As Byte
    FeedType_None = 0
    FeedType_Female
    FeedType_Male
    FeedType_Both
    FeedType_Erase
    CurrentIn
    Serial
    Weight
    None = FeedType_None
End Enum
