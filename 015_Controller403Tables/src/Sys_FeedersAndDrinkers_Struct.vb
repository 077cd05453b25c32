''' <summary>
''' Four Byte feed line, feeder and drinker values plus a Short adjust_time.
''' </summary>
Public Structure Sys_FeedersAndDrinkers_Struct
    Public feed_of_line As Byte
    Public feeder_time As Byte
    Public drinker_time As Byte
    Public feed_line_time As Byte
    Public adjust_time As Short
End Structure
