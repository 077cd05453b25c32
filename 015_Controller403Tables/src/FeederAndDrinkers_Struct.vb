Structure FeederAndDrinkers_Struct
    '  day beginning feeder (0-off, 1-on), dummy, drinker (0-off, 1-on),feed_line
    Public day As Short
    Public feeder As Byte
    ''' <summary>
    ''' dummy sits between feeder and drinker so that drinker starts at offset 4.
    ''' </summary>
    Public dummy As Byte
    Public drinker As Short
    Public feed_line As Short
End Structure
