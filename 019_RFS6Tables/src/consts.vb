''' <summary>
''' Holds NOF_RFS6_RELAYS, a shared Short constant set to 10.
''' </summary>
Module consts

    Public Const NOF_RFS6_RELAYS As Short = 10

End Module
