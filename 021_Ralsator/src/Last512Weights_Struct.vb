''' <summary>
''' Pairs an unsigned UShort weights value with a signed Short time.
''' </summary>
Friend Structure Last512Weights_Struct
    Public weights As UShort
    Public time As Short
End Structure
