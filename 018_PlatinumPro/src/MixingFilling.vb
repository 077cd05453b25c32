''' <summary>
''' Holds mixing and filling settings as public fields; the constructor sizes the four per-device
''' arrays with ReDim TotalDevice, so each has TotalDevice + 1 elements, indexed 0 through
''' TotalDevice.
''' </summary>
Public Class MixingFilling

    Public MaxPortionWeight As Single
    Public StopBand As Single
    Public InterHopperAugerFeedRate() As Single
    Public FeedTare As Int16

    Public TimeFirstLineHopper() As Int16
    Public TimeLastLineHopper() As Int16
    Public FeedGap() As Int16


    Public NotEmptyTime As Int16
    Public ValveCloseTime As Byte
    Public MaxAugerTime As Byte
    Public Optimizer As Byte

    Public Sub New(ByVal TotalDevice As Int16)
        ReDim InterHopperAugerFeedRate(TotalDevice)
        ReDim TimeFirstLineHopper(TotalDevice)
        ReDim TimeLastLineHopper(TotalDevice)
        ReDim FeedGap(TotalDevice)

    End Sub

End Class
