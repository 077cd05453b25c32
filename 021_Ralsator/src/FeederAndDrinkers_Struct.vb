''' <summary>
''' Short day, Bytes feeder and dummy, then Shorts drinker and feed_line.
''' </summary>
Friend Structure FeederAndDrinkers_Struct
    Public day As Short
    Public feeder As Byte
    Public dummy As Byte
    Public drinker As Short
    Public feed_line As Short
End Structure
